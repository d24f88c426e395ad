Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Linq

' The farm file is named by the process-wide SHAREPOINT_FARM: the test classes run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The setup's demo option through Form1, on a farm file and hive of the test's own whose web application is at a free
''' port, then the server (stubs/IIS/serve.sh) serving that farm as the setup installed it.
''' </summary>
Public Class DemoTests
  Implements IDisposable

  ''' <summary>
  ''' This namespace serves three purposes: it is the SOAP namespace of the data service, the prefix
  ''' of every SOAPAction header, and the namespace of the elements in its answers.
  ''' </summary>
  Private Const Ns As String = "http://forms-services.example/"
  ''' <summary>
  ''' The server-relative name of the web that the demo option creates. The demo lists, the design
  ''' URLs and the form pages are all looked up under it.
  ''' </summary>
  Private Const Demo As String = "PowerFormsDemoSiteHTML"
  ''' <summary>
  ''' Each test instance gets a new folder holding the farm, the hive and the web root. Dispose
  ''' deletes the whole folder.
  ''' </summary>
  Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "demo-test-" & Guid.NewGuid().ToString("N"))
  Private ReadOnly farmFile As String = Path.Combine(folder, "farm.xml")
  Private ReadOnly repository As String
  Private ReadOnly messages As New List(Of String)
  Private ReadOnly siteUrl As String
  Private ReadOnly port As Integer
  ''' <summary>
  ''' Set only by a successful Serve("start"), so Dispose stops only a server that actually started.
  ''' </summary>
  Private served As Boolean

  Public Sub New()
    ' Copies the hive's tools, points the process-wide variables at this folder, and returns the
    ' repository root, which holds the stub farm and serve.sh.
    repository = SetupTests.Prepare(folder, farmFile)
    ' Binding to port 0 lets the system pick a free loopback port. The listener is stopped at once
    ' so the server started later can bind that port.
    Dim listener As New TcpListener(IPAddress.Loopback, 0)
    listener.Start()
    port = CType(listener.LocalEndpoint, IPEndPoint).Port
    listener.Stop()
    siteUrl = "http://127.0.0.1:" & port
    Dim seed = XElement.Load(Path.Combine(repository, "stubs", "SharePoint", "farm.xml"))
    ' The seeded farm's first web application takes this port. Its URL ends in a slash, as the
    ' farm stores it, while the wizard lists the site as siteUrl without one.
    seed.Descendants("WebApplication").First().SetAttributeValue("Url", siteUrl & "/")
    seed.Save(farmFile)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Stops the server before the folder goes, since the server serves files from that folder.
    If served Then Serve("stop")
    Directory.Delete(folder, True)
  End Sub

  ''' <summary>Full install with the demo option into the farm's root site collection; message boxes are closed at once
  ''' and their texts kept.</summary>
  Private Sub InstallWithDemo()
    ' The wizard is shown modelessly. Its message boxes are modal, and a Windows Forms timer still
    ' ticks inside their message loop, so the handler can close each box as it opens.
    Dim form As New Form1()
    Using closer As New Timer With {.Interval = 100}
      AddHandler closer.Tick, Sub()
                                ' Every open form other than the wizard counts as a message box.
                                ' ToList copies the collection first, because closing a form
                                ' changes Application.OpenForms mid-loop.
                                For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                  ' Reads the dialog's private msgbox_text field when its type has
                                  ' one; otherwise the window caption is kept as the message.
                                  Dim text = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                  messages.Add(If(text Is Nothing, open.Text, CStr(text.GetValue(open))))
                                  open.Close()
                                Next
                              End Sub
      closer.Start()
      form.Show()
      ' Lets the form finish loading before any control is searched for.
      Application.DoEvents()
      ' Searches all child controls, so controls on any tab page are found. Indexing (0) throws
      ' when the name is absent.
      Dim find = Function(name As String) form.Controls.Find(name, True)(0)
      Dim click = Sub(name As String)
                    CType(find(name), Button).PerformClick()
                    Application.DoEvents()
                  End Sub
      ' The clicks walk the wizard: welcome with full install chosen, then the EULA once agreed,
      ' then the licence tab left on its default, then the site list, and the last click installs.
      CType(find("rd_FullInstall"), RadioButton).Checked = True
      click("btn_Install")
      CType(find("chk_Agree"), CheckBox).Checked = True
      click("btn_Install")
      click("btn_Install")
      Dim sites = CType(find("lst_SiteCollectionURLz"), CheckedListBox)
      ' IndexOf returns -1 if the site is missing from the list, and SetItemChecked then throws,
      ' so the seeded URL must match the listed one exactly.
      sites.SetItemChecked(sites.Items.IndexOf(siteUrl), True)
      CType(find("chk_CreateDemoSite"), CheckBox).Checked = True
      click("btn_Install")
      ' Closes the wizard once the install click has returned. Leaving the Using block disposes
      ' the timer.
      form.Close()
    End Using
  End Sub

  Private Function DemoList(farm As XElement, title As String) As XElement
    ' Finds the demo web by its Url attribute ("/" plus Demo), then the list by title. First
    ' throws when either is missing, which fails the test.
    Return farm.Descendants("Web").First(Function(w) w.Attribute("Url").Value = "/" & Demo).Element("Lists").Elements("List").First(Function(l) l.Attribute("Title").Value = title)
  End Function

  Private Shared Function Values(list As XElement, field As String) As IEnumerable(Of String)
    ' Gives one entry per item in item order: the first value for the field, or Nothing when the
    ' item has none. Sequences can therefore be compared position by position.
    Return list.Element("Items").Elements("Item").Select(Function(i) i.Elements("Value").Where(Function(v) v.Attribute("Field").Value = field).Select(Function(v) v.Value).FirstOrDefault())
  End Function

  <Fact>
  Public Sub DemoOptionBuildsTheDemoSiteWithItsListsDesignsAndForms()
    InstallWithDemo()

    ' The text is matched exactly, spelling included.
    Assert.Contains("Installation succesfully Completed for the selected site collection(s)!", messages)
    Dim farm = XElement.Load(farmFile)
    Dim contacts = DemoList(farm, "Contacts")
    Dim lastName = contacts.Element("Fields").Elements("Field").Single(Function(f) f.Attribute("Name").Value = "LastName")
    Assert.Equal({"Last Name", "Text"}, {lastName.Attribute("DisplayName").Value, lastName.Attribute("Type").Value})
    ' The five contacts are expected in this order, which is the item order in the farm file.
    Assert.Equal({"Parker", "Colins", "Garcia", "Brown", "Cooper"}, Values(contacts, "LastName"))
    ' The Customers choices are read from CHOICE elements anywhere under that list's XML.
    Assert.Equal({"Finance", "Public Sector", "Constructions", "Computer Software", "Computer Hardware"},
                 DemoList(farm, "Customers").Descendants("CHOICE").Select(Function(c) c.Value))
    Assert.Equal(7, DemoList(farm, "Orders").Element("Items").Elements("Item").Count())
    Dim designs = farm.Descendants("List").First(Function(l) l.Attribute("Title").Value = "BELRELIO PowerWebForms Customizations")
    ' There is one design item per demo list, in this order, so index 4 below is Orders.
    Assert.Equal({"Cities", "Contacts", "Countries", "Customers", "Orders", "Product Attributes", "Product Categories", "Products"}, Values(designs, "ListName"))
    Assert.All(Values(designs, "ListUrl"), Sub(url) Assert.Equal(siteUrl & "/" & Demo, url))
    Assert.All(Values(designs, "Metadata"), Sub(metadata) Assert.StartsWith("<List HAlign=""Center""", metadata))
    ' The Orders design's metadata binds its lookup to the Customers list of the demo web, with
    ' the web's full URL.
    Assert.Contains("Lookup_Url=""" & siteUrl & "/" & Demo & """ Lookup_ListId=""Customers""", Values(designs, "Metadata")(4))
    Dim pages = farm.Descendants("Web").First(Function(w) w.Attribute("Url").Value = "/" & Demo).Element("WebPartPages").Elements("Page").Select(Function(p) p.Attribute("Url").Value).ToList()
    ' Each of the three Orders forms must have become a web part page in the demo web.
    For Each form As String In {"NewForm", "EditForm", "DispForm"}
      Assert.Contains("/" & Demo & "/Lists/Orders/" & form & ".aspx", pages)
    Next
  End Sub

  ''' <summary>Serves the farm as the setup installed it (serve.sh with INSTALLED=1).</summary>
  Private Sub Serve(mode As String)
    ' Runs serve.sh through bash with "start" or "stop". Both output streams are redirected so a
    ' failure can report what the script printed.
    Dim start As New ProcessStartInfo("bash", """" & Path.Combine(repository, "stubs", "IIS", "serve.sh") & """ " & mode) With {
      .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
    start.EnvironmentVariables("PORT") = port.ToString()
    start.EnvironmentVariables("WEB_ROOT") = Path.Combine(folder, "root")
    ' Set only in the child process's environment. It makes serve.sh serve the farm as installed,
    ' rather than a fresh one.
    start.EnvironmentVariables("INSTALLED") = "1"
    Using serving As Process = Process.Start(start)
      ' Both streams are read to the end before waiting, so the exit code check has the script's
      ' output to report.
      Dim output As String = serving.StandardError.ReadToEnd() & serving.StandardOutput.ReadToEnd()
      serving.WaitForExit()
      If serving.ExitCode <> 0 Then Throw New Exception("serve.sh " & mode & ": " & output)
    End Using
    ' After "stop" this turns False, so Dispose does not stop the server twice.
    served = mode = "start"
  End Sub

  Private Function Post(method As String, parameters As String) As XElement
    ' The data service sits under the demo web's _layouts path.
    Dim request = CType(WebRequest.Create(siteUrl & "/" & Demo & "/_layouts/BELRELIO/PowerWebForms/PWFDataServices.asmx"), HttpWebRequest)
    request.Method = "POST"
    request.ContentType = "text/xml; charset=utf-8"
    ' SOAP 1.1 expects the quoted namespace plus the method name in this header.
    request.Headers("SOAPAction") = """" & Ns & method & """"
    Using body As New StreamWriter(request.GetRequestStream())
      ' The parameters are pasted into the body as they are, so callers must pass XML with its
      ' text already escaped.
      body.Write("<?xml version='1.0' encoding='utf-8'?><soap:Envelope xmlns:soap='http://schemas.xmlsoap.org/soap/envelope/'><soap:Body><" & method & " xmlns='" & Ns & "'>" & parameters & "</" & method & "></soap:Body></soap:Envelope>")
    End Using
    ' [Get] also returns the body of an error answer, so a SOAP fault is parsed rather than
    ' thrown.
    Return XElement.Parse([Get](request))
  End Function

  Private Shared Function [Get](request As WebRequest) As String
    Dim response As WebResponse
    Try
      response = request.GetResponse()
    Catch failure As WebException When failure.Response IsNot Nothing
      response = failure.Response
    End Try
    Using reader As New StreamReader(response.GetResponseStream())
      Return reader.ReadToEnd()
    End Using
  End Function

  <Fact>
  Public Sub ServedDemoGivesEachListsDesignTheOrdersWithTheirCustomersAndTheWebPartOnItsForms()
    ' Installs first, so the server starts on a farm that already holds the demo web and its
    ' designs.
    InstallWithDemo()
    Serve("start")
    Dim web As String = siteUrl & "/" & Demo
    Dim designs = XElement.Load(farmFile).Descendants("List").First(Function(l) l.Attribute("Title").Value = "BELRELIO PowerWebForms Customizations")
    For Each saved As XElement In designs.Element("Items").Elements("Item")
      Dim listName As String = saved.Elements("Value").First(Function(v) v.Attribute("Field").Value = "ListName").Value
      ' Asks for each saved design by its list name, with the Item content type and an empty item
      ' id and customization id.
      Dim result = Post("GetFormDesign", "<confListUrl>" & siteUrl & "</confListUrl><confListName>BELRELIO PowerWebForms Customizations</confListName><url>" & web & "</url><listName>" & listName &
                        "</listName><contentType>Item</contentType><id></id><customizationId></customizationId><parentListName></parentListName><viewMode>false</viewMode>")
      Dim template = result.Descendants(XName.Get("Template", Ns)).Single()
      ' The returned template must carry the design item's ID as CustomizationId and the list name
      ' as Header.
      Assert.Equal({saved.Attribute("ID").Value, listName}, {template.Element(XName.Get("CustomizationId", Ns)).Value, template.Element(XName.Get("Header", Ns)).Value})
    Next

    ' Filters Orders on the Customer lookup's ID equal to 2. It also asks for Customers$Email, a
    ' field of the lookup's target, and sorts by Title ascending with a row limit of 0.
    Dim orders = Post("Load", "<ListUrl>" & web & "</ListUrl><ListIdOrName>Orders</ListIdOrName><Specs><SearchSpec><FieldName>Customer=Customers.ID:ID</FieldName><FieldValue>2</FieldValue>" &
                      "<Operator>Equals</Operator><Type>Counter</Type><Clause>AND</Clause></SearchSpec></Specs><FieldNames><string>Title</string><string>Customer</string><string>Customers$Email</string><string>Product</string></FieldNames>" &
                      "<viewIdOrName></viewIdOrName><sortField>Title</sortField><sortAscending>true</sortAscending><rowLimit>0</rowLimit>")
    Dim value = Function(item As XElement, name As String) item.Descendants(XName.Get("ListItemValue", Ns)).First(Function(v) v.Attribute("Name").Value = name).Value
    Dim items = orders.Descendants(XName.Get("ListItem", Ns)).ToList()
    ' Three orders match customer 2, and they come back in ascending Title order.
    Assert.Equal({"RCMPR S.A. : HS Mobile Phone 4 (10)", "RCMPR S.A. : Projector XDF 234 (3)", "RCMPR S.A. : WFD Hard Disk 1TB (2)"}, items.Select(Function(i) value(i, "Title")))
    ' Lookup values come back as "id;#text". The joined email comes from the customer the lookup
    ' points to.
    Assert.All(items, Sub(i) Assert.Equal({"2;#RCMPR S.A.", "test@rcmpr.example"}, {value(i, "Customer"), value(i, "Customers$Email")}))
    Assert.Equal({"4;#HS Mobile Phone 4", "3;#Projector XDF 234", "6;#WFD Hard Disk 1TB"}, items.Select(Function(i) value(i, "Product")))

    ' The Orders edit form now hosts the web part, which writes the list, item and web URL as
    ' hidden fields.
    Dim page As String = [Get](WebRequest.Create(web & "/Lists/Orders/EditForm.aspx?ID=1"))
    Assert.Contains("name=""_pf_ListName"" value=""Orders""", page)
    Assert.Contains("name=""_pf_ItemID"" value=""1""", page)
    Assert.Contains("name=""_pf_SiteURL"" value=""" & web & """", page)
    ' A list that was never registered keeps its standard list form web part, with no
    ' PowerWebForms fields.
    Dim plain As String = [Get](WebRequest.Create(siteUrl & "/Lists/BELRELIO PowerWebForms Customizations/EditForm.aspx?ID=1"))
    Assert.Contains("id=""ListFormWebPart""", plain)
    Assert.DoesNotContain("_pf_ListName", plain)
  End Sub

  Private Shared Function ActionLink(page As String, action As String) As String
    ' The action links sit in single-quoted script strings, so the match stops at the next
    ' apostrophe. HtmlDecode then turns &amp; back into & between the query parameters.
    Return WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(page, "http[^']*/_layouts/BELRELIO/PowerWebForms/RegisterPowerWebFormsPage\.aspx\?action=" & action & "[^']*").Value)
  End Function

  <Fact>
  Public Sub TheListMenuActionRegistersAndRestoresTheWebPartOnAListsDisplayForm()
    InstallWithDemo()
    Serve("start")
    Dim form As String = siteUrl & "/Lists/BELRELIO PowerWebForms Customizations/DispForm.aspx"
    Dim page As String = [Get](WebRequest.Create(form))
    ' The menu item names every content type whose display form the action would change, here Item
    ' and Folder.
    Assert.Contains("text=""Content Type(s): [Item, Folder]. Register Power Forms HTML for Display Item""", page)

    ' The register page redirects to its Source parameter, and the request follows the redirect,
    ' so this is the display form after registration.
    Dim registered As String = [Get](WebRequest.Create(ActionLink(page, "RegisterDisplay")))
    Assert.Contains("name=""_pf_ListName"" value=""BELRELIO PowerWebForms Customizations""", registered)
    ' Once registered, the same menu offers the way back.
    Assert.Contains("Restore SP Form for Display Item", registered)
    ' Restoring removes the web part again, and the plain list form returns.
    Dim restored As String = [Get](WebRequest.Create(ActionLink(registered, "RestoreDisplay")))
    Assert.Contains("id=""ListFormWebPart""", restored)
    Assert.DoesNotContain("_pf_ListName", restored)

    ' Replaces the list id in a register link with a random GUID, so the page's failure for an
    ' unknown list is what comes back.
    Dim unknown As String = Text.RegularExpressions.Regex.Replace(ActionLink(restored, "RegisterDisplay"), "listId=[^&]*", "listId=" & Guid.NewGuid().ToString())
    Assert.Contains("List does not exist.", [Get](WebRequest.Create(unknown)))

    ' The binaries library's display form also carries the ribbon menu entry, under its first
    ' button id.
    Dim library As String = [Get](WebRequest.Create(siteUrl & "/BELRELIO PowerForms Binaries/Forms/DispForm.aspx"))
    Assert.Contains("data-menuitemid=""BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Button1_Menu""", library)
  End Sub
End Class
