Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports BELRELIO.Licencing
Imports Microsoft.SharePoint

''' <summary>The web parts on the Tasks list's form pages (the host page stubs/IIS/pages/WebPartHost.aspx), placed there
''' as the setup places them, served by stubs/IIS/serve.sh on a free port; each test on a farm file of its own with the
''' web parts' feature active.</summary>
Public Class WebPartHostTests
  Implements IDisposable

  Private Const TrialKey As String = "0608AFA4-176B-430B-A4D4-B78D2B0BBD5D"
  ''' <summary>
  ''' Found when the instance is built, from the output folder upwards.
  ''' </summary>
  Private ReadOnly Repo As String = FindRepo()
  Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "webparts-" & Guid.NewGuid().ToString("N"))
  Private ReadOnly Port As Integer = FreePort()
  ''' <summary>
  ''' Kept in memory so each test can change it before Serve writes it out.
  ''' </summary>
  Private ReadOnly Farm As XDocument
  ''' <summary>
  ''' Placements are only recorded here. They are applied in Serve, after the farm file exists and
  ''' SHAREPOINT_FARM names it.
  ''' </summary>
  Private ReadOnly Placed As New List(Of Tuple(Of String, HTMLPowerFormsWebPart))
  ''' <summary>
  ''' Set after a successful start, so Dispose stops only a server that is running.
  ''' </summary>
  Private Started As Boolean

  Public Sub New()
    Directory.CreateDirectory(Work)
    Farm = XDocument.Load(Path.Combine(Repo, "stubs", "SharePoint", "farm.xml"))
    ' The first web application takes the test's free port, with the trailing slash the farm uses.
    Farm.Descendants("WebApplication").First().SetAttributeValue("Url", BaseUrl & "/")
    ' Adds a Tasks list with a fixed Id that the menu links below must carry. Task and Folder
    ' share the list's DispForm, while Issue has its own display form, so the menu groups them
    ' apart.
    Farm.Descendants("Lists").First().Add(XElement.Parse(
      "<List Id='5d0c7f4e-0b57-4d0e-9a43-7a1e3c2b6f10' Title='Tasks' Url='Lists/Tasks'><ContentTypes>" &
      "<ContentType ID='0x0108' Name='Task' /><ContentType ID='0x0120' Name='Folder' />" &
      "<ContentType ID='0x0103' Name='Issue' DisplayFormUrl='/Lists/Tasks/IssueDisp.aspx' /></ContentTypes></List>"))
    ' Activates the web parts' feature on the first site, as the setup does.
    Farm.Descendants("Site").First().Add(XElement.Parse("<Features><Feature Id='f9a122b0-92c0-4a62-b256-b103f4005d94' /></Features>"))
  End Sub

  Private ReadOnly Property BaseUrl As String
    Get
      Return "http://127.0.0.1:" & Port
    End Get
  End Property

  Private Shared Function FindRepo() As String
    Dim folder As String = AppContext.BaseDirectory
    ' Walks up from the output folder until a folder holding stubs/IIS/serve.sh is found.
    Do Until File.Exists(Path.Combine(folder, "stubs", "IIS", "serve.sh"))
      folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
    Loop
    Return folder
  End Function

  Private Shared Function FreePort() As Integer
    ' Port 0 makes the system pick a free loopback port. The listener is stopped so the server can
    ' bind it later.
    Dim listener As New TcpListener(IPAddress.Loopback, 0)
    listener.Start()
    Dim free As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
    listener.Stop()
    Return free
  End Function

  ''' <summary>The web part goes onto the Tasks list's form (NewForm, EditForm, DispForm) when the farm is served.</summary>
  Private Sub Place(form As String, part As HTMLPowerFormsWebPart)
    ' Only records the placement. Serve applies it once the farm file is written.
    Placed.Add(Tuple.Create(form, part))
  End Sub

  ''' <summary>Writes the farm (with the trial activated as the setup does, when asked) and the web parts placed through
  ''' SPLimitedWebPartManager as the setup places them, a hive holding the server's layouts and the web parts' feature,
  ''' and serves the web parts' build output.</summary>
  Private Sub Serve(Optional withTrial As Boolean = False)
    Dim farmFile As String = Path.Combine(Work, "farm.xml")
    ' The farm is saved before the variable points at it, so the licence and the SPSite calls
    ' below read this test's farm.
    Farm.Save(farmFile)
    Environment.SetEnvironmentVariable("SHAREPOINT_FARM", farmFile)
    ' The trial is activated after the save, so its properties go into the file just written.
    If withTrial Then Call New SharepointLicence(TrialKey, "PowerWebForms").ActivateTrial()
    For Each placing In Placed
      ' Opens a new site and web for each placement, and disposes both after the part is added.
      Using site As New SPSite(BaseUrl), web As SPWeb = site.OpenWeb()
        ' Shared scope makes the part part of the page for every user, not just one user's view.
        Using manager = web.GetLimitedWebPartManager("Lists/Tasks/" & placing.Item1 & ".aspx", PersonalizationScope.Shared)
          ' Adds the part to the Main zone at index 0.
          manager.AddWebPart(placing.Item2, "Main", 0)
        End Using
      End Using
    Next
    ' Copies the layouts folder to TEMPLATE/LAYOUTS and the web parts' features folder to
    ' TEMPLATE/FEATURES, both under the hive.
    For Each copied In {Tuple.Create("003_BELRELIOPowerWebForms", "Layouts", "LAYOUTS"), Tuple.Create("005_BELRELIOPowerWebFormsWebParts", "Features", "FEATURES")}
      Dim folder As String = Path.Combine(Repo, copied.Item1, "src", copied.Item2)
      For Each source In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
        ' The Substring skips the source folder and its separator, keeping each file's relative
        ' path under the target.
        Dim target As String = Path.Combine(Work, "hive", "TEMPLATE", copied.Item3, source.Substring(folder.Length + 1))
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.Copy(source, target)
      Next
    Next
    Dim buildDir As String = Path.Combine(Work, "build")
    Directory.CreateDirectory(buildDir)
    ' The four assemblies the served pages need are copied into the folder passed to serve.sh.
    For Each name In {"BELRELIO.PowerWebForms.WebParts", "BELRELIO.PowerWebForms", "BELRELIO.Licencing", "Microsoft.SharePoint"}
      File.Copy(Path.Combine(AppContext.BaseDirectory, name & ".dll"), Path.Combine(buildDir, name & ".dll"))
    Next
    RunServe("start", buildDir)
    ' Set only when serve.sh exited with 0, since RunServe throws otherwise.
    Started = True
  End Sub

  Private Sub RunServe(mode As String, Optional buildDir As String = "")
    ' The build folder is passed quoted. On "stop" it is an empty argument.
    Dim start As New ProcessStartInfo("bash", """" & Path.Combine(Repo, "stubs", "IIS", "serve.sh") & """ " & mode & " """ & buildDir & """") With {
      .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
    start.EnvironmentVariables("PORT") = Port.ToString()
    start.EnvironmentVariables("WEB_ROOT") = Path.Combine(Work, "root")
    ' The server is given the same farm and hive explicitly, instead of relying on this process's
    ' variables.
    start.EnvironmentVariables("SHAREPOINT_FARM") = Path.Combine(Work, "farm.xml")
    start.EnvironmentVariables("SHAREPOINT_HIVE") = Path.Combine(Work, "hive")
    Using serving As Process = Process.Start(start)
      Dim errors As String = serving.StandardError.ReadToEnd() & serving.StandardOutput.ReadToEnd()
      serving.WaitForExit()
      If serving.ExitCode <> 0 Then Throw New Exception("serve.sh " & mode & ": " & errors)
    End Using
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Stops the server before its work folder is deleted.
    If Started Then RunServe("stop")
    Directory.Delete(Work, True)
  End Sub

  ''' <summary>The status and page of a GET to the URL, or to the Tasks list's form page of that name and query.</summary>
  Private Function [Get](query As String) As Tuple(Of Integer, String)
    ' A full URL is used as it is. Any other text is a page name under the Tasks list.
    Dim url As String = If(query.StartsWith("http"), query, BaseUrl & "/Lists/Tasks/" & query)
    Dim response As HttpWebResponse
    Try
      response = CType(WebRequest.Create(url).GetResponse(), HttpWebResponse)
    Catch failure As WebException When failure.Response IsNot Nothing
      response = CType(failure.Response, HttpWebResponse)
    End Try
    Using response
      Using reader As New StreamReader(response.GetResponseStream())
        ' The status is returned as an integer, so tests can compare it with 200.
        Return Tuple.Create(CInt(response.StatusCode), reader.ReadToEnd())
      End Using
    End Using
  End Function

  <Fact>
  Public Sub IFrameModeUrlCarriesTheFormValuesAndTheControllerAnswers()
    Place("DispForm", New HTMLPowerFormsWebPart With {.ListName = "Tasks", .IFrameMode = IFrameModes.Yes, .DisplayMode = True, .Width = New Unit("500px"), .Height = New Unit("300px")})
    Serve()
    ' Each query value is expected to reappear as the matching _pf_ value in the iframe URL. For
    ' example, ID=7 becomes _pf_ItemID=7, and PWFCustomizationId=CUST1 becomes
    ' _pf_CustomizationId=CUST1.
    Dim page As String = [Get]("DispForm.aspx?ID=7&VersionNo=2&RootFolder=%2FLists%2FTasks%2FSub&ContentTypeId=0x0108&PWFCustomizationId=CUST1").Item2
    ' Takes the src of the first iframe: the text after "<iframe", then after src=", up to the
    ' closing quote. HtmlDecode turns &amp; back into &.
    Dim src As String = HttpUtility.HtmlDecode(page.Split({"<iframe"}, StringSplitOptions.None)(1).Split({"src="""}, StringSplitOptions.None)(1).Split(""""c)(0))
    Assert.StartsWith(BaseUrl & "/_layouts/BELRELIO/PowerWebForms/BELRELIOPowerWebFormsController.aspx?Action=OutputHTMLContent&", src)
    Dim values = HttpUtility.ParseQueryString(New Uri(src).Query)
    Assert.Equal("Tasks", values("_pf_ListName"))
    Assert.Equal(BaseUrl, values("_pf_SiteURL"))
    Assert.Equal(BaseUrl & "/BELRELIO PowerForms Binaries/BELRELIO.PowerWebForms.Designer.xap", values("_pf_XAPLocation"))
    Assert.Equal("7", values("_pf_ItemID"))
    ' DisplayMode True reaches the controller as _pf_ViewMode=true.
    Assert.Equal("true", values("_pf_ViewMode"))
    Assert.Equal("2", values("_pf_VersionNo"))
    ' The encoded %2F in RootFolder comes out decoded as slashes.
    Assert.Equal("/Lists/Tasks/Sub", values("_pf_RootFolder"))
    Assert.Equal("0x0108", values("_pf_ContentTypeId"))
    Assert.Equal("CUST1", values("_pf_CustomizationId"))
    Assert.Equal("500px", values("_pf_Width"))
    Assert.Equal("300px", values("_pf_Height"))
    ' The iframe's style takes the width and height set on the part.
    Assert.Contains("style=""height:300px;width:500px""", page)
    ' The controller URL itself must answer with status 200.
    Assert.Equal(200, [Get](src).Item1)
  End Sub

  <Fact>
  Public Sub InlineModeFillsTheTemplate()
    Place("EditForm", New HTMLPowerFormsWebPart With {.ListName = "Tasks", .IFrameMode = IFrameModes.No, .Height = New Unit("300px")})
    Serve()
    ' RootFolder holds an encoded ampersand (%26). The page must decode it to a&b and write it
    ' back into the field as &amp;.
    Dim page As String = [Get]("EditForm.aspx?ID=7&RootFolder=%2FLists%2FTasks%2Fa%26b").Item2
    Assert.Contains("name=""_pf_ListName"" value=""Tasks""", page)
    Assert.Contains("name=""_pf_ItemID"" value=""7""", page)
    Assert.Contains("name=""_pf_RootFolder"" value=""/Lists/Tasks/a&amp;b""", page)
    ' In inline mode the container takes the full width and an automatic height, even though the
    ' part sets a height of 300px.
    Assert.Contains("style=""width:100%;height:auto;", page)
    Assert.Contains("var url = '" & BaseUrl & "/_layouts/BELRELIO/PowerWebForms/BELRELIOPowerWebFormsController.aspx", page)
    ' Every {_pf_ placeholder of the template must have been filled.
    Assert.DoesNotContain("{_pf_", page)
  End Sub

  <Fact>
  Public Sub RibbonHiddenWithHideExistingRibbonOrInADialogElseItsEditGroups()
    Place("NewForm", New HTMLPowerFormsWebPart With {.ListName = "Tasks", .HideExistingRibbon = True})
    Place("EditForm", New HTMLPowerFormsWebPart With {.ListName = "Tasks"})
    Serve()
    ' HideExistingRibbon hides the whole ribbon row on NewForm.
    Assert.Contains("belrelio_hide_elem('s4-ribbonrow');", [Get]("NewForm.aspx").Item2)
    ' IsDlg=1 hides the whole ribbon row even without HideExistingRibbon.
    Assert.Contains("belrelio_hide_elem('s4-ribbonrow');", [Get]("EditForm.aspx?IsDlg=1").Item2)
    Dim editForm As String = [Get]("EditForm.aspx").Item2
    ' Without either condition the ribbon stays, and only its Commit group is hidden.
    Assert.Contains("id=""Ribbon.ListForm.Edit.Commit""", editForm)
    Assert.Contains("belrelio_hide_elem('Ribbon.ListForm.Edit.Commit');", editForm)
    Assert.DoesNotContain("belrelio_hide_elem('s4-ribbonrow');", editForm)
  End Sub

  <Fact>
  Public Sub NoListNameShowsTheConfigurationHint()
    ' No ListName is set, so the part shows its configuration hint instead of an iframe.
    Place("DispForm", New HTMLPowerFormsWebPart With {.IFrameMode = IFrameModes.Yes})
    Serve()
    Dim page As String = [Get]("DispForm.aspx").Item2
    Assert.Contains("No list name is provided. Please open the properties pane of the web part", page)
    Assert.DoesNotContain("<iframe", page)
  End Sub

  <Fact>
  Public Sub CustomActionWithTheTrialGivesAMenuItemAndRibbonButtonPerDisplayForm()
    Place("DispForm", New HTMLPowerFormsWebPart With {.ListName = "Tasks"})
    ' The trial is active, so the custom action builds its menu instead of the error item.
    Serve(withTrial:=True)
    Dim page As String = [Get]("DispForm.aspx").Item2
    ' Task and Folder use the DispForm that now hosts the part, so their entry offers Restore.
    ' Issue uses its own display form, so its entry offers Register.
    Assert.Contains("text=""Content Type(s): [Task, Folder]. Restore SP Form for Display Item""", page)
    Assert.Contains("text=""Content Type(s): [Issue]. Register Power Forms HTML for Display Item""", page)
    ' The link carries the Tasks list's Id from the farm set up in the constructor.
    Assert.Contains("RegisterPowerWebFormsPage.aspx?action=RestoreDisplay&amp;listId=5d0c7f4e-0b57-4d0e-9a43-7a1e3c2b6f10", page)
    ' Button1 and Button2 are the two display forms' entries. No Button3 means exactly one entry
    ' per display form.
    Assert.Contains("<span id=""BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Controls"" class=""ms-cui-controls""><a id=""BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Button1""", page)
    Assert.Contains("id=""BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Button2""", page)
    Assert.DoesNotContain("mnu_DisplayActions.Button3", page)
    Assert.Contains("data-command=""BELRELIO.PowerWebForms.RibbonActions.DisplayItemHandler""", page)
    Assert.Contains("function BELRELIOPowerWebFormsHandleDisplayItemClick(belrelioMenuId)", page)
    Assert.DoesNotContain("PowerForms HTML Error", page)
  End Sub

  <Fact>
  Public Sub CustomActionWithoutALicenceGivesOnlyTheErrorItem()
    ' No trial is activated, so there is no licence and only the error item appears.
    Serve()
    Dim page As String = [Get]("DispForm.aspx").Item2
    Assert.Contains("text=""PowerForms HTML Error""", page)
    Assert.Contains("mnu_DisplayActions.ButtonError""", page)
    Assert.DoesNotContain("Content Type(s)", page)
  End Sub

  <Fact>
  Public Sub CustomActionGivesAUserWithoutManageListsNothing()
    ' The page runs as a different user of the farm, one the test expects to lack Manage Lists.
    Farm.Root.SetAttributeValue("CurrentUser", "CONTOSO\alice")
    Serve(withTrial:=True)
    Dim page As String = [Get]("DispForm.aspx").Item2
    ' For such a user the actions menu is rendered empty.
    Assert.Contains("<menu type=""ServerMenu"" id=""ActionsMenu""><span></span></menu>", page)
    Assert.DoesNotContain("mnu_DisplayActions.Button", page)
  End Sub

End Class
