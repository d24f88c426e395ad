<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbl_Version = New System.Windows.Forms.Label()
        Me.pic_logoBELRELIO = New System.Windows.Forms.PictureBox()
        Me.pic_Logo = New System.Windows.Forms.PictureBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tb_Welcome = New System.Windows.Forms.TabPage()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rd_InstallNewSiteCollection = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rd_InstallationWithoutDeployments = New System.Windows.Forms.RadioButton()
        Me.rd_UpdateLicense = New System.Windows.Forms.RadioButton()
        Me.rd_FullInstall = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tb__Licencing = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btn_Browse = New System.Windows.Forms.Button()
        Me.txt_LicenceFile = New System.Windows.Forms.TextBox()
        Me.rd_Trial = New System.Windows.Forms.RadioButton()
        Me.rd_ValidLicence = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_LicenceKey = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lst_TargetVersion = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tb_Install = New System.Windows.Forms.TabPage()
        Me.lst_SiteCollectionURLz = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.txt_Messages = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chk_CreateDemoSite = New System.Windows.Forms.CheckBox()
        Me.tb_EULA = New System.Windows.Forms.TabPage()
        Me.txt_EULA = New System.Windows.Forms.RichTextBox()
        Me.chk_Agree = New System.Windows.Forms.CheckBox()
        Me.btn_Back = New System.Windows.Forms.Button()
        Me.btn_Install = New System.Windows.Forms.Button()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1.SuspendLayout()
        CType(Me.pic_logoBELRELIO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tb_Welcome.SuspendLayout()
        Me.tb__Licencing.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tb_Install.SuspendLayout()
        Me.tb_EULA.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(224, 338)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(602, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "(!) Please make sure that you are a site collection administrator to perform this " &
    "installation"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbl_Version)
        Me.Panel1.Controls.Add(Me.pic_logoBELRELIO)
        Me.Panel1.Controls.Add(Me.pic_Logo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(838, 82)
        Me.Panel1.TabIndex = 5
        '
        'lbl_Version
        '
        Me.lbl_Version.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Version.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lbl_Version.Location = New System.Drawing.Point(733, 63)
        Me.lbl_Version.Name = "lbl_Version"
        Me.lbl_Version.Size = New System.Drawing.Size(100, 14)
        Me.lbl_Version.TabIndex = 7
        Me.lbl_Version.Text = "v1.7"
        Me.lbl_Version.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pic_logoBELRELIO
        '
        Me.pic_logoBELRELIO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_logoBELRELIO.Image = CType(resources.GetObject("pic_logoBELRELIO.Image"), System.Drawing.Image)
        Me.pic_logoBELRELIO.Location = New System.Drawing.Point(655, -1)
        Me.pic_logoBELRELIO.Name = "pic_logoBELRELIO"
        Me.pic_logoBELRELIO.Size = New System.Drawing.Size(180, 45)
        Me.pic_logoBELRELIO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_logoBELRELIO.TabIndex = 6
        Me.pic_logoBELRELIO.TabStop = False
        '
        'pic_Logo
        '
        Me.pic_Logo.Dock = System.Windows.Forms.DockStyle.Left
        Me.pic_Logo.Image = CType(resources.GetObject("pic_Logo.Image"), System.Drawing.Image)
        Me.pic_Logo.Location = New System.Drawing.Point(0, 0)
        Me.pic_Logo.Name = "pic_Logo"
        Me.pic_Logo.Size = New System.Drawing.Size(309, 80)
        Me.pic_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Logo.TabIndex = 2
        Me.pic_Logo.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControl1.Controls.Add(Me.tb_Welcome)
        Me.TabControl1.Controls.Add(Me.tb__Licencing)
        Me.TabControl1.Controls.Add(Me.tb_Install)
        Me.TabControl1.Controls.Add(Me.tb_EULA)
        Me.TabControl1.Location = New System.Drawing.Point(1, 59)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(840, 386)
        Me.TabControl1.TabIndex = 13
        '
        'tb_Welcome
        '
        Me.tb_Welcome.Controls.Add(Me.Label14)
        Me.tb_Welcome.Controls.Add(Me.rd_InstallNewSiteCollection)
        Me.tb_Welcome.Controls.Add(Me.Button1)
        Me.tb_Welcome.Controls.Add(Me.Label13)
        Me.tb_Welcome.Controls.Add(Me.rd_InstallationWithoutDeployments)
        Me.tb_Welcome.Controls.Add(Me.rd_UpdateLicense)
        Me.tb_Welcome.Controls.Add(Me.rd_FullInstall)
        Me.tb_Welcome.Controls.Add(Me.Label12)
        Me.tb_Welcome.Controls.Add(Me.TextBox1)
        Me.tb_Welcome.Controls.Add(Me.Label10)
        Me.tb_Welcome.Controls.Add(Me.Label9)
        Me.tb_Welcome.Location = New System.Drawing.Point(4, 25)
        Me.tb_Welcome.Name = "tb_Welcome"
        Me.tb_Welcome.Size = New System.Drawing.Size(832, 357)
        Me.tb_Welcome.TabIndex = 2
        Me.tb_Welcome.Text = "Welcome"
        Me.tb_Welcome.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label14.Location = New System.Drawing.Point(28, 299)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(792, 53)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = resources.GetString("Label14.Text")
        '
        'rd_InstallNewSiteCollection
        '
        Me.rd_InstallNewSiteCollection.AutoSize = True
        Me.rd_InstallNewSiteCollection.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.rd_InstallNewSiteCollection.Location = New System.Drawing.Point(11, 275)
        Me.rd_InstallNewSiteCollection.Name = "rd_InstallNewSiteCollection"
        Me.rd_InstallNewSiteCollection.Size = New System.Drawing.Size(798, 21)
        Me.rd_InstallNewSiteCollection.TabIndex = 33
        Me.rd_InstallNewSiteCollection.Text = "Install PowerForms in a new site collection of a web application where the same P" &
    "owerForms version has already been deployed"
        Me.rd_InstallNewSiteCollection.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(253, 152)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(175, 23)
        Me.Button1.TabIndex = 21
        Me.Button1.Text = "Edit web config XML"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label13.Location = New System.Drawing.Point(28, 230)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(792, 42)
        Me.Label13.TabIndex = 32
        Me.Label13.Text = resources.GetString("Label13.Text")
        '
        'rd_InstallationWithoutDeployments
        '
        Me.rd_InstallationWithoutDeployments.AutoSize = True
        Me.rd_InstallationWithoutDeployments.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.rd_InstallationWithoutDeployments.Location = New System.Drawing.Point(11, 206)
        Me.rd_InstallationWithoutDeployments.Name = "rd_InstallationWithoutDeployments"
        Me.rd_InstallationWithoutDeployments.Size = New System.Drawing.Size(468, 21)
        Me.rd_InstallationWithoutDeployments.TabIndex = 31
        Me.rd_InstallationWithoutDeployments.Text = "Install only prerequisites; do not deploy or upgrade PowerForms solution"
        Me.rd_InstallationWithoutDeployments.UseVisualStyleBackColor = True
        '
        'rd_UpdateLicense
        '
        Me.rd_UpdateLicense.AutoSize = True
        Me.rd_UpdateLicense.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.rd_UpdateLicense.Location = New System.Drawing.Point(11, 179)
        Me.rd_UpdateLicense.Name = "rd_UpdateLicense"
        Me.rd_UpdateLicense.Size = New System.Drawing.Size(151, 21)
        Me.rd_UpdateLicense.TabIndex = 30
        Me.rd_UpdateLicense.Text = "Import a new license"
        Me.rd_UpdateLicense.UseVisualStyleBackColor = True
        '
        'rd_FullInstall
        '
        Me.rd_FullInstall.AutoSize = True
        Me.rd_FullInstall.Checked = True
        Me.rd_FullInstall.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.rd_FullInstall.Location = New System.Drawing.Point(11, 152)
        Me.rd_FullInstall.Name = "rd_FullInstall"
        Me.rd_FullInstall.Size = New System.Drawing.Size(161, 21)
        Me.rd_FullInstall.TabIndex = 29
        Me.rd_FullInstall.TabStop = True
        Me.rd_FullInstall.Text = "Perform full installation"
        Me.rd_FullInstall.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 131)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(147, 13)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "What do you want to do?"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(192, 110)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(410, 34)
        Me.TextBox1.TabIndex = 27
        Me.TextBox1.Visible = False
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Location = New System.Drawing.Point(8, 52)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(812, 65)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label9.Location = New System.Drawing.Point(7, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(461, 19)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Welcome to BELRELIO PowerForms HTML Edition Installation"
        '
        'tb__Licencing
        '
        Me.tb__Licencing.BackColor = System.Drawing.SystemColors.Control
        Me.tb__Licencing.Controls.Add(Me.GroupBox2)
        Me.tb__Licencing.Controls.Add(Me.GroupBox1)
        Me.tb__Licencing.Controls.Add(Me.Label3)
        Me.tb__Licencing.Controls.Add(Me.Label5)
        Me.tb__Licencing.Location = New System.Drawing.Point(4, 25)
        Me.tb__Licencing.Name = "tb__Licencing"
        Me.tb__Licencing.Padding = New System.Windows.Forms.Padding(3)
        Me.tb__Licencing.Size = New System.Drawing.Size(832, 357)
        Me.tb__Licencing.TabIndex = 0
        Me.tb__Licencing.Text = "Licencing Info"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btn_Browse)
        Me.GroupBox2.Controls.Add(Me.txt_LicenceFile)
        Me.GroupBox2.Controls.Add(Me.rd_Trial)
        Me.GroupBox2.Controls.Add(Me.rd_ValidLicence)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txt_LicenceKey)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 95)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(814, 240)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Licence Info"
        '
        'btn_Browse
        '
        Me.btn_Browse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Browse.Enabled = False
        Me.btn_Browse.Location = New System.Drawing.Point(775, 145)
        Me.btn_Browse.Name = "btn_Browse"
        Me.btn_Browse.Size = New System.Drawing.Size(30, 23)
        Me.btn_Browse.TabIndex = 32
        Me.btn_Browse.Text = "..."
        Me.btn_Browse.UseVisualStyleBackColor = True
        '
        'txt_LicenceFile
        '
        Me.txt_LicenceFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_LicenceFile.Enabled = False
        Me.txt_LicenceFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txt_LicenceFile.Location = New System.Drawing.Point(119, 147)
        Me.txt_LicenceFile.Name = "txt_LicenceFile"
        Me.txt_LicenceFile.Size = New System.Drawing.Size(649, 21)
        Me.txt_LicenceFile.TabIndex = 30
        '
        'rd_Trial
        '
        Me.rd_Trial.AutoSize = True
        Me.rd_Trial.Checked = True
        Me.rd_Trial.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.rd_Trial.Location = New System.Drawing.Point(38, 22)
        Me.rd_Trial.Name = "rd_Trial"
        Me.rd_Trial.Size = New System.Drawing.Size(392, 18)
        Me.rd_Trial.TabIndex = 23
        Me.rd_Trial.TabStop = True
        Me.rd_Trial.Text = "I want to use an one-month trial licence for the installation"
        Me.rd_Trial.UseVisualStyleBackColor = True
        '
        'rd_ValidLicence
        '
        Me.rd_ValidLicence.AutoSize = True
        Me.rd_ValidLicence.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.rd_ValidLicence.Location = New System.Drawing.Point(38, 66)
        Me.rd_ValidLicence.Name = "rd_ValidLicence"
        Me.rd_ValidLicence.Size = New System.Drawing.Size(338, 18)
        Me.rd_ValidLicence.TabIndex = 25
        Me.rd_ValidLicence.Text = "I have purchased a valid licence for this installation"
        Me.rd_ValidLicence.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label6.Location = New System.Drawing.Point(35, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(448, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Select this option to try a fully functional trial version of BELRELIO PowerForms HTML" &
    " for 30 days."
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label7.Location = New System.Drawing.Point(35, 87)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(767, 30)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Select this option if you have already acquired a valid licence for your farm ser" &
    "vers. Make sure that the licence file (licence.belrelio) and licence key are availabl" &
    "e."
        '
        'txt_LicenceKey
        '
        Me.txt_LicenceKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_LicenceKey.Enabled = False
        Me.txt_LicenceKey.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txt_LicenceKey.Location = New System.Drawing.Point(119, 120)
        Me.txt_LicenceKey.Name = "txt_LicenceKey"
        Me.txt_LicenceKey.Size = New System.Drawing.Size(686, 21)
        Me.txt_LicenceKey.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(36, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Licence File:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label8.Location = New System.Drawing.Point(35, 123)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Activation Code:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lst_TargetVersion)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(814, 58)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Environment Info"
        '
        'lst_TargetVersion
        '
        Me.lst_TargetVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst_TargetVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lst_TargetVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lst_TargetVersion.FormattingEnabled = True
        Me.lst_TargetVersion.Items.AddRange(New Object() {"[Select SharePoint version]", "SharePoint 2007 / WSS 3.0", "SharePoint 2010", "SharePoint 2013", "SharePoint 2016 / 2019"})
        Me.lst_TargetVersion.Location = New System.Drawing.Point(113, 22)
        Me.lst_TargetVersion.Name = "lst_TargetVersion"
        Me.lst_TargetVersion.Size = New System.Drawing.Size(689, 21)
        Me.lst_TargetVersion.TabIndex = 32
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label11.Location = New System.Drawing.Point(26, 26)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(81, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Target Server: "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label5.Location = New System.Drawing.Point(7, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(630, 19)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Please enter your target version and licence information in order to proceed"
        '
        'tb_Install
        '
        Me.tb_Install.BackColor = System.Drawing.SystemColors.Control
        Me.tb_Install.Controls.Add(Me.lst_SiteCollectionURLz)
        Me.tb_Install.Controls.Add(Me.Label1)
        Me.tb_Install.Controls.Add(Me.ProgressBar1)
        Me.tb_Install.Controls.Add(Me.txt_Messages)
        Me.tb_Install.Controls.Add(Me.Label4)
        Me.tb_Install.Controls.Add(Me.chk_CreateDemoSite)
        Me.tb_Install.Location = New System.Drawing.Point(4, 25)
        Me.tb_Install.Name = "tb_Install"
        Me.tb_Install.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_Install.Size = New System.Drawing.Size(832, 357)
        Me.tb_Install.TabIndex = 1
        Me.tb_Install.Text = "Install"
        '
        'lst_SiteCollectionURLz
        '
        Me.lst_SiteCollectionURLz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst_SiteCollectionURLz.FormattingEnabled = True
        Me.lst_SiteCollectionURLz.Location = New System.Drawing.Point(7, 21)
        Me.lst_SiteCollectionURLz.Name = "lst_SiteCollectionURLz"
        Me.lst_SiteCollectionURLz.ScrollAlwaysVisible = True
        Me.lst_SiteCollectionURLz.Size = New System.Drawing.Size(819, 100)
        Me.lst_SiteCollectionURLz.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(204, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Select the target site Collection(s):"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(3, 328)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(823, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 16
        '
        'txt_Messages
        '
        Me.txt_Messages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Messages.Location = New System.Drawing.Point(6, 149)
        Me.txt_Messages.Multiline = True
        Me.txt_Messages.Name = "txt_Messages"
        Me.txt_Messages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Messages.Size = New System.Drawing.Size(820, 173)
        Me.txt_Messages.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label4.Location = New System.Drawing.Point(92, 133)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(503, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "(Check this option to create a demo site for PowerForms in the selected site coll" &
    "ections)"
        '
        'chk_CreateDemoSite
        '
        Me.chk_CreateDemoSite.AutoSize = True
        Me.chk_CreateDemoSite.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.chk_CreateDemoSite.ForeColor = System.Drawing.Color.DarkRed
        Me.chk_CreateDemoSite.Location = New System.Drawing.Point(7, 130)
        Me.chk_CreateDemoSite.Name = "chk_CreateDemoSite"
        Me.chk_CreateDemoSite.Size = New System.Drawing.Size(92, 20)
        Me.chk_CreateDemoSite.TabIndex = 21
        Me.chk_CreateDemoSite.Text = "Demo Site"
        Me.chk_CreateDemoSite.UseVisualStyleBackColor = True
        '
        'tb_EULA
        '
        Me.tb_EULA.Controls.Add(Me.txt_EULA)
        Me.tb_EULA.Controls.Add(Me.chk_Agree)
        Me.tb_EULA.Location = New System.Drawing.Point(4, 25)
        Me.tb_EULA.Name = "tb_EULA"
        Me.tb_EULA.Size = New System.Drawing.Size(832, 357)
        Me.tb_EULA.TabIndex = 3
        Me.tb_EULA.Text = "EULA"
        Me.tb_EULA.UseVisualStyleBackColor = True
        '
        'txt_EULA
        '
        Me.txt_EULA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_EULA.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txt_EULA.Location = New System.Drawing.Point(7, 4)
        Me.txt_EULA.Name = "txt_EULA"
        Me.txt_EULA.ReadOnly = True
        Me.txt_EULA.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txt_EULA.Size = New System.Drawing.Size(814, 327)
        Me.txt_EULA.TabIndex = 2
        Me.txt_EULA.Text = resources.GetString("txt_EULA.Text")
        '
        'chk_Agree
        '
        Me.chk_Agree.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_Agree.AutoSize = True
        Me.chk_Agree.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.chk_Agree.Location = New System.Drawing.Point(393, 337)
        Me.chk_Agree.Name = "chk_Agree"
        Me.chk_Agree.Size = New System.Drawing.Size(436, 17)
        Me.chk_Agree.TabIndex = 1
        Me.chk_Agree.Text = "I have read, understand and agree to the above terms of the agreement"
        Me.chk_Agree.UseVisualStyleBackColor = True
        '
        'btn_Back
        '
        Me.btn_Back.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Back.Location = New System.Drawing.Point(611, 448)
        Me.btn_Back.Name = "btn_Back"
        Me.btn_Back.Size = New System.Drawing.Size(110, 23)
        Me.btn_Back.TabIndex = 20
        Me.btn_Back.Text = "<< Back"
        Me.btn_Back.UseVisualStyleBackColor = True
        '
        'btn_Install
        '
        Me.btn_Install.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Install.Location = New System.Drawing.Point(724, 448)
        Me.btn_Install.Name = "btn_Install"
        Me.btn_Install.Size = New System.Drawing.Size(110, 23)
        Me.btn_Install.TabIndex = 15
        Me.btn_Install.Text = "Next >>"
        Me.btn_Install.UseVisualStyleBackColor = True
        '
        'lbl_Status
        '
        Me.lbl_Status.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_Status.AutoSize = True
        Me.lbl_Status.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lbl_Status.Location = New System.Drawing.Point(11, 453)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Status.TabIndex = 17
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "BELRELIO Licence Files|*.belrelio"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(838, 475)
        Me.Controls.Add(Me.btn_Back)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lbl_Status)
        Me.Controls.Add(Me.btn_Install)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "BELRELIO PowerForms HTML for SharePoint Installer"
        Me.Panel1.ResumeLayout(False)
        CType(Me.pic_logoBELRELIO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tb_Welcome.ResumeLayout(False)
        Me.tb_Welcome.PerformLayout()
        Me.tb__Licencing.ResumeLayout(False)
        Me.tb__Licencing.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tb_Install.ResumeLayout(False)
        Me.tb_Install.PerformLayout()
        Me.tb_EULA.ResumeLayout(False)
        Me.tb_EULA.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic_Logo As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tb__Licencing As System.Windows.Forms.TabPage
    Friend WithEvents tb_Install As System.Windows.Forms.TabPage
    Friend WithEvents btn_Back As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_Install As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lbl_Status As System.Windows.Forms.Label
    Friend WithEvents txt_Messages As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_LicenceKey As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rd_ValidLicence As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rd_Trial As System.Windows.Forms.RadioButton
    Friend WithEvents pic_logoBELRELIO As System.Windows.Forms.PictureBox
    Friend WithEvents lst_TargetVersion As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Browse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_LicenceFile As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tb_Welcome As System.Windows.Forms.TabPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tb_EULA As System.Windows.Forms.TabPage
    Friend WithEvents chk_Agree As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_EULA As System.Windows.Forms.RichTextBox
    Friend WithEvents lbl_Version As System.Windows.Forms.Label
    Friend WithEvents lst_SiteCollectionURLz As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chk_CreateDemoSite As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents rd_UpdateLicense As System.Windows.Forms.RadioButton
    Friend WithEvents rd_FullInstall As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents rd_InstallationWithoutDeployments As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents rd_InstallNewSiteCollection As System.Windows.Forms.RadioButton

End Class
