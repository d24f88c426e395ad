' Runs a tabbed Windows Forms wizard that installs a SharePoint farm solution and prepares each
' checked site collection for it: a configuration list, a document library holding a XAP designer
' and a toolbox XML, a web part gallery entry, an activated site-collection feature and web.config
' modifications. On load it expands a CAB package into a temporary folder, picks the target
' version from the farm's build number, and loads a licensing assembly from that folder by
' reflection to see whether a licence is already stored. The Next and Back buttons move through
' the Welcome, EULA, Licencing and Install tabs. ShowInstallTab must build CurrLicence through
' InitLicence before DoInstall can run. When started with "-Mode Unattended", Form1_Shown
' preselects the site collection given on the command line, loads the licence file, calls
' DoInstall and logs to the console, the event log and a dated file instead of showing message
' boxes.
Imports System.IO
Imports System.IO.Directory
Imports System.Xml
Imports System.Collections.ObjectModel
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Utilities


Public Class Form1

    ''' <summary>
    ''' Title of the custom list created in each site collection. DoInstall looks the list up by
    ''' this title, so renaming it makes the next run create a second list instead of finding the
    ''' old one.
    ''' </summary>
    Public ConfListName As String = "BELRELIO PowerWebForms Customizations"
    ''' <summary>
    ''' Title of the document library that receives the XAP and Toolbox.xml. The same text serves as
    ''' the folder name passed to Folders.Item and as the path segment of the remote file URLs.
    ''' </summary>
    Public XAPDocLibraryName As String = "BELRELIO PowerForms Binaries"
    ''' <summary>
    ''' Set by ShowInstallTab to either TrialLicenceKey or the typed key. InitLicence passes it as
    ''' the first constructor argument of the licensing type.
    ''' </summary>
    Public LicenceKey As String = ""
    ''' <summary>
    ''' Declared without a type, so it is an Object and every member call on it (IsTrial, Persist,
    ''' ValidateForAllServers...) is late bound and resolved at run time. It stays Nothing until
    ''' InitLicence succeeds, and DoInstall throws when it is still Nothing.
    ''' </summary>
    Public CurrLicence 'BELRELIOLicencing
    ''' <summary>
    ''' Serialized licence text, filled either from the licence already stored in the farm
    ''' (Form1_Load) or from a file read by btn_Browse_Click or InitCommandLineLicense. InitLicence
    ''' deserializes it only for non-trial licences, and ShowInstallTab refuses a non-trial licence
    ''' while it is empty.
    ''' </summary>
    Public CurrLicenceSerialized As String = ""
    ''' <summary>
    ''' Key handed to the licensing type in place of a typed key whenever the trial option is
    ''' selected.
    ''' </summary>
    Public TrialLicenceKey As String = "0608AFA4-176B-430B-A4D4-B78D2B0BBD5D"
    ''' <summary>
    ''' Parsed with New Guid on each use. The farm solution store is searched by this id to decide
    ''' between adding the WSP and reusing the solution already present, and it is searched again on
    ''' every pass of the deployment wait loop.
    ''' </summary>
    Public SolutionGUID As String = "371610A0-DF07-4AF9-9EFF-A9F583043DD0" 'specific WSP solution GUID
    ''' <summary>
    ''' Id of the feature that DoInstall removes (when present) and then adds again on every
    ''' processed site collection.
    ''' </summary>
    Public FeatureGUID As String = "F9A122B0-92C0-4A62-B256-B103F4005D94" 'specific site collection scoped feature GUID
    ''' <summary>
    ''' Evaluated once when the form is constructed. Form1_Load expands the CAB here, and every
    ''' installer input is read from this folder: the WSP, the XAP, Toolbox.xml, the .webpart file,
    ''' the demo files and the licensing DLL. It is deleted again on load and on close.
    ''' </summary>
    Public folderPathToExtract As String = Application.StartupPath & "\_tmp"
    ''' <summary>
    ''' Only when False does DoInstall append the client access policy reminder, with the list of
    ''' farm server names, to the success message.
    ''' </summary>
    Public SkipClientAccessPolicyXML As Boolean = True
    ''' <summary>
    ''' Becomes PowerWebForms in Form1_Load only when a stored, non-trial licence is found;
    ''' otherwise it stays None.
    ''' </summary>
    Public CurrPFEdition As PowerFormsEdition = PowerFormsEdition.None
    ''' <summary>
    ''' Assigned in ShowInstallTab. Its ToString text is the edition argument given to the licensing
    ''' constructor in InitLicence and in the final verification in DoInstall.
    ''' </summary>
    Public SelectedPFEdition As PowerFormsEdition
    ''' <summary>
    ''' Web application ids, as strings, whose web.config modifications were already applied during
    ''' this run. A second checked site collection in the same web app therefore skips both
    ''' FixConfigFile and the retract/deploy cycle. Ids are added only after FixConfigFile, so when
    ''' DoWebConfigModifications is False the list stays empty and the solution is redeployed once
    ''' for every site collection.
    ''' </summary>
    Public FixedConfigWebApps As New System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' Cleared in Form1_Load for farm build majors 15 and 16 and by the -SkipWebConfigModifications
    ''' switch. When False, DoInstall never calls FixConfigFile.
    ''' </summary>
    Public DoWebConfigModifications As Boolean = True

    ''' <summary>
    ''' Form1_Load maps build majors 12, 14, 15 and 16 to indices 1 to 4, so this is True for builds
    ''' 14, 15 and 16. It selects the 2010 WSP file and allows the admin service to be stopped
    ''' during a full install.
    ''' </summary>
    Public ReadOnly Property InstallInMOSS2010Or2013 As Boolean
        Get
            Return lst_TargetVersion.SelectedIndex > 1
        End Get
    End Property


    ''' <summary>
    ''' Writes one entry and reports success instead of throwing. Any failure, for example lacking
    ''' the rights to create an event source, is swallowed and returns False.
    ''' </summary>
    Public Function WriteToEventLog(ByVal Entry As String, Optional ByVal AppName As String = "VB.NET Application", Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal LogName As String = "Application") As Boolean
        Dim objEventLog As New EventLog()

        'Register the App as an Event Source 
        Try
            ' The source is registered under LogName the first time it is used. Later calls only
            ' find it, so changing LogName for an existing AppName has no effect on where entries
            ' go.
            If Not objEventLog.SourceExists(AppName) Then
                objEventLog.CreateEventSource(AppName, LogName)
            End If
            objEventLog.Source = AppName

            'WriteEntry is overloaded; this is one
            'of the simpler versions 
            objEventLog.WriteEntry(Entry, EventType)
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Always echoes to the console. Only when WriteAlsoToEventLog is True does it also write to
    ''' the event log and append to a daily file, named with a yyyyMMdd stamp, in the startup folder
    ''' or in CommandLineCustomLogPath.
    ''' </summary>
    Public Sub Log(msg As String, Optional ByVal IsError As Boolean = False, Optional WriteAlsoToEventLog As Boolean = False)


        Console.WriteLine(Now.ToString() & ": " & msg)
        If Not WriteAlsoToEventLog Then Exit Sub

        ' IIf returns Object, which is converted back to EventLogEntryType for the call. The event
        ' log result is ignored, so a failed event log write still lets the file write run.
        WriteToEventLog(msg, "BELRELIO PowerWebForms Installer", IIf(IsError, EventLogEntryType.Error, EventLogEntryType.Information))
        Try
            Dim filename As String = "BELRELIOPowerFormsInstallationLOG_" & Now.ToString("yyyyMMdd") & ".log"
            Dim fullFileName As String = Application.StartupPath & "\" & filename
            ' A -CustomLogPath value replaces only the folder; the daily file name stays the same.
            ' The path is joined with a plain backslash, so a value that ends in a backslash gives
            ' a doubled separator.
            If Not String.IsNullOrEmpty(CommandLineCustomLogPath) Then
                fullFileName = CommandLineCustomLogPath & "\" & filename
            End If
            ' True opens the file in append mode, so every call during a day adds to the same
            ' file.
            Dim sw As New StreamWriter(fullFileName, True)
            ' Each line is tab separated: a millisecond timestamp, ERROR or LOG followed by the
            ' product version in parentheses, then the message. Any I/O failure is dropped by the
            ' empty Catch.
            sw.WriteLine(System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss:fff") & vbTab & IIf(IsError, "ERROR", "LOG") & "(v" & Me.ProductVersion.ToString & ")" & vbTab & msg)
            sw.Close()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Re-parses the command line on every read. In unattended mode a missing or empty value logs
    ''' an error and asks the form and application to close, yet the getter still returns the empty
    ''' string to its caller.
    ''' </summary>
    Public ReadOnly Property CommandLineSiteCollectionURL As String
        Get
            Dim dict As Dictionary(Of String, String) = CommandLineArgs
            Dim retVal As String = ""
            If dict.ContainsKey("SiteCollectionURL") Then retVal = dict.Item("SiteCollectionURL")
            If retVal Is Nothing Then retVal = ""
            If (UnattendedExecution = True And retVal = "") Then
                Log("SiteCollectionURL parameter not given!", True, True)
                Close()
                Application.Exit()
            End If
            Return retVal
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as CommandLineSiteCollectionURL for the -ActivationCode value, which
    ''' InitCommandLineLicense puts into the key box.
    ''' </summary>
    Public ReadOnly Property CommandLineLicenceActivationCode As String
        Get
            Dim dict As Dictionary(Of String, String) = CommandLineArgs
            Dim retVal As String = ""
            If dict.ContainsKey("ActivationCode") Then retVal = dict.Item("ActivationCode")
            If retVal Is Nothing Then retVal = ""
            If (UnattendedExecution = True And retVal = "") Then
                Log("ActivationCode parameter not given!", True, True)
                Close()
                Application.Exit()
            End If
            Return retVal
        End Get
    End Property
    ''' <summary>
    ''' Has no unattended check: an absent -CustomLogPath simply yields the empty string, and Log
    ''' then falls back to the startup folder.
    ''' </summary>
    Public ReadOnly Property CommandLineCustomLogPath As String
        Get
            Dim dict As Dictionary(Of String, String) = CommandLineArgs
            Dim retVal As String = ""
            If dict.ContainsKey("CustomLogPath") Then retVal = dict.Item("CustomLogPath")
            If retVal Is Nothing Then retVal = ""
            Return retVal
        End Get
    End Property
    ''' <summary>
    ''' True only for -WindowVisibility HIDDEN, compared without regard to case; Form1_Shown then
    ''' hides the window.
    ''' </summary>
    Public ReadOnly Property CommandLineHideWindow As Boolean
        Get
            Dim dict As Dictionary(Of String, String) = CommandLineArgs
            Dim retVal As String = ""
            If dict.ContainsKey("WindowVisibility") Then retVal = dict.Item("WindowVisibility")
            If retVal Is Nothing Then retVal = ""
            Return (retVal.ToUpper() = "HIDDEN")
        End Get
    End Property
    ''' <summary>
    ''' When the -LicensePath key is present its value is returned at once, even if it is empty.
    ''' When the key is absent retVal is still empty, so the unattended branch below always fires in
    ''' that case.
    ''' </summary>
    Public ReadOnly Property CommandLineLicenceFilePath As String
        Get
            Dim dict As Dictionary(Of String, String) = CommandLineArgs
            Dim retVal As String = ""
            If dict.ContainsKey("LicensePath") Then
                retVal = dict.Item("LicensePath")
                If retVal Is Nothing Then retVal = ""
                Return retVal
            End If
            If (UnattendedExecution = True And retVal = "") Then
                Log("LicensePath parameter not given!", True, True)
                Close()
                Application.Exit()
            End If
            Return retVal
        End Get
    End Property

    Public ReadOnly Property CommandLineArgs As Dictionary(Of String, String)
        Get
            Dim argument As String
            Dim args() As String = Environment.GetCommandLineArgs()
            Dim cmdParams As New Dictionary(Of String, String)

            Dim key As String = ""
            For Each argument In args
                If argument.StartsWith("-") Then
                    ' Replace removes every hyphen, not just the leading one, so "-Custom-Log"
                    ' becomes the key "CustomLog".
                    key = argument.Replace("-", "")
                Else
                    ' The key is not reset after use. A second value after the same key, or a key
                    ' repeated on the command line, makes Dictionary.Add throw when the property
                    ' is read.
                    If Not String.IsNullOrEmpty(key) Then
                        cmdParams.Add(key, argument)
                    End If
                End If
            Next
            Return cmdParams
        End Get
    End Property
    ''' <summary>
    ''' Compares the -Mode value with UNATTENDED without regard to case. Concatenating "" turns a
    ''' Nothing value into an empty string before ToUpper.
    ''' </summary>
    Public ReadOnly Property UnattendedExecution As Boolean
        Get
            Dim dict As Dictionary(Of String, String) = CommandLineArgs
            If (dict.ContainsKey("Mode")) Then
                Return (dict.Item("Mode") & "").ToUpper = "UNATTENDED"
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Looks for the exact, case-sensitive argument including its hyphen, without using
    ''' CommandLineArgs. When present, Form1_Load clears DoWebConfigModifications and DoInstall
    ''' shows a warning.
    ''' </summary>
    Public ReadOnly Property SkipWebConfigModifications As Boolean
        Get
            Dim args() As String = Environment.GetCommandLineArgs()

            If Not args Is Nothing AndAlso args.Contains("-SkipWebConfigModifications") Then
                Return True
            End If
            Return False

        End Get
    End Property
    ''' <summary>
    ''' Exact, case-sensitive switch. It makes DoInstall leave out the .webpart upload to each site
    ''' collection's web part gallery.
    ''' </summary>
    Public ReadOnly Property SkipWebPartUpload As Boolean
        Get
            Dim args() As String = Environment.GetCommandLineArgs()

            If Not args Is Nothing AndAlso args.Contains("-SkipWebPartUpload") Then
                Return True
            End If
            Return False

        End Get
    End Property
    ''' <summary>
    ''' Exact, case-sensitive switch. It makes DoInstall neither create the configuration list nor
    ''' add its JSON column; the XAP library is still created.
    ''' </summary>
    Public ReadOnly Property SkipConfigList As Boolean
        Get
            Dim args() As String = Environment.GetCommandLineArgs()

            If Not args Is Nothing AndAlso args.Contains("-SkipConfigList") Then
                Return True
            End If
            Return False

        End Get
    End Property
    ''' <summary>
    ''' Exact, case-sensitive switch. It lets a prerequisites-only run continue even though the
    ''' solution is already in the farm store.
    ''' </summary>
    Public ReadOnly Property SkipExistingSolutionValidationOnManualMode As Boolean
        Get
            Dim args() As String = Environment.GetCommandLineArgs()

            If Not args Is Nothing AndAlso args.Contains("-SkipExistingSolutionValidationOnManualMode") Then
                Return True
            End If
            Return False

        End Get
    End Property


    ''' <summary>
    ''' The three radio buttons below select the installation mode that DoInstall branches on. This
    ''' one limits the run to licence validation and persistence.
    ''' </summary>
    Public ReadOnly Property OnlyImportLicense As Boolean
        Get
            Return rd_UpdateLicense.Checked
        End Get
    End Property
    ''' <summary>
    ''' Prerequisites-only mode: lists, files and the web part are prepared, but there is no feature
    ''' activation, deployment, solution upgrade or admin service stop.
    ''' </summary>
    Public ReadOnly Property InstallOnlyPrerequisites As Boolean
        Get
            Return rd_InstallationWithoutDeployments.Checked
        End Get
    End Property
    ''' <summary>
    ''' Mode for adding a site collection to a web app where the solution is already deployed. It
    ''' throws when the solution is missing or not deployed, and it skips the web.config changes and
    ''' the solution upgrade.
    ''' </summary>
    Public ReadOnly Property InstallInNewSiteCollectionOfExistinWebApp As Boolean
        Get
            Return rd_InstallNewSiteCollection.Checked
        End Get
    End Property
    Public ReadOnly Property CurrentVersion As String
        Get
            Return (New System.Version(Application.ProductVersion)).ToString()
        End Get
    End Property
    ''' <summary>
    ''' Runs the whole installation, and once it has finished it also acts as the Close action: on
    ''' success the button text becomes "Close", so the next click closes the form. The order is:
    ''' check the licence, stop the admin service if needed, validate and persist a non-trial
    ''' licence, add or find the farm solution, then for each checked site collection create lists,
    ''' upload files and the web part, deploy and activate, and change web.config. Finally it
    ''' upgrades the solution, activates a trial licence and re-verifies the licence. On any
    ''' exception it reports the error, restarts the admin service if it was stopped and resets the
    ''' form.
    ''' </summary>
    Private Sub DoInstall()
        If btn_Install.Text = "Close" Then
            Me.Close()
        Else
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.Cursor = Cursors.WaitCursor

            ' Becomes True only when StopService actually stopped a running service. The success
            ' path and the error path both use it so that only a service this run stopped is
            ' restarted.
            Dim adminStoppedBeforeInstallation As Boolean = False

            Dim msg As String

            Try

                ' InitLicence, called from ShowInstallTab, is the only place CurrLicence is
                ' assigned. Reaching this point without it aborts before anything is changed.
                If CurrLicence Is Nothing Then
                    Throw New Exception("Licence is not valid")
                End If

                If Not OnlyImportLicense Then
                    If lst_SiteCollectionURLz.CheckedItems.Count = 0 Then
                        AddToListView("You need to select at least one URL for the site collection")
                        Throw New Exception("You need to select at least one URL for the site collection")
                    End If
                    If InstallOnlyPrerequisites Then
                        AddToListView("Installing prerequisites only...")
                        If SkipExistingSolutionValidationOnManualMode Then AddToListView("Skipping Validation on whether the solution already exists...")
                    End If
                    If InstallInNewSiteCollectionOfExistinWebApp Then
                        AddToListView("Installing in a new site collection of existing web app...")
                    End If
                End If

                ' Budgets 4 global steps plus 10 per checked site collection; for example, 2 site
                ' collections give a maximum of 24. A full deploy pass through one site collection
                ' makes exactly ten IncreaseProgress calls, while global calls can exceed 4, which
                ' is harmless because IncreaseProgress stops at the maximum.
                ProgressBar1.Maximum = 4 + (10 * lst_SiteCollectionURLz.CheckedItems.Count)
                ShowProgress(True)

                'Get Farm And Resources
                'Licence.required AccessRights=Any
                IncreaseProgress("Getting Farm and Site collection info...")
                Dim farmServersURLz As New List(Of String)
                Dim clientAccessXMLPath As String = ""
                ' Opens the local farm's configuration, so the installer has to run on a server
                ' that is joined to the farm.
                Dim spFarm As SPFarm = SPFarm.Local

                If Not OnlyImportLicense Then
                    'WebApplication.Licence.required AccessRights=FullControl
                    If InstallInMOSS2010Or2013 AndAlso ((Not InstallOnlyPrerequisites) And Not InstallInNewSiteCollectionOfExistinWebApp) Then
                        IncreaseProgress("Stopping sharepoint administration service...")
                        adminStoppedBeforeInstallation = StopService("SPAdminV4")
                    End If
                    ' Collects the names of front-end, application and single-server machines.
                    ' They are used only in the client access policy reminder of the success
                    ' message.
                    For Each sPServer As SPServer In spFarm.Servers
                        'Skip if this farm server is not a WFE
                        If sPServer.Role = SPServerRole.WebFrontEnd Or sPServer.Role = SPServerRole.Application Or sPServer.Role = SPServerRole.SingleServer Then
                            farmServersURLz.Add(sPServer.Name)
                        End If
                    Next
                End If


                ' Non-trial licences are checked for every farm server and for software assurance
                ' against CurrentVersion before anything is deployed. The version is recorded and
                ' the licence persisted only after both checks pass. A failure here aborts the
                ' whole run with a prefixed message.
                If Not CurrLicence.IsTrial Then
                    'Validate licence
                    IncreaseProgress("Validating Licence for each of the farm servers...")
                    Try
                        CurrLicence.ValidateForAllServers("")
                        CurrLicence.ValidateSoftwareAssurance(CurrentVersion)
                        CurrLicence.ApplicationVersion = CurrentVersion
                        CurrLicence.Persist()
                    Catch ex As Exception
                        Throw New Exception("Error validating licence: " & ex.Message)
                    End Try

                End If

                'execute the installation
                If Not OnlyImportLicense Then
                    If Me.SkipWebConfigModifications Then
                        AddToListView("WARNING: Web Config Modifications will be skipped")
                    End If
                    ' The SharePoint hive's BIN folder contains stsadm.exe, which
                    ' ExecAllAdminPerndingTimerJobs runs to force pending admin jobs to execute.
                    Dim ssp2007TempPath As String = SPUtility.GetGenericSetupPath("BIN")
                    Dim stsadmPath As String = ssp2007TempPath & "\stsadm.exe"
                    ' Builds 14 to 16 get the 2010 package and build 12 the other one. Both are
                    ' expected in the extracted temporary folder.
                    Dim wspPath As String = folderPathToExtract & IIf(InstallInMOSS2010Or2013, "\BELRELIO.PowerWebForms.PowerWebFormsInstaller2010.wsp", "\BELRELIO.PowerWebForms.PowerWebFormsInstaller.wsp")

                    IncreaseProgress("Searching for previous versions of the Solution...")
                    ' The code treats a Nothing result as "solution not in the farm store" and
                    ' branches on it below.
                    Dim currPowerFormsSolution As SPSolution = spFarm.Solutions.Item(New Guid(SolutionGUID))

                    ' With no solution in the store, the new-site-collection mode cannot proceed,
                    ' and every other mode adds the WSP. With a solution present,
                    ' prerequisites-only mode refuses unless the skip-validation switch is given.
                    If currPowerFormsSolution Is Nothing Then
                        If InstallInNewSiteCollectionOfExistinWebApp Then Throw New Exception("The PowerForms solution is not installed in your farm. You should either run Full installation or 'Install Only Prerequisites' option")
                        IncreaseProgress("Adding Solution to Farm...")
                        currPowerFormsSolution = spFarm.Solutions.Add(wspPath)
                    Else
                        If InstallOnlyPrerequisites AndAlso Not SkipExistingSolutionValidationOnManualMode Then
                            Throw New Exception("You have selected manual installation, however PowerForms HTML solution is already installed in this farm. In order to proceed with the installation of prerequisites only, you should first retract and remove this solution.")

                        End If
                    End If

                    ' Each checked entry is a root web URL as listed by InitForm. Each one is
                    ' opened, and both the SPSite and the SPWeb are disposed by the Using blocks,
                    ' even when an exception leaves the loop early.
                    For Each targetRootSite As String In lst_SiteCollectionURLz.CheckedItems

                        Using sc As New SPSite(IIf(targetRootSite.Contains("http://") Or targetRootSite.Contains("https://"), targetRootSite, "http://" & targetRootSite).ToString())
                            IncreaseProgress("Opening web at " & targetRootSite)
                            Using spSiteCollection As SPWeb = sc.OpenWeb
                                IncreaseProgress(targetRootSite & ": Checking required lists availability...")
                                Dim configListExists As Boolean = False

                                ' Looking up a list by title throws when the title is absent. The
                                ' empty Catch turns that into configListExists = False, and the
                                ' same is done for the library below.
                                Try
                                    configListExists = Not spSiteCollection.Lists.Item(ConfListName) Is Nothing
                                Catch ex As Exception
                                End Try

                                Dim xapLibraryExists As Boolean = False

                                Try
                                    xapLibraryExists = Not spSiteCollection.Lists.Item(XAPDocLibraryName) Is Nothing
                                Catch ex As Exception
                                End Try
                                IncreaseProgress(targetRootSite & ": Creating Configuration List...")
                                'spSiteCollection.Licence.required AccessRights=Create
                                If Not SkipConfigList Then
                                    ' A new configuration list gets required ListName, ListUrl and
                                    ' Metadata columns and optional JSON, ContentTypeName and
                                    ' Condition columns. Update is called once after all fields
                                    ' are added.
                                    If Not configListExists Then
                                        'Create Custom config list
                                        spSiteCollection.Lists.Add(ConfListName, "A custom list holding configuration info for BELRELIO Power Forms", SPListTemplateType.GenericList)
                                        spSiteCollection.Update()

                                        Dim configList As SPList = spSiteCollection.Lists.Item(ConfListName)
                                        configList.Fields.Add("ListName", SPFieldType.Text, True) 'InternalName
                                        configList.Fields.Add("ListUrl", SPFieldType.Text, True) 'url of the document library (or list to display the form on)
                                        configList.Fields.Add("Metadata", SPFieldType.Note, True) 'field holding (serialized) the collection of form data
                                        configList.Fields.Add("JSON", SPFieldType.Note, False)
                                        configList.Fields.Add("ContentTypeName", SPFieldType.Text, False)
                                        configList.Fields.Add("Condition", SPFieldType.Text, False)
                                        configList.Update()
                                    Else
                                        'Make sure we add the json column
                                        Dim configList As SPList = spSiteCollection.Lists.Item(ConfListName)
                                        If Not configList.Fields.ContainsField("JSON") Then
                                            AddToListView("Appending JSON column to customizations list...")
                                            configList.Fields.Add("JSON", SPFieldType.Note, False)
                                            configList.Update()
                                        End If
                                    End If
                                Else
                                    AddToListView("Skipping due to SkipConfigList option")
                                End If


                                IncreaseProgress(targetRootSite & ": Creating XAP Document Library")
                                'Create XAP storage library
                                If Not xapLibraryExists Then
                                    spSiteCollection.Lists.Add(XAPDocLibraryName, "This document library holds the XAP silverlight file for the BELRELIO Power Forms Designer GUI", SPListTemplateType.DocumentLibrary)
                                End If

                                'upload files
                                'spSiteCollection.Licence.required AccessRights=Add Items
                                IncreaseProgress(targetRootSite & ": Uploading XAP file and Designer toolbox...")
                                ' The file is read completely into memory with a single Read call
                                ' before the upload. An array declared with an upper bound of
                                ' Length - 1 has exactly Length bytes, and an empty file gives an
                                ' empty array.
                                Dim filePath As String = folderPathToExtract & "\BELRELIO.PowerWebForms.Designer.xap"
                                Dim spFileColl As SPFileCollection = spSiteCollection.Folders.Item(XAPDocLibraryName).Files

                                Dim fs As FileStream = File.OpenRead(filePath)
                                Dim bytes(fs.Length - 1) As Byte
                                fs.Read(bytes, 0, fs.Length)
                                fs.Close()
                                fs.Dispose()
                                Dim strRemoteFilePath As String = spSiteCollection.Url & "/" & XAPDocLibraryName & "/BELRELIO.PowerWebForms.Designer.xap"
                                ' The True argument overwrites any XAP already in the library, so
                                ' re-running the installer replaces the designer.
                                spFileColl.Add(strRemoteFilePath, bytes, True)
                                spSiteCollection.Update()

                                Dim xapDocFolder As SPFolder = spSiteCollection.Folders.Item(XAPDocLibraryName)

                                ' Reading as text and encoding again with Encoding.UTF8.GetBytes
                                ' produces UTF-8 bytes without a byte order mark, even if the
                                ' source file had one.
                                Dim toolboxXMLContent As String = File.ReadAllText(folderPathToExtract & "\Toolbox.xml", System.Text.Encoding.UTF8)
                                Dim toolboxxXMLcontentInBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(toolboxXMLContent)
                                Dim toolboxFileRemotePath As String = spSiteCollection.Url & "/" & XAPDocLibraryName & "/Toolbox.xml"
                                spFileColl.Add(toolboxFileRemotePath, toolboxxXMLcontentInBytes, True)
                                spSiteCollection.Update()

                                IncreaseProgress(targetRootSite & ": Installing HTML Template and Tools...")

                                '4:Upload web parts to gallery
                                IncreaseProgress(targetRootSite & ": Uploading web parts to gallery...")

                                If SkipWebPartUpload Then
                                    AddToListView("Skipping due to 'SkipWebPartUpload' option")
                                Else

                                    ' The web part gallery of the site collection. The run aborts
                                    ' for this site when no gallery exists.
                                    Dim webPartCollection As SPList = sc.GetCatalog(SPListTemplateType.WebPartCatalog)
                                    If webPartCollection Is Nothing Then
                                        Throw New Exception("No web part gallery found for this site collection. The installation needs at least one web part gallery to continue")
                                    End If

                                    Dim webRootFolder As SPFolder = webPartCollection.RootFolder
                                    Dim fi As FileInfo = New FileInfo(folderPathToExtract & "\HTMLPowerFormsWebPart.webpart")
                                    Dim fstr As FileStream = fi.Open(FileMode.Open, FileAccess.Read)
                                    ' The .webpart file is streamed into the gallery root with
                                    ' overwrite enabled, and the returned SPFile is updated at
                                    ' once.
                                    webRootFolder.Files.Add("HTMLPowerFormsWebPart.webpart", fstr, True).Update()
                                    fstr.Close()
                                End If

                                If Not InstallOnlyPrerequisites Then
                                    Dim pfSolutionDeployed As Boolean = False

                                    ' Marks the solution as deployed for this site collection when
                                    ' its URL is among the sites of any web app the solution is
                                    ' deployed to. The URL comparison is exact and case-sensitive.
                                    For Each deployedWebApp As SPWebApplication In currPowerFormsSolution.DeployedWebApplications
                                        If (deployedWebApp.Sites.Count > 0) Then
                                            For Each iSite As SPSite In deployedWebApp.Sites
                                                If iSite.Url = sc.Url Then
                                                    pfSolutionDeployed = True
                                                End If
                                            Next
                                        End If
                                    Next

                                    Dim featureGuidAsIs As New Guid(FeatureGUID)
                                    'deploy solution to web application 
                                    If InstallInNewSiteCollectionOfExistinWebApp Then
                                        If Not pfSolutionDeployed Then
                                            Throw New Exception("The PowerForms solution is not deployed in this web application. You should run a full installation in order to configure PowerForms property for this site collection!")
                                        End If
                                    Else

                                        ' The collection holds only this site's web app, so
                                        ' retract and deploy affect just that application.
                                        Dim targetWebApps As New Collection(Of SPWebApplication)

                                        targetWebApps.Add(sc.WebApplication)
                                        ' A web app already handled in this run (see
                                        ' FixedConfigWebApps) is neither retracted nor deployed
                                        ' again.
                                        If FixedConfigWebApps.Contains(sc.WebApplication.Id.ToString()) Then
                                            IncreaseProgress(targetRootSite & ": Solution installed to this web app")

                                        Else
                                            'deploy the solution with MS way
                                            IncreaseProgress(targetRootSite & ": Deactivating any existing PowerForm features...")

                                            ' When already deployed, the feature is removed first,
                                            ' then the solution is retracted and pending admin
                                            ' jobs are forced. The loop polls JobExists every 500
                                            ' ms and pumps messages so the window keeps
                                            ' repainting.
                                            If pfSolutionDeployed Then

                                                If Not sc.Features.Item(featureGuidAsIs) Is Nothing Then
                                                    AddToListView(targetRootSite & ": Deactivating PowerForms HTML feature to site collection " & sc.Url)
                                                    sc.Features.Remove(featureGuidAsIs)
                                                End If

                                                AddToListView(targetRootSite & ": Solution already deployed to this collection...")
                                                AddToListView(targetRootSite & ": Retracting solution...")
                                                ' A start time one day in the past makes the timer
                                                ' job eligible to run at once, and
                                                ' ExecAllAdminPerndingTimerJobs then forces it.
                                                currPowerFormsSolution.Retract(Now.AddDays(-1), targetWebApps)
                                                ExecAllAdminPerndingTimerJobs(stsadmPath)

                                                AddToListView(targetRootSite & ": Waiting for the solution to be retracted on all servers...This may take several minutes...")
                                                Do While currPowerFormsSolution.JobExists
                                                    System.Threading.Thread.Sleep(500)
                                                    Me.Refresh()
                                                    Windows.Forms.Application.DoEvents()
                                                Loop

                                            End If

                                            IncreaseProgress(targetRootSite & ": Deploying solution to site collection...")
                                            ' Deploys with global installation of web part pack
                                            ' DLLs and with force set, to the single web app in
                                            ' targetWebApps. The run then blocks until the
                                            ' deployment job finishes.
                                            currPowerFormsSolution.Deploy(Now.AddDays(-1), True, targetWebApps, True)
                                            ExecAllAdminPerndingTimerJobs(stsadmPath)

                                            AddToListView(targetRootSite & ": Waiting for the solution to be deployed on all servers...This may take several minutes...")
                                            ' The loop exits only when the freshly reloaded
                                            ' solution reports Deployed and has no job pending.
                                            Do While Not currPowerFormsSolution.Deployed OrElse currPowerFormsSolution.JobExists
                                                System.Threading.Thread.Sleep(500)
                                                Me.Refresh()
                                                Windows.Forms.Application.DoEvents()
                                                'existingSolution.Deployed still seems 'false' although the solution gets deployed!
                                                currPowerFormsSolution = spFarm.Solutions.Item(New Guid(SolutionGUID))

                                            Loop

                                        End If

                                    End If
                                    'Activate FEATURE per each target site collection
                                    'spSiteCollection.Licence.required AccessRights=Manage Features
                                    IncreaseProgress(targetRootSite & ": Activating PowerForms HTML feature...")

                                    ' The feature is removed when present, so Add always starts
                                    ' from the deactivated state and does not meet an already
                                    ' active feature.
                                    If Not sc.Features.Item(featureGuidAsIs) Is Nothing Then
                                        AddToListView("Deactivating PowerForms HTML feature to site collection " & sc.Url)
                                        sc.Features.Remove(featureGuidAsIs)
                                    End If
                                    sc.Features.Add(featureGuidAsIs)

                                End If 'nested Ifs for the 'Install Only Prerequisites skip

                                'create demo sites if necessary
                                If chk_CreateDemoSite.Checked Then
                                    Try

                                        ' DemoProgress is attached so that the demo builder's
                                        ' progress messages reach the status label and the message
                                        ' log.
                                        Dim d As New DemoCreator
                                        AddHandler d.Progress, AddressOf DemoProgress
                                        d.CreateDemo(sc.Url, "PowerForms HTML Demo Site", "PowerFormsDemoSiteHTML", folderPathToExtract)
                                    Catch ex As Exception
                                        lbl_Status.Text = "Status: " & ex.Message
                                        Me.AddToListView(targetRootSite & ": " & ex.Message)
                                    End Try

                                End If

                                Try
                                    ' Web.config changes are made once per web app, recorded in
                                    ' FixedConfigWebApps, and never made in the
                                    ' new-site-collection mode.
                                    If Not InstallInNewSiteCollectionOfExistinWebApp AndAlso Me.DoWebConfigModifications Then
                                        Me.AddToListView(targetRootSite & ": Modifying configuration settings")
                                        If FixedConfigWebApps.Contains(sc.WebApplication.Id.ToString()) Then
                                            AddToListView(targetRootSite & ": Skipping config modification (already applied)")

                                        Else
                                            FixConfigFile(sc.WebApplication)
                                            FixedConfigWebApps.Add(sc.WebApplication.Id.ToString())

                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Any failure while changing web.config aborts the whole run
                                    ' with this message instead of moving on to the next site
                                    ' collection.
                                    Throw New Exception("Could not apply necessary modifications to web.config file. Details: " & ex.Message)
                                End Try

                            End Using
                        End Using 'spSite

                    Next


                    ' Full installs upgrade the farm solution from the same WSP after all site
                    ' collections are processed and force the admin jobs. The admin service is
                    ' then restarted only if this run stopped it.
                    If (Not InstallOnlyPrerequisites AndAlso Not InstallInNewSiteCollectionOfExistinWebApp) Then
                        IncreaseProgress("Updating solution in farm...")
                        currPowerFormsSolution.Upgrade(wspPath)
                        ExecAllAdminPerndingTimerJobs(stsadmPath)

                        If adminStoppedBeforeInstallation Then
                            AddToListView("Restarting sharepoint administration service")
                            StartService("SPAdminV4")
                            ' Cleared so the block after the Try does not start the service a
                            ' second time.
                            adminStoppedBeforeInstallation = False
                        End If

                    End If
                End If 'not onlyuploadlicence


                Try

                    ' A trial licence is activated only after installation succeeded, recording
                    ' CurrentVersion, and then persisted.
                    If CurrLicence.IsTrial Then
                        IncreaseProgress("Activating Trial Licence...")
                        CurrLicence.ApplicationVersion = CurrentVersion
                        CurrLicence.ActivateTrial()
                        CurrLicence.Persist()
                    End If

                    AddToListView("Final licence verification...")
                    ' The final check builds a fresh licensing instance through the one-argument
                    ' (edition) constructor, the same one Form1_Load uses to read the stored
                    ' licence. It then logs the key, application name and expiry and validates all
                    ' servers against CurrentVersion.
                    Dim params As New List(Of Object)
                    params.Add(SelectedPFEdition.ToString())
                    Dim licence = InstantiateObject("BELRELIO.Licencing", "SharepointLicence", params.ToArray())
                    AddToListView("Activation Code:" & licence.Key & IIf(licence.IsTrial, " (trial)", ""))
                    AddToListView("Licence Application:" & licence.ApplicationName)
                    AddToListView("Expires:" & licence.Expires.ToString())
                    licence.ValidateForAllServers(CurrentVersion)
                Catch ex As Exception
                    Throw New Exception("Error verifying licence: " & ex.Message)
                End Try

                msg = "Installation succesfully Completed for the selected site collection(s)!"
                ' In unattended mode the message repeats the command-line values. Reading these
                ' properties re-parses the arguments each time.
                If UnattendedExecution Then
                    msg &= vbNewLine & "Site Collection URL: " & CommandLineSiteCollectionURL
                    msg &= vbNewLine & "License Activation Code: " & CommandLineLicenceActivationCode
                    msg &= vbNewLine & "License File Path: " & CommandLineLicenceFilePath
                End If
                If InstallOnlyPrerequisites Then
                    msg &= System.Environment.NewLine & "You should now open Central Administration and deploy the BELRELIO.PowerFormsHTML installation solution to the selected web applications."
                End If
                If Not SkipClientAccessPolicyXML Then
                    msg &= "Please ensure that the clientaccesspolicy.xml exists (and is readable by all sharepoint users) in the following directory: "
                    msg &= vbNewLine & clientAccessXMLPath & vbNewLine & vbNewLine
                    msg &= "For EACH of the following sharepoint servers: " & vbNewLine
                    For Each s As String In farmServersURLz
                        msg &= s & vbNewLine
                    Next
                End If

                ' In licence-only mode the whole message built above is replaced.
                If OnlyImportLicense Then msg = "Succesfully updated license info for this farm!"
                IncreaseProgress("Operation Completed")
                ' Forces the bar full, since the number of steps actually taken can be below the
                ' budget.
                ProgressBar1.Value = ProgressBar1.Maximum
                AddToListView(msg)
                If UnattendedExecution Then
                    Log(msg, False, True)
                Else
                    MessageBox.Show(msg, "Power Forms: Succesfull installation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                Dim msgbody As String = ex.Message
                If Not ex.InnerException Is Nothing Then
                    msgbody = ex.InnerException.Message
                End If
                AddToListView("Error: " & msgbody)
                If UnattendedExecution Then
                    Log("Error: " & msgbody, True, True)
                Else
                    MessageBox.Show("Error: " & msgbody, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ' A failed restart is reported separately and tells the user to start the service
                ' manually. It does not replace the original error already shown.
                If adminStoppedBeforeInstallation Then
                    Try
                        StartService("SPAdminV4")
                    Catch ex2 As Exception
                        Dim msg2 As String = "After installation failure, starting Sharepoint Administration Service also failed. You must start this service manually. Details: " & ex2.Message
                        If UnattendedExecution Then
                            Log(msg2, True, True)
                        Else
                            MessageBox.Show(msg2, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End Try
                End If
                InitForm()
                Windows.Forms.Cursor.Current = Cursors.Default
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
            ' Success path: restarts the admin service only if the upgrade branch above did not
            ' already do so.
            If adminStoppedBeforeInstallation Then
                Try
                    StartService("SPAdminV4")
                Catch ex As Exception
                    Dim startErrorMsg As String = "Error: Starting sharepoint administration service failed. You must start this service manually. Details: " & ex.Message
                    If UnattendedExecution Then
                        Log(startErrorMsg, True, True)
                    Else
                        MessageBox.Show(startErrorMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End Try
            End If
            Windows.Forms.Cursor.Current = Cursors.Default
            Me.Cursor = Cursors.Default
            btn_Back.Enabled = False
            ' Becomes the Close action that DoInstall checks first. Disabling Back stops the
            ' wizard from being re-entered after completion.
            btn_Install.Text = "Close"
            btn_Install.Enabled = True
            If UnattendedExecution Then
                ' Unattended runs end the process after success. The error path above returns
                ' before reaching this point.
                Close()
                Application.Exit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handler for the demo builder's Progress event. DoEvents lets the label and the log repaint
    ''' while the demo is being built.
    ''' </summary>
    Private Sub DemoProgress(ByVal msg As String)
        lbl_Status.Text = "Status: " & msg
        AddToListView(msg)
        Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns True only when the service was not running and this call started it and waited until
    ''' it reports Running, with no timeout. It returns False when the service was already running
    ''' or any error occurred; errors are logged to the message box rather than thrown.
    ''' </summary>
    Public Function StartService(ServiceName As String) As Boolean
        Dim oSvcController As ServiceProcess.ServiceController

        Try
            oSvcController = New ServiceProcess.ServiceController(ServiceName)

            If Not oSvcController.Status = ServiceProcess.ServiceControllerStatus.Running Then
                oSvcController.Start()
                'Wait here until the service enters into the running state.
                oSvcController.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            AddToListView("Could not stop service " & ServiceName & ". Details: " & e.Message)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Returns True only when the service was running and this call stopped it and waited for
    ''' Stopped. DoInstall relies on that result to decide whether to restart the service later.
    ''' </summary>
    Public Function StopService(ServiceName As String) As Boolean
        Dim oSvcController As ServiceProcess.ServiceController

        Try
            oSvcController = New ServiceProcess.ServiceController(ServiceName)

            If oSvcController.Status = ServiceProcess.ServiceControllerStatus.Running Then
                oSvcController.Stop()
                'Wait here until the service enters into the stopped state.
                oSvcController.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            AddToListView("Could not stop service " & ServiceName & ". Details: " & e.Message)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Runs stsadm with execadmsvcjobs to execute pending administrative timer jobs right away. The
    ''' parameter has no type and is therefore passed as an Object.
    ''' </summary>
    Public Sub ExecAllAdminPerndingTimerJobs(ByVal stsadmPath)
        Dim error_str As String
        Dim output_str As String
        ExecStsAdmOperation(stsadmPath, " -o execadmsvcjobs", error_str, output_str)
    End Sub
    ''' <summary>
    ''' Runs stsadm hidden with both output streams redirected. Standard error is read to the end
    ''' first, then standard output, which is echoed to the message log. Any text on standard error
    ''' throws before WaitForExit, so stderr output counts as failure whatever the exit code.
    ''' </summary>
    Public Sub ExecStsAdmOperation(ByVal stsadmPath As String, ByVal Arguments As String, ByRef error_str As String, ByRef output_str As String)
        Dim process1 As New System.Diagnostics.Process
        process1.StartInfo = New ProcessStartInfo(stsadmPath, Arguments)

        process1.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        process1.StartInfo.UseShellExecute = False
        process1.StartInfo.CreateNoWindow = True
        process1.StartInfo.RedirectStandardOutput = True
        process1.StartInfo.RedirectStandardError = True
        process1.Start()
        error_str = process1.StandardError.ReadToEnd()
        output_str = process1.StandardOutput.ReadToEnd()
        Me.AddToListView(output_str)

        If Not String.IsNullOrEmpty(error_str) Then
            Throw New Exception("Error in stsadm operation: " & error_str)
        End If
        Windows.Forms.Application.DoEvents()
        Me.BringToFront()
        Me.Focus()
        process1.WaitForExit()
    End Sub

    ''' <summary>
    ''' Same pattern as ExecStsAdmOperation, but only standard error is redirected and read. Any
    ''' stderr text throws an exception naming operationName, and the process is disposed after it
    ''' exits.
    ''' </summary>
    Public Sub ExecProgram(ByVal ExePath As String, ByVal Arguments As String, ByRef error_str As String, ByRef output_str As String, ByVal operationName As String)
        Dim process1 As New System.Diagnostics.Process
        process1.StartInfo = New ProcessStartInfo(ExePath, Arguments)
        process1.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        process1.StartInfo.UseShellExecute = False
        process1.StartInfo.CreateNoWindow = True
        process1.StartInfo.RedirectStandardOutput = False
        process1.StartInfo.RedirectStandardError = True
        process1.Start()
        error_str = process1.StandardError.ReadToEnd()
        If Not String.IsNullOrEmpty(error_str) Then
            Throw New Exception("Error in " + operationName + " operation: " & error_str)
        End If
        Windows.Forms.Application.DoEvents()
        Me.BringToFront()
        Me.Focus()
        process1.WaitForExit()
        process1.Dispose()
    End Sub
    ''' <summary>
    ''' Loads "&lt;AssemblyName&gt;.dll" from the extracted folder as raw bytes and creates an
    ''' instance of the type named namespace-equals-assembly-name, for example "Asm" and "Cls" give
    ''' "Asm.Cls". Because the assembly is loaded from a byte array, the file itself is not held
    ''' open and the temporary folder can still be deleted on close.
    ''' </summary>
    Function InstantiateObject(AssemblyName As String, className As String, constructorParameters() As Object) As Object
        Dim cInfo As System.Reflection.ConstructorInfo = Nothing
        Dim aType As System.Type = Nothing
        Dim instance As Object = Nothing
        Dim filepath As String = folderPathToExtract & "\" & AssemblyName & ".dll"

        Try

            Dim fi As FileInfo = New FileInfo(filepath)
            Dim fstr As FileStream = fi.OpenRead()
            Dim fLength As Long = fstr.Length
            ' A missing file throws from OpenRead before this point; a zero-length file reaches
            ' the explicit exception.
            If fLength > 0 Then
                Dim bytes(fLength - 1) As Byte
                fstr.Read(bytes, 0, fLength)
                fstr.Close()
                aType = System.Reflection.Assembly.Load(bytes).GetType(AssemblyName & "." & className)
            Else
                Throw New Exception("A licence dependency is missing. BELRELIO.Licencing.dll was not found")
            End If

            'Find the constructor for the type. 
            'get constructor method. This is an array of paramters.
            Dim ctorParamTypes As New System.Collections.Generic.List(Of Type)

            ' The constructor is chosen by the run-time types of the arguments: two strings select
            ' a (String, String) constructor. Nothing or an empty array selects the parameterless
            ' one.
            If Not constructorParameters Is Nothing AndAlso constructorParameters.Length > 0 Then
                For Each tParam In constructorParameters
                    ctorParamTypes.Add(tParam.GetType())
                Next
            End If
            If ctorParamTypes.Count > 0 Then
                cInfo = aType.GetConstructor(ctorParamTypes.ToArray())
            Else
                cInfo = aType.GetConstructor(Type.EmptyTypes)
            End If


            'Use the ConstructorInfo object to invoke the non-default constructor on objInstance.
            instance = cInfo.Invoke(constructorParameters)
        Catch ex As Exception
            Throw ex

        Finally
            cInfo = Nothing
            aType = Nothing

        End Try

        Return instance
    End Function

    Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub
    ''' <summary>
    ''' Drops the licence object and deletes the extracted folder with all its contents. Failures,
    ''' such as a file still in use, are ignored.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CurrLicence = Nothing
        Try
            Delete(folderPathToExtract, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' Removes leftovers from an earlier run so that the expansion starts with an empty
            ' folder.
            Try 'try and delete the tmp files from previous execution
                Delete(folderPathToExtract, True)
            Catch ex As Exception

            End Try
            CreateDirectory(folderPathToExtract)
            'Extract files from CABINET file
            Dim error_str As String = ""
            Dim output_str As String = ""
            ' expand.exe with -F:* extracts every file of the CAB into the folder; both paths are
            ' quoted so spaces survive. Any text on standard error throws, and the outer Catch
            ' then shows a message and ends the process.
            ExecProgram("expand.exe", " """ & Application.StartupPath & "\BELRELIO.PowerWebForms.SetupPackage.cab"" " & """" & folderPathToExtract & """" & " -F:*", error_str, output_str, "extract")

            Try
                ' Hiding the folder is cosmetic; failure is ignored.
                SetAttr(folderPathToExtract, FileAttribute.Hidden)
            Catch ex As Exception
            End Try


        Catch ex As Exception
            MessageBox.Show("Error extracting cab file: " & ex.Message & vbNewLine & "Please make sure that BELRELIO.PowerWebFormsSetupPackage.cab and that you have write permissions to the specific directory", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try

        ' Default URL for Button1_Click, which looks up the web app at the URL in this box and
        ' runs FixConfigFile on it.
        TextBox1.Text = "http://portal.example:1500"
        ' Index 0 stands for "no version chosen". ShowInstallTab refuses to continue while the
        ' index is 0 or less, and the build check below overrides it when it can.
        lst_TargetVersion.SelectedIndex = 0
        Dim actionReason As String = "Please insert a Licence Key"
        Dim defaultLicenceKeyPowerForms As String = ""
        CurrPFEdition = PowerFormsEdition.None
        Try
            Dim params As New List(Of Object)
            params.Add("PowerWebForms")
            ' A licence already stored in the farm and not a trial pre-fills the key and the
            ' serialized text and shows a placeholder instead of a file path. The trial option is
            ' then disabled below. Any failure leaves the form in the "enter a licence" state.
            Dim licence = InstantiateObject("BELRELIO.Licencing", "SharepointLicence", params.ToArray())
            actionReason &= System.Environment.NewLine & "(the following one is already used in the Sharepoint Farm)"
            'if licence is installed and it is a valid one, disable trial option, en-close licence key (defaultLicenceKeyPowerForms) & enable traditionnal mode
            If licence.LoadFromPersistedMedium AndAlso Not licence.IsTrial Then
                defaultLicenceKeyPowerForms = licence.Key
                CurrLicenceSerialized = licence.Serialize()
                txt_LicenceFile.Text = "[Licence file already stored for PowerForms-HTML]"
                txt_LicenceFile.Font = New Font(txt_LicenceFile.Font.FontFamily.Name, txt_LicenceFile.Font.Size, (FontStyle.Italic))
                CurrPFEdition = PowerFormsEdition.PowerWebForms

            End If

        Catch ex As Exception
        End Try


        Try

            ' Maps the farm build major to the version list and locks it. For builds 15 and 16
            ' web.config modifications are turned off. Other builds leave the list at index 0 and
            ' enabled for manual choice.
            Dim installedBuildMajorVersion = SPFarm.Local.BuildVersion.Major
            Select Case installedBuildMajorVersion
                Case 12 'MOSS 2007
                    lst_TargetVersion.SelectedIndex = 1
                    lst_TargetVersion.Enabled = False
                Case 14 'sp2010
                    lst_TargetVersion.SelectedIndex = 2
                    lst_TargetVersion.Enabled = False
                Case 15 'sp2013
                    lst_TargetVersion.SelectedIndex = 3
                    lst_TargetVersion.Enabled = False
                    Me.DoWebConfigModifications = False
                Case 16 'sp2016/19
                    lst_TargetVersion.SelectedIndex = 4
                    lst_TargetVersion.Enabled = False
                    Me.DoWebConfigModifications = False


            End Select
        Catch ex As Exception
            ' A farm that cannot be opened only produces this warning. Loading continues and
            ' InitForm will report that no site collections could be loaded.
            MessageBox.Show("Error trying to open Sharepoint Farm: " & ex.Message & vbNewLine & vbNewLine & "Please make sure the correct version of Sharepoint Server is installed on this machine. " & vbNewLine & "Also for Windows 2008 (or above) systems, make sure and you are running the installer with the 'Run As Administrator' option.")

        End Try


        ' The command-line switch overrides the build-based setting, so web.config changes can
        ' only be turned off here, never turned on.
        If Me.SkipWebConfigModifications Then
            Me.DoWebConfigModifications = False
        End If

        If defaultLicenceKeyPowerForms <> "" Then
            rd_ValidLicence.Checked = True
            rd_Trial.Checked = False
            ' The handler is called directly with Nothing arguments to enable the key and file
            ' controls for the pre-filled licence.
            rd_ValidLicence_CheckedChanged(Nothing, Nothing)
            txt_LicenceKey.Text = defaultLicenceKeyPowerForms
            rd_Trial.Enabled = False
        End If

        ' Bolds from offset 0 for the combined length of the first two lines. The EULA text must
        ' therefore have at least two lines, or Lines(1) throws.
        txt_EULA.Select(0, txt_EULA.Lines(0).Length + txt_EULA.Lines(1).Length)
        txt_EULA.SelectionFont = New Font(txt_EULA.Font.FontFamily.Name, txt_EULA.Font.Size, (FontStyle.Bold))
        txt_EULA.Select(0, 0)

        Dim pi As New System.Version(Application.ProductVersion)

        lbl_Version.Text = "v" & Me.CurrentVersion

        ShowWelcomeTab()
        ' Fills the site collection list used by the Install tab.
        InitForm()


    End Sub
    ''' <summary>
    ''' Builds the licensing object from LicenceKey and the edition name. A non-trial licence is
    ''' then loaded from CurrLicenceSerialized and checked for software assurance against
    ''' CurrentVersion, and any exception reaches ShowInstallTab's message. A trial only marks the
    ''' window caption.
    ''' </summary>
    Public Sub InitLicence()
        Dim params As New List(Of Object)

        params.Add(LicenceKey)
        params.Add(SelectedPFEdition.ToString())
        CurrLicence = InstantiateObject("BELRELIO.Licencing", "SharepointLicence", params.ToArray())

        If Not CurrLicence.IsTrial Then
            CurrLicence.Deserialize(CurrLicenceSerialized)
            CurrLicence.ValidateSoftwareAssurance(CurrentVersion)
        Else
            Me.Text &= " (trial)"
        End If
    End Sub
    ''' <summary>
    ''' Reads the whole file with StreamReader's default UTF-8 decoding, which honours a byte order
    ''' mark. An unreadable path throws to the caller.
    ''' </summary>
    Public Function ReadFile(path As String) As String
        Dim sr As StreamReader = New StreamReader(path)
        Dim str As String = sr.ReadToEnd()
        sr.Close()
        Return str
    End Function
    ''' <summary>
    ''' Resets the progress UI and rebuilds the site collection list from the root web URL of every
    ''' site in every content web app. Duplicates are skipped, and errors for one site or one web
    ''' app are ignored so the rest still load. The list is cleared first, so earlier check marks
    ''' are lost.
    ''' </summary>
    Public Sub InitForm()
        lbl_Status.Text = ""
        btn_Install.Enabled = True
        txt_Messages.ReadOnly = True
        ShowProgress(False)
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 14

        Try
            lst_SiteCollectionURLz.Items.Clear()
            Dim farm As SPFarm = SPFarm.Local
            Dim cntService As SPWebService = SPWebService.ContentService

            For Each w As SPWebApplication In cntService.WebApplications()
                Try

                    For Each s As SPSite In w.Sites()
                        Try
                            Dim surl As String = s.RootWeb.Url
                            If surl Is Nothing Then surl = ""
                            If Not lst_SiteCollectionURLz.Items.Contains(surl) Then lst_SiteCollectionURLz.Items.Add(surl)
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try


            Next
        Catch ex As Exception
            MessageBox.Show("Could not load site collections. Details: " & ex.Message)

        End Try


    End Sub
    ''' <summary>
    ''' Both wizard buttons are disabled while progress is shown, so the user cannot start a second
    ''' run or go back during an install.
    ''' </summary>
    Public Sub ShowProgress(show As Boolean)
        lbl_Status.Visible = show
        lbl_Status.Text = "Status: Initializing..."
        ProgressBar1.Visible = show
        lbl_Status.Refresh()
        ProgressBar1.Refresh()
        Me.Refresh()
        btn_Install.Enabled = Not show
        btn_Back.Enabled = Not show
    End Sub
    ''' <summary>
    ''' The bar never passes its maximum, so extra steps only update the text. DoEvents keeps the
    ''' form responsive between the long SharePoint calls.
    ''' </summary>
    Public Sub IncreaseProgress(msg As String)
        lbl_Status.Text = "Status: " & msg
        AddToListView(msg)
        If (ProgressBar1.Value < ProgressBar1.Maximum) Then ProgressBar1.Value += 1
        lbl_Status.Refresh()
        ProgressBar1.Refresh()
        Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub AddToListView(ByVal message As String)
        txt_Messages.AppendText(message & System.Environment.NewLine)

        ' AppendText always adds at least a newline, so Length - 1 is never negative. Placing the
        ' caret at the end and scrolling to it keeps the newest message visible.
        txt_Messages.SelectionStart = txt_Messages.Text.Length - 1
        txt_Messages.SelectionLength = 0
        txt_Messages.ScrollToCaret()
        txt_Messages.Refresh()

    End Sub


    Private Sub CancelForm()
        If MessageBox.Show("Are you sure you want to cancel the installation?", "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Me.Close()
            Application.Exit()
        End If
    End Sub
    ''' <summary>
    ''' First tab. Here Back acts as Cancel (see btn_Back_Click).
    ''' </summary>
    Private Sub ShowWelcomeTab()
        btn_Install.Text = "Next >>"
        btn_Install.Enabled = True
        btn_Back.Text = "Cancel"
        TabControl1.SelectTab(tb_Welcome)
        lbl_Status.Text = ""
    End Sub
    ''' <summary>
    ''' The agreement box is unchecked on every visit, so Next stays disabled until the user agrees
    ''' again through chk_Agree_CheckedChanged.
    ''' </summary>
    Private Sub ShowAgreementTab()
        btn_Install.Enabled = False
        chk_Agree.Checked = False
        btn_Install.Enabled = False
        btn_Back.Text = "<< Back"
        TabControl1.SelectTab(tb_EULA)
    End Sub
    ''' <summary>
    ''' In licence-only mode the button text signals that the next click performs the update
    ''' directly.
    ''' </summary>
    Private Sub ShowLicenceTab()
        btn_Install.Enabled = True
        If OnlyImportLicense Then
            btn_Install.Text = "Update License!"
        Else
            btn_Install.Text = "Next >>"
        End If

        btn_Back.Text = "<< Back"
        TabControl1.SelectTab(tb__Licencing)
    End Sub
    ''' <summary>
    ''' Checks that a version is chosen and that a non-trial licence has both a key and file
    ''' contents, then builds CurrLicence. Any failing check or licensing exception leaves the
    ''' wizard on the licence tab.
    ''' </summary>
    Private Sub ShowInstallTab()

        If lst_TargetVersion.SelectedIndex <= 0 Then
            MessageBox.Show("Please specify Sharepoint version in order to proceed!")
            Exit Sub
        End If

        SelectedPFEdition = PowerFormsEdition.PowerWebForms

        If rd_ValidLicence.Checked Then
            If txt_LicenceKey.Text.Trim() = "" Then
                MessageBox.Show("A key must be entered in order to proceed!")
                Exit Sub
            End If
            If String.IsNullOrEmpty(CurrLicenceSerialized) Then
                MessageBox.Show("A valid licence file was not selected!")
                Exit Sub
            End If
        End If

        txt_Messages.Clear()
        Try

            ' The trial radio decides the key: TrialLicenceKey for a trial, otherwise the typed
            ' text untrimmed.
            LicenceKey = IIf(rd_Trial.Checked, TrialLicenceKey, txt_LicenceKey.Text)
            InitLicence()

        Catch ex As Exception
            MessageBox.Show("Error validating licence: " & ex.Message & vbNewLine & vbNewLine & "Please ensure the activation code is correct and the licence file (*.belrelio) is valid.")
            Exit Sub
        End Try

        btn_Install.Text = "Install Now"
        ' In licence-only mode no site collection can be checked, matching DoInstall skipping all
        ' site work.
        lst_SiteCollectionURLz.Enabled = Not OnlyImportLicense

        TabControl1.SelectTab(tb_Install)

    End Sub
    ''' <summary>
    ''' Edition names whose ToString text is passed to the licensing constructor.
    ''' </summary>
    Enum PowerFormsEdition
        None
        PowerWebForms

    End Enum

    Private Sub rd_ValidLicence_CheckedChanged(sender As Object, e As EventArgs) Handles rd_ValidLicence.CheckedChanged
        txt_LicenceKey.Enabled = rd_ValidLicence.Checked
        txt_LicenceFile.Enabled = rd_ValidLicence.Checked
        btn_Browse.Enabled = rd_ValidLicence.Checked
        If txt_LicenceKey.Enabled Then
            txt_LicenceKey.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Unattended counterpart of btn_Browse_Click: it takes the licence path and activation code
    ''' from the command line. A failed file read logs the details and closes the form; Form1_Shown
    ''' checks IsDisposed afterwards to stop there.
    ''' </summary>
    Private Sub InitCommandLineLicense()
        Dim licPath As String = CommandLineLicenceFilePath
        Dim activationCode As String = CommandLineLicenceActivationCode


        Try
            txt_LicenceFile.Text = licPath
            CurrLicenceSerialized = ReadFile(txt_LicenceFile.Text)
            txt_LicenceFile.Font = New Font(txt_LicenceFile.Font.FontFamily.Name, txt_LicenceFile.Font.Size, (FontStyle.Regular))
            txt_LicenceKey.Text = activationCode
        Catch ex As Exception
            Log("Error reading licence file: " & ex.Message & Environment.NewLine & Environment.NewLine & "Path: " & licPath & Environment.NewLine & "Activation Code: " & activationCode, True, True)
            Me.Close()
            Application.Exit()
        End Try

    End Sub
    ''' <summary>
    ''' Reads the chosen licence file into CurrLicenceSerialized. A read failure clears both the
    ''' path and the serialized text, so ShowInstallTab will refuse to go on.
    ''' </summary>
    Private Sub btn_Browse_Click(sender As Object, e As EventArgs) Handles btn_Browse.Click
        If (OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Try
                txt_LicenceFile.Text = OpenFileDialog1.FileName
                CurrLicenceSerialized = ReadFile(txt_LicenceFile.Text)
                txt_LicenceFile.Font = New Font(txt_LicenceFile.Font.FontFamily.Name, txt_LicenceFile.Font.Size, (FontStyle.Regular))

            Catch ex As Exception
                MessageBox.Show("Error reading licence file: " & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt_LicenceFile.Text = ""
                CurrLicenceSerialized = ""
            End Try
        End If
    End Sub

    Private Sub chk_Agree_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Agree.CheckedChanged
        btn_Install.Enabled = chk_Agree.Checked
    End Sub

    ''' <summary>
    ''' Next button state machine, keyed on the current tab's name. On the licence tab in
    ''' licence-only mode, DoInstall is called whether or not ShowInstallTab got past its checks;
    ''' DoInstall's own CurrLicence check then stops it when no licence was built.
    ''' </summary>
    Private Sub btn_Install_Click(sender As Object, e As EventArgs) Handles btn_Install.Click
        Select Case TabControl1.SelectedTab.Name
            Case Me.tb_Welcome.Name
                If InstallOnlyPrerequisites Then
                    If SkipExistingSolutionValidationOnManualMode Then
                        MessageBox.Show("You have selected manual installation, along with 'Skip Validation on Manual Mode'. Please make sure that this action is on purpose because it might lead to undesired inconsistencies among PowerForms versions in your site collections.", "Partial Installation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("You have selected manual installation! Please make sure that the existing (if any) PowerForms HTML solution is retracted and removed from the Central Administration farm solutions store first!", "Partial Installation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                ShowAgreementTab()
            Case Me.tb_EULA.Name
                ShowLicenceTab()
            Case Me.tb__Licencing.Name
                ShowInstallTab()
                If OnlyImportLicense Then
                    DoInstall()
                End If
            Case Me.tb_Install.Name
                DoInstall()
        End Select
    End Sub

    ''' <summary>
    ''' Back button state machine mirroring btn_Install_Click; on the Welcome tab it asks whether to
    ''' cancel.
    ''' </summary>
    Private Sub btn_Back_Click(sender As Object, e As EventArgs) Handles btn_Back.Click
        Select Case TabControl1.SelectedTab.Name
            Case Me.tb_Welcome.Name
                CancelForm()
            Case Me.tb_EULA.Name
                ShowWelcomeTab()
            Case Me.tb__Licencing.Name
                ShowAgreementTab()
            Case Me.tb_Install.Name
                ShowLicenceTab()
        End Select
    End Sub

    ''' <summary>
    ''' Removes every modification owned by WebConfigHelper.ConfigOwner from the web app and from
    ''' the content service, then builds new modifications from the ConfigChangesXML resource and
    ''' adds them to the web app. Finally it saves the web app and applies all pending modifications
    ''' through the content service. Matches are collected first and removed in a second loop,
    ''' because changing a collection while enumerating it throws.
    ''' </summary>
    Public Sub FixConfigFile(webApp As SPWebApplication)
        Dim configsRemoved As Integer = 0

        Dim ToRemove = New List(Of SPWebConfigModification)
        Dim mod1 As SPWebConfigModification

        For Each mod1 In webApp.WebConfigModifications
            If mod1.Owner = Utils.WebConfigHelper.ConfigOwner Then
                ToRemove.Add(mod1)
                configsRemoved += 1
            End If
        Next

        For Each mod1 In ToRemove
            webApp.WebConfigModifications.Remove(mod1)
        Next
        ToRemove.Clear()

        For Each mod2 In Microsoft.SharePoint.Administration.SPWebService.ContentService.WebConfigModifications
            ' Dumps every content-service modification into TextBox1 as diagnostic output.
            TextBox1.AppendText(vbNewLine & mod2.Name & " - Owner:" & mod2.Owner & " -" & mod2.Path & " -" & mod2.Value)
            If mod2.Owner = Utils.WebConfigHelper.ConfigOwner Then
                ToRemove.Add(mod2)
                configsRemoved += 1
            End If
        Next

        For Each mod2 In ToRemove
            Microsoft.SharePoint.Administration.SPWebService.ContentService.WebConfigModifications.Remove(mod2)
        Next

        If configsRemoved > 0 Then
            AddToListView("Modifying configuration file for application " & webApp.Name & " (" & configsRemoved & " old PowerForms web config modifications removed)")
            TextBox1.AppendText("removed " & configsRemoved & " old entries")

        End If
        Dim doc As XmlDocument = New XmlDocument()

        Dim configXML = My.Resources.ConfigChangesXML
        doc.LoadXml(configXML)
        ' The first child's parent is the document element itself, so f is the root element. The
        ' resource root must have at least one child node, or FirstChild is Nothing and this line
        ' throws.
        Dim f As XmlNode = doc.DocumentElement.FirstChild.ParentNode

        ' Both the name and the path of the root modification are the root element's name, and it
        ' is marked EnsureSection.
        Dim rootMod As New SPWebConfigModification(f.Name, doc.DocumentElement.Name)
        ' The shared _seq field is reset to 0 before each call, so the sequence numbering starts
        ' again for every web app.
        Utils.WebConfigHelper._seq = 0
        rootMod.Sequence = Utils.WebConfigHelper._seq
        rootMod.Owner = Utils.WebConfigHelper.ConfigOwner
        rootMod.Type = SPWebConfigModification.SPWebConfigModificationType.EnsureSection

        Dim ModificationsToAdd = New List(Of SPWebConfigModification)

        Utils.WebConfigHelper.AddChildren(ModificationsToAdd, f, rootMod)
        For Each childMod In ModificationsToAdd
            ' Entries whose Value is "configuration" or "configSections" are filtered out and
            ' never added to the web app.
            If Not childMod.Value = "configuration" AndAlso Not childMod.Value = "configSections" Then
                webApp.WebConfigModifications.Add(childMod)
            End If
        Next


        ' The logged count includes the entries filtered out above.
        AddToListView("Modifying configuration file for application " & webApp.Name & " (" & ModificationsToAdd.Count & " web config modifications)")
        webApp.Update()

        ' Pushes the modifications to the web.config files on the farm's servers; without this
        ' call they would only be stored.
        Microsoft.SharePoint.Administration.SPWebService.ContentService.ApplyWebConfigModifications()
    End Sub
    ''' <summary>
    ''' Runs FixConfigFile for the web app at the URL typed into TextBox1. Lookup throws for a
    ''' malformed URL or one that matches no web app.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim webApp = Microsoft.SharePoint.Administration.SPWebApplication.Lookup(New Uri(TextBox1.Text))
        FixConfigFile(webApp)

    End Sub

    ''' <summary>
    ''' Unattended driver: optionally hides the window, logs the parameters and checks the site
    ''' collection given on the command line. It then accepts the EULA, loads the licence, builds it
    ''' through ShowInstallTab and calls DoInstall after a short pause. Without -Mode Unattended
    ''' nothing happens here.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If UnattendedExecution Then

            If Me.CommandLineHideWindow Then Me.Hide()

            Dim msg As String = ""
            msg &= "Initializing PowerForms (HTML) v" & CurrentVersion & " unattended installation"
            msg &= vbNewLine & "Site Collection URL: " & CommandLineSiteCollectionURL
            msg &= vbNewLine & "License Activation Code: " & CommandLineLicenceActivationCode
            msg &= vbNewLine & "License File Path: " & CommandLineLicenceFilePath
            Log(msg, False, True)
            AddToListView("Unattended mode!")

            'click all given site collections on list
            AddToListView("Preselecting site collections...")
            Dim siteCollCheckFound As Boolean = False
            For i = 0 To lst_SiteCollectionURLz.Items.Count - 1
                ' The match is case-insensitive but otherwise exact, so the URL must be written as
                ' InitForm listed it, including the scheme and with no trailing slash difference.
                If CommandLineSiteCollectionURL.ToUpper = lst_SiteCollectionURLz.Items.Item(i).ToString().ToUpper Then
                    lst_SiteCollectionURLz.SetItemChecked(i, True)
                    siteCollCheckFound = True
                End If
            Next

            ' An unknown site collection logs an error and closes without installing anything.
            If Not siteCollCheckFound Then
                Log("Error: Site collection with url " & CommandLineSiteCollectionURL & " not found", True, True)
                Me.Close()
                Application.Exit()
                Exit Sub
            End If

            chk_Agree.Checked = True
            rd_ValidLicence.Checked = True
            AddToListView("Preloading license...")
            InitCommandLineLicense()
            ' InitCommandLineLicense closes the form when the licence file cannot be read, so
            ' execution stops here if that happened.
            If Me.IsDisposed Then Exit Sub
            ShowInstallTab()
            Me.Refresh()
            AddToListView("Preparing unattended installation...")
            ' Waits 2.5 seconds on the UI thread before installing. On success DoInstall then
            ' closes the form and exits.
            System.Threading.Thread.Sleep(2500)
            DoInstall()

        End If
    End Sub
End Class
