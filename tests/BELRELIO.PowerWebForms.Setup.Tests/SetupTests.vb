Imports System.Diagnostics
Imports System.Xml.Linq
Imports BELRELIO.PowerWebForms.Setup

''' <summary>
''' The setup's jobs through Form1 (or the exe, unattended), each on a farm file and hive of its own. The farm is
''' named by the process-wide SHAREPOINT_FARM, so the tests of this class run one after the other.
''' </summary>
Public Class SetupTests
  Implements IDisposable

  ''' <summary>
  ''' The web application of the stub farm. The setup writes its web.config under
  ''' VirtualDirectories/8080.
  ''' </summary>
  Private Const SiteUrl As String = "http://127.0.0.1:8080"
  Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "setup-test-" & Guid.NewGuid().ToString("N"))
  Private ReadOnly farmFile As String = Path.Combine(folder, "farm.xml")
  Private ReadOnly repository As String
  Private ReadOnly messages As New List(Of String)
  ''' <summary>
  ''' Stays Nothing until Open. Dispose closes whatever wizard is still open.
  ''' </summary>
  Private form As Form1
  ''' <summary>
  ''' A Windows Forms timer, so its ticks run on the UI thread, including inside a modal message
  ''' box's loop.
  ''' </summary>
  Private ReadOnly closer As New Timer With {.Interval = 100}

  Public Sub New()
    repository = Prepare(folder, farmFile)
  End Sub

  ''' <summary>A hive with stsadm in its BIN, the farm and hive named for this process, the stand-in tools on PATH, and
  ''' this build's package where Form1 looks for it. Returns the repository's folder.</summary>
  Friend Shared Function Prepare(folder As String, farmFile As String) As String
    ' The test output folder, which holds stsadm.exe, the SharePoint assembly, the setup package
    ' and the setup exe.
    Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
    ' Form1 is expected to find stsadm under the hive's BIN, which SHAREPOINT_HIVE points to
    ' below.
    Directory.CreateDirectory(Path.Combine(folder, "hive", "BIN"))
    For Each file As String In {"stsadm.exe", "Microsoft.SharePoint.dll"}
      IO.File.Copy(Path.Combine(bin, file), Path.Combine(folder, "hive", "BIN", file))
    Next
    Dim repository As String = bin
    ' Walks up from the output folder, one parent per pass, until the folder holding the solution
    ' file is reached.
    While Not IO.File.Exists(Path.Combine(repository, "BELRELIO.PowerWebForms.sln"))
      repository = Path.GetDirectoryName(repository.TrimEnd(Path.DirectorySeparatorChar))
    End While
    ' These variables are process-wide, which is why the tests of this class and DemoTests must
    ' not run in parallel.
    Environment.SetEnvironmentVariable("SHAREPOINT_FARM", farmFile)
    Environment.SetEnvironmentVariable("SHAREPOINT_HIVE", Path.Combine(folder, "hive"))
    Dim tools As String = Path.Combine(repository, "stubs", "tools")
    ' The tools folder is prepended only when PATH does not already start with it, so repeated
    ' tests do not keep growing PATH.
    If Not Environment.GetEnvironmentVariable("PATH").StartsWith(tools) Then Environment.SetEnvironmentVariable("PATH", tools & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
    ' Overwrites the package left by an earlier test, since the startup folder is shared by all
    ' tests.
    IO.File.Copy(Path.Combine(bin, "BELRELIO.PowerWebForms.SetupPackage.cab"), Path.Combine(Application.StartupPath, "BELRELIO.PowerWebForms.SetupPackage.cab"), True)
    Return repository
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    closer.Dispose()
    If form IsNot Nothing Then form.Close()
    Directory.Delete(folder, True)
  End Sub

  ''' <summary>
  ''' Reloads on each call, so assertions see what the setup last wrote.
  ''' </summary>
  Private Function Farm() As XElement
    Return XElement.Load(farmFile)
  End Function

  Private Function Find(Of T As Control)(name As String) As T
    Dim found = form.Controls.Find(name, True)
    ' When a control is missing, the error reports the wizard's state and the messages seen so
    ' far, which usually tell why the wizard left the expected tab.
    If found.Length = 0 Then Throw New Exception("no " & name & " in " & form.Controls.Count & " disposed " & form.IsDisposed & " messages " & String.Join("|", messages))
    Return CType(found(0), T)
  End Function

  ''' <summary>Opens the wizard; the message boxes it shows are closed at once and their texts kept.</summary>
  Private Sub Open()
    ' The handler reads the form field at every tick. After a second Open it therefore spares only
    ' the newest wizard, and a second handler finds nothing left to close.
    AddHandler closer.Tick, Sub()
                              For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                If open IsNot form Then
                                  Dim text = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                  messages.Add(If(text Is Nothing, open.Text, CStr(text.GetValue(open))))
                                  open.Close()
                                End If
                              Next
                            End Sub
    closer.Start()
    form = New Form1()
    ' Shown modelessly, so the test keeps control and drives the wizard through its controls.
    form.Show()
    Application.DoEvents()
  End Sub

  Private Sub Click(name As String)
    Find(Of Button)(name).PerformClick()
    ' Processes the messages that the click queued before the next control is looked up.
    Application.DoEvents()
  End Sub

  ''' <summary>Welcome (with the mode given) → EULA → licence tab.</summary>
  Private Sub GoToLicenceTab(mode As String)
    Find(Of RadioButton)(mode).Checked = True
    Click("btn_Install")
    Find(Of CheckBox)("chk_Agree").Checked = True
    Click("btn_Install")
  End Sub

  Private Sub InstallInto(mode As String, site As String)
    Open()
    GoToLicenceTab(mode)
    ' Leaves the licence tab with its default choice and moves on to the site list.
    Click("btn_Install")
    Dim sites = Find(Of CheckedListBox)("lst_SiteCollectionURLz")
    ' Items are site URLs without a trailing slash. An absent URL gives -1, and SetItemChecked
    ' then throws.
    sites.SetItemChecked(sites.Items.IndexOf(site), True)
    Click("btn_Install")
  End Sub

  Private Function RootSite(farm As XElement) As XElement
    ' The first Site in document order is the web application's root site collection.
    Return farm.Descendants("Site").First()
  End Function

  <Fact>
  Public Sub FullInstallDeploysActivatesAndStartsTheTrial()
    InstallInto("rd_FullInstall", SiteUrl)

    Assert.Contains("Installation succesfully Completed for the selected site collection(s)!", messages)
    Dim result = Farm()
    Dim lists = RootSite(result).Element("Web").Element("Lists").Elements("List").Select(Function(l) l.Attribute("Title").Value).ToList()
    Assert.Contains("BELRELIO PowerWebForms Customizations", lists)
    Dim binaries = RootSite(result).Descendants("List").First(Function(l) l.Attribute("Title").Value = "BELRELIO PowerForms Binaries")
    ' Only FileLeafRef values held directly by items count, so the library's other FileLeafRef
    ' values are skipped.
    Assert.Equal({"BELRELIO.PowerWebForms.Designer.xap", "Toolbox.xml"}, binaries.Descendants("Value").Where(Function(v) v.Attribute("Field").Value = "FileLeafRef" AndAlso v.Parent.Name = "Item").Select(Function(v) v.Value))
    Dim solution = result.Element("Solutions").Element("Solution")
    Assert.Equal(SiteUrl & "/", solution.Element("DeployedWebApplications").Element("WebApplication").Attribute("Url").Value)
    ' An empty Jobs element means the deployment jobs ran rather than being left pending.
    Assert.Empty(solution.Elements("Jobs").Elements())
    ' This is the same feature Id that WebPartHostTests activates as the web parts' feature.
    Assert.Equal("f9a122b0-92c0-4a62-b256-b103f4005d94", RootSite(result).Element("Features").Element("Feature").Attribute("Id").Value)
    Assert.True(IO.File.Exists(Path.Combine(folder, "hive", "GAC", "BELRELIO.PowerWebForms.WebParts.dll")))
    Dim webConfig = XElement.Load(Path.Combine(folder, "VirtualDirectories", "8080", "web.config"))
    ' Exactly one SafeControl entry, so the web.config change is not duplicated.
    Assert.Single(webConfig.Descendants("SafeControl"))
    ' The key is stored under the property name that SharepointLicence.Persist builds: the prefix,
    ' then the application name, then _KEY.
    Assert.Equal("0608AFA4-176B-430B-A4D4-B78D2B0BBD5D", result.Element("Properties").Elements("Property").First(Function(p) p.Attribute("Key").Value = "BELRELIO_LICENCE_PowerWebForms_KEY").Attribute("Value").Value)
  End Sub

  <Fact>
  Public Sub PrerequisitesOnlyAddsTheSolutionWithoutDeployingIt()
    InstallInto("rd_InstallationWithoutDeployments", SiteUrl)

    Dim result = Farm()
    Assert.NotNull(result.Element("Solutions").Element("Solution"))
    ' The solution is added to the farm but is deployed to no web application.
    Assert.Empty(result.Element("Solutions").Element("Solution").Elements("DeployedWebApplications").Elements())
    ' With no deployment, no feature is activated on the root site.
    Assert.Null(RootSite(result).Element("Features"))
    Assert.Contains(RootSite(result).Descendants("List"), Function(l) l.Attribute("Title").Value = "BELRELIO PowerWebForms Customizations")
  End Sub

  <Fact>
  Public Sub NewSiteCollectionOfADeployedWebApplicationGetsTheFeature()
    InstallInto("rd_FullInstall", SiteUrl)
    ' Closes the first wizard before the farm file is rewritten, so that wizard cannot act on the
    ' new farm.
    form.Close()
    Dim seeded = Farm()
    ' Adds a site collection at /sites/hr under the first web application. It gets the root site's
    ' users and a single root web.
    seeded.Descendants("WebApplication").First().Add(New XElement("Site", New XAttribute("Id", Guid.NewGuid()), New XAttribute("Url", "/sites/hr"),
      New XElement(RootSite(seeded).Element("Users")), New XElement("Web", New XAttribute("Id", Guid.NewGuid()), New XAttribute("Url", "/sites/hr"), New XAttribute("Title", "HR"))))
    seeded.Save(farmFile)
    ' Clears the messages, so the assertion below sees only the second run.
    messages.Clear()

    InstallInto("rd_InstallNewSiteCollection", SiteUrl & "/sites/hr")

    Dim result = Farm()
    Assert.Contains("Installation succesfully Completed for the selected site collection(s)!", messages)
    ' The site just added is the last Site in the file, and it must now hold the feature.
    Assert.NotNull(result.Descendants("Site").Last().Element("Features").Element("Feature"))
  End Sub

  <Fact>
  Public Sub NewSiteCollectionModeRefusesAFarmWithoutTheSolution()
    InstallInto("rd_InstallNewSiteCollection", SiteUrl)

    Assert.Contains("Error: The PowerForms solution is not installed in your farm. You should either run Full installation or 'Install Only Prerequisites' option", messages)
    ' The refusal happens before anything is written, so the farm still has no Solutions element.
    Assert.Null(Farm().Element("Solutions"))
  End Sub

  <Fact>
  Public Sub ImportingTheTrialStoresItInTheFarm()
    Open()
    GoToLicenceTab("rd_UpdateLicense")
    Click("btn_Install")

    Assert.Contains("Succesfully updated license info for this farm!", messages)
    ' The serialized licence is Persist's other property, the one without the _KEY suffix.
    Assert.Contains(Farm().Element("Properties").Elements("Property"), Function(p) p.Attribute("Key").Value = "BELRELIO_LICENCE_PowerWebForms")
  End Sub

  <Fact>
  Public Sub ALicenceFileThatDoesNotMatchItsActivationCodeIsRefused()
    Open()
    GoToLicenceTab("rd_UpdateLicense")
    Find(Of RadioButton)("rd_ValidLicence").Checked = True
    Find(Of TextBox)("txt_LicenceKey").Text = "11111111-2222-3333-4444-555555555555"
    ' Sets the licence text directly on the form instead of through a file dialog.
    form.CurrLicenceSerialized = "not a licence made with this activation code"
    Click("btn_Install")

    ' Two messages are expected: the validation error first, then the wizard's general error,
    ' which repeats it.
    Assert.StartsWith("Error validating licence: ", messages.First())
    Assert.StartsWith("Error: Error validating licence: ", messages.Last())
    ' A refused licence leaves no licence property in the farm.
    Assert.DoesNotContain(Farm().Element("Properties").Elements("Property"), Function(p) p.Attribute("Key").Value.StartsWith("BELRELIO_LICENCE"))
  End Sub

  <Theory>
  <InlineData("", "licence file text", "A key must be entered in order to proceed!")>
  <InlineData("11111111-2222-3333-4444-555555555555", "", "A valid licence file was not selected!")>
  Public Sub APurchasedLicenceNeedsKeyAndFile(key As String, file As String, refusal As String)
    Open()
    GoToLicenceTab("rd_FullInstall")
    Find(Of RadioButton)("rd_ValidLicence").Checked = True
    Find(Of TextBox)("txt_LicenceKey").Text = key
    form.CurrLicenceSerialized = file
    Click("btn_Install")

    ' Exactly one message, the refusal for whichever input is empty.
    Assert.Equal({refusal}, messages)
    ' After the refusal the wizard stays on the licensing tab.
    Assert.Equal("tb__Licencing", Find(Of TabControl)("TabControl1").SelectedTab.Name)
  End Sub

  <Fact>
  Public Sub AFarmOfAnUnknownVersionNeedsTheVersionChosen()
    ' A farm file holding only a build version the wizard does not recognise.
    Dim seeded As New XElement("Farm", New XAttribute("BuildVersion", "13.0.0.0"))
    seeded.Save(farmFile)
    Open()
    GoToLicenceTab("rd_FullInstall")
    Click("btn_Install")

    Assert.Equal({"Please specify Sharepoint version in order to proceed!"}, messages)
  End Sub

  <Fact>
  Public Sub FixConfigFileLeavesOneCopyOfTheModifications()
    Open()
    ' Each call looks the web application up again, so the second FixConfigFile works on a new
    ' object and the check falls on the file alone.
    Dim webApplication = Microsoft.SharePoint.Administration.SPWebApplication.Lookup(New Uri(SiteUrl))
    form.FixConfigFile(webApplication)
    form.FixConfigFile(Microsoft.SharePoint.Administration.SPWebApplication.Lookup(New Uri(SiteUrl)))

    Dim webConfig = XElement.Load(Path.Combine(folder, "VirtualDirectories", "8080", "web.config"))
    Assert.Single(webConfig.Descendants("SafeControl"))
    ' Two appSettings keys, in this order, after two runs.
    Assert.Equal({"BELRELIO_PF_ERROR", "BELRELIO_PF_DEBUG"}, webConfig.Element("appSettings").Elements("add").Select(Function(a) a.Attribute("key").Value))
  End Sub

  ''' <summary>Runs the exe unattended with its window hidden, into the site with the licence file given, until it ends;
  ''' returns the log.</summary>
  Private Function RunUnattended(site As String, licenceFile As String, options As String) As String
    Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BELRELIO.PowerWebForms.Setup.exe")
    ' Runs the setup exe under mono with every option on the command line. Extra options are
    ' appended as they are, so each must start with a space.
    Dim start As New ProcessStartInfo("mono", """" & exe & """ -Mode UNATTENDED -SiteCollectionURL " & site & " -ActivationCode 0608AFA4-176B-430B-A4D4-B78D2B0BBD5D -LicensePath """ & licenceFile & """ -CustomLogPath """ & folder & """ -WindowVisibility HIDDEN" & options) With {.UseShellExecute = False}
    ' Makes Mono resolve file paths regardless of case and of backslash separators.
    start.EnvironmentVariables("MONO_IOMAP") = "all"
    Using setup As Process = Process.Start(start)
      ' Waits at most 180000 ms, that is three minutes. A hung setup is killed, and the assertion
      ' then fails.
      Dim ended As Boolean = setup.WaitForExit(180000)
      If Not ended Then setup.Kill()
      Assert.True(ended)
    End Using
    ' The log goes to the custom log path, under a name that ends with today's date.
    Return IO.File.ReadAllText(Path.Combine(folder, "BELRELIOPowerFormsInstallationLOG_" & Now.ToString("yyyyMMdd") & ".log"))
  End Function

  <Fact>
  Public Sub UnattendedInstallLogsAndSkipsWhatItIsTold()
    Dim licenceFile As String = Path.Combine(folder, "licence.belrelio")
    IO.File.WriteAllText(licenceFile, "trial")
    ' The skip options should leave out the web.config changes and the web part upload, while
    ' still activating the feature.
    Dim log As String = RunUnattended(SiteUrl, licenceFile, " -SkipWebConfigModifications -SkipWebPartUpload")

    Assert.Contains("Installation succesfully Completed for the selected site collection(s)!", log)
    Dim result = Farm()
    Assert.NotNull(RootSite(result).Element("Features"))
    ' No Web Part Gallery list appears, since the web part upload was skipped.
    Assert.False(RootSite(result).Descendants("List").Any(Function(l) l.Attribute("Title").Value = "Web Part Gallery"))
    ' No virtual directory folder appears, since the web.config changes were skipped.
    Assert.False(Directory.Exists(Path.Combine(folder, "VirtualDirectories")))
  End Sub

  <Fact>
  Public Sub UnattendedSetupEndsWithItsErrorOnAnUnknownSiteOrAnUnreadableLicenceFile()
    Dim licenceFile As String = Path.Combine(folder, "licence.belrelio")
    IO.File.WriteAllText(licenceFile, "trial")
    ' Starts from the stub farm as it is, so any write by a failing run would show in the
    ' comparison below.
    IO.File.Copy(Path.Combine(repository, "stubs", "SharePoint", "farm.xml"), farmFile)

    ' An unknown site collection ends the run with the error in its log.
    Assert.Contains("Error: Site collection with url " & SiteUrl & "/nosuch not found", RunUnattended(SiteUrl & "/nosuch", licenceFile, ""))
    ' A licence path with no file behind it ends the run with the error in its log.
    Assert.Contains("Error reading licence file: ", RunUnattended(SiteUrl, Path.Combine(folder, "missing.belrelio"), ""))
    ' Both failing runs leave the farm file exactly as it was copied.
    Assert.Equal(IO.File.ReadAllText(Path.Combine(repository, "stubs", "SharePoint", "farm.xml")), IO.File.ReadAllText(farmFile))
  End Sub
End Class
