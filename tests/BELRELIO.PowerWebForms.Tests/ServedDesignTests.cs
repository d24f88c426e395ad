/*
 * End-to-end tests that call the served server's SOAP services and pages through a ServedFarm.
 * They cover form designs saved in the customizations list and chosen by condition, licence
 * checks, list information with user rights, formula results, printing and spreadsheet export, and
 * the designer and controller pages. Serve builds the farm with Tasks, creates the customizations
 * list through the object model, and can store global settings and a trial licence, all while
 * SHAREPOINT_FARM names that farm's file. GetDesign and Save build the SOAP bodies, and Value
 * reads one element of an answer.
 */
using System;
using System.Linq;
using System.Xml.Linq;
using BELRELIO.Licencing;
using Microsoft.SharePoint;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>
    /// Form designs, list information, formulas, print and export, the designer and controller pages, over HTTP
    /// from the served server, on a farm whose site holds the customizations list as the setup makes it.
    /// </summary>
    public class ServedDesignTests
    {
        /// <summary>
        /// The data services and the list info service answer in different namespaces, so every
        /// element lookup must use the namespace of the service called.
        /// </summary>
        private const string Ns = "http://forms-services.example/";
        private const string ListInfoNs = "http://formsvendor.example/";
        /// <summary>
        /// Serve creates the list under this name, and every design call passes it together with
        /// the farm URL as the configuration list.
        /// </summary>
        private const string Conf = "BELRELIO PowerWebForms Customizations";
        /// <summary>
        /// Tasks has one Open and one Done item, which the condition tests use, a Choice and a
        /// Number field, and one default view.
        /// </summary>
        private const string Tasks = @"<List Id='{22222222-3333-4444-5555-666666666666}' Title='Tasks' Url='Lists/Tasks'>
  <Fields><Field Name='Status' DisplayName='Status' Type='Choice'><CHOICES><CHOICE>Open</CHOICE><CHOICE>Done</CHOICE></CHOICES></Field>
    <Field Name='Hours' DisplayName='Hours' Type='Number' /></Fields>
  <Views><View ID='{33333333-4444-5555-6666-777777777777}' Name='All Items' DefaultView='TRUE' Url='AllItems.aspx'><ViewFields><FieldRef Name='LinkTitle' /></ViewFields></View></Views>
  <Items><Item ID='1'><Value Field='Title'>First</Value><Value Field='Status'>Open</Value></Item>
    <Item ID='2'><Value Field='Title'>Second</Value><Value Field='Status'>Done</Value></Item></Items></List>";

        /// <summary>
        /// Served farm with Tasks and the customizations list made by the setup's calls (Form1's install), and,
        /// when trial, the trial licence activated as the setup does it; runs in-process on the farm file.
        /// </summary>
        private static ServedFarm Serve(bool trial = true, string globalSettings = null, Action<XElement> edit = null)
        {
            // edit changes the farm XML before serving; tests use it to set the current user or to
            // add a list.
            var farm = new ServedFarm(Tasks, edit);
            // The variable is process-wide, so the previous value is put back in finally, even
            // when the setup throws.
            string previous = Environment.GetEnvironmentVariable("SHAREPOINT_FARM");
            Environment.SetEnvironmentVariable("SHAREPOINT_FARM", farm.FarmFile);
            try
            {
                using (var site = new SPSite(farm.Url))
                {
                    SPWeb web = site.RootWeb;
                    web.Lists.Add(Conf, "A custom list holding configuration info for BELRELIO Power Forms", SPListTemplateType.GenericList);
                    web.Update();
                    SPList configList = web.Lists[Conf];
                    // In SPFieldCollection.Add the third argument marks a field as required:
                    // ListName, ListUrl and Metadata are required, the other three optional.
                    configList.Fields.Add("ListName", SPFieldType.Text, true);
                    configList.Fields.Add("ListUrl", SPFieldType.Text, true);
                    configList.Fields.Add("Metadata", SPFieldType.Note, true);
                    configList.Fields.Add("JSON", SPFieldType.Note, false);
                    configList.Fields.Add("ContentTypeName", SPFieldType.Text, false);
                    configList.Fields.Add("Condition", SPFieldType.Text, false);
                    configList.Update();
                    if (globalSettings != null)
                    {
                        // Global settings are stored in an item titled #GLOBAL_SETTINGS#, with the
                        // settings text in Metadata.
                        SPListItem item = configList.Items.Add();
                        item["Title"] = "#GLOBAL_SETTINGS#";
                        item["Metadata"] = globalSettings;
                        item.Update();
                    }
                }
                if (trial)
                {
                    // Without this activation no licence is stored, and the design services
                    // refuse, as WithNoLicenceStoredTheDesignIsRefused checks.
                    var licence = new SharepointLicence("0608AFA4-176B-430B-A4D4-B78D2B0BBD5D", "PowerWebForms");
                    licence.ApplicationVersion = Utils.ApplicationVersion.ToString();
                    licence.ActivateTrial();
                    licence.Persist();
                }
            }
            finally
            {
                Environment.SetEnvironmentVariable("SHAREPOINT_FARM", previous);
            }
            return farm;
        }

        private static XElement GetDesign(ServedFarm farm, string method, string contentType = "", string id = "", string customizationId = "",
            string parentListName = "", bool viewMode = false, string extra = "")
        {
            // The body is joined from strings without escaping, so values must not hold < or &.
            // extra appends parameters that only some methods take, such as xml.
            return farm.Soap("PWFDataServices.asmx", Ns, method, "<confListUrl>" + farm.Url + "</confListUrl><confListName>" + Conf + "</confListName>"
                + "<url>" + farm.Url + "</url><listName>Tasks</listName><contentType>" + contentType + "</contentType><id>" + id + "</id>"
                + "<customizationId>" + customizationId + "</customizationId><parentListName>" + parentListName + "</parentListName>"
                + "<viewMode>" + (viewMode ? "true" : "false") + "</viewMode>" + extra);
        }

        /// <summary>Saves a design for Tasks' Item content type with one label; returns its customization id.</summary>
        private static string Save(ServedFarm farm, string condition, string label)
        {
            // The template names the list by URL and title, content type Item, the condition text,
            // and one label control named lbl_Note carrying the given text.
            XElement saved = farm.Soap("PWFDataServices.asmx", Ns, "SaveFormDesign", "<confListUrl>" + farm.Url + "</confListUrl><confListName>" + Conf + "</confListName>"
                + "<template><MossList Url='" + farm.Url + "' Title='Tasks' /><ContentType>Item</ContentType><Condition>" + condition + "</Condition>"
                + "<Controls><FormControl><Name>lbl_Note</Name><ControlType>Label</ControlType><Value>" + label + "</Value></FormControl></Controls></template>");
            Assert.Equal("", Value(saved, "ErrorMessage"));
            return Value(saved, "CustomizationId");
        }

        private static string Value(XElement result, string name)
        {
            // Descendants searches the whole answer, so the first element of that name wins; a
            // missing one gives null, which tests use to assert absence.
            XElement element = result.Descendants(XName.Get(name, Ns)).FirstOrDefault();
            return element == null ? null : element.Value;
        }

        [Fact]
        public void WithNoSavedDesignTheDefaultDesignLoadsFromTheListFieldsWithTheTrialFlags()
        {
            using (var farm = Serve())
            {
                // With nothing saved, the default design is built from the list fields: Status, a
                // Choice field, is expected as a ComboBox, and no CustomizationId is returned.
                XElement result = GetDesign(farm, "GetFormDesign");
                Assert.Equal("", Value(result, "ErrorMessage"));
                Assert.Null(Value(result, "CustomizationId"));
                Assert.Equal("Item", result.Descendants(XName.Get("Template", Ns)).Single().Element(XName.Get("ContentType", Ns)).Value);
                Assert.Contains(result.Descendants(XName.Get("FormControl", Ns)), c => Value(c, "TargetFieldName") == "Status" && Value(c, "ControlType") == "ComboBox");
                Assert.Equal("true", Value(result, "LicenseIsTrial"));
                Assert.Equal(DateTime.Today.AddMonths(1), DateTime.Parse(Value(result, "LicenseExpires")));
            }
        }

        [Fact]
        public void SavedDesignLoadsThroughEachFormDesignMethod()
        {
            using (var farm = Serve())
            {
                string id = Save(farm, "", "Saved note");

                // GetFormDesign returns the design as JSON text inside a JSON element, so the id
                // is found as a substring; GetFormDesignInXMl returns XML elements instead.
                Assert.Contains("\"CustomizationId\":\"" + id + "\"", Value(GetDesign(farm, "GetFormDesign"), "JSON"));
                XElement inXml = GetDesign(farm, "GetFormDesignInXMl");
                Assert.Equal(id, Value(inXml, "CustomizationId"));
                Assert.Contains(inXml.Descendants(XName.Get("Value", Ns)), v => v.Value == "Saved note");
                Assert.Equal(id, Value(GetDesign(farm, "GetFormDesignInt", extra: "<xml>true</xml>"), "CustomizationId"));
                Assert.Equal(id, Value(GetDesign(farm, "GetFormDesignInXMl", customizationId: id), "CustomizationId"));

                XElement all = farm.Soap("PWFDataServices.asmx", Ns, "GetAllCustomizations", "<confListUrl>" + farm.Url + "</confListUrl><confListName>" + Conf
                    + "</confListName><url>" + farm.Url + "</url><listName>Tasks</listName><contentType>Item</contentType>");
                Assert.Equal(id, all.Descendants(XName.Get("ListCustomization", Ns)).Single().Element(XName.Get("Id", Ns)).Value);

                // GetFormDesignXML turns a template into list XML starting with <List, used for
                // printing. XElement escapes that XML as text of an xml element, and
                // ParseFormTemplate is expected to read it back with the control's value intact.
                string xml = Value(farm.Soap("PWFDataServices.asmx", Ns, "GetFormDesignXML", "<template><Controls><FormControl><Name>lbl_Note</Name><Value>Printed</Value></FormControl></Controls></template>"), "Result");
                Assert.StartsWith("<List ", xml);
                XElement parsed = farm.Soap("PWFDataServices.asmx", Ns, "ParseFormTemplate", new XElement("xml", xml).ToString());
                Assert.Equal("Printed", parsed.Descendants(XName.Get("FormControl", Ns)).Single().Element(XName.Get("Value", Ns)).Value);

                // The dashboard design is named as list.contentType, Tasks.Item here, and brings
                // back the saved customization with the licence flags.
                XElement dashboard = farm.Soap("PWFDataServices.asmx", Ns, "GetDashboardDesign", "<confListUrl>" + farm.Url + "</confListUrl><confListName>" + Conf + "</confListName><name>Tasks.Item</name>");
                Assert.Equal(id, Value(dashboard, "CustomizationId"));
                Assert.Equal("Tasks", (string)dashboard.Descendants(XName.Get("MossList", Ns)).Single().Attribute("Title"));
                Assert.Equal("true", Value(dashboard, "LicenseIsTrial"));
            }
        }

        [Fact]
        public void DesignIsChosenByItsConditionOverItemValuesAndEvalHelperFunctions()
        {
            using (var farm = Serve())
            {
                // Three designs share list and content type. A design whose condition holds is
                // expected to win over the plain one, and the plain one is the fallback when no
                // condition holds.
                string plain = Save(farm, "", "Plain");
                // {Status} is expected to take the item's Status, so item 2 (Done) matches and
                // item 1 (Open) does not.
                string done = Save(farm, "'{Status}' = 'Done'", "Done");
                // ViewMode and ParentList are expected to answer from the request's viewMode and
                // parentListName; the next calls vary those while the group test stays fixed.
                string projects = Save(farm, "UserInGroup('Team Site Owners') and ViewMode() and ParentList() = 'Projects'", "Projects");

                Assert.Equal(done, Value(GetDesign(farm, "GetFormDesignInXMl", id: "2"), "CustomizationId"));
                Assert.Equal(plain, Value(GetDesign(farm, "GetFormDesignInXMl", id: "1"), "CustomizationId"));
                Assert.Equal(projects, Value(GetDesign(farm, "GetFormDesignInXMl", contentType: "Item", parentListName: "Projects", viewMode: true), "CustomizationId"));
                Assert.Equal(plain, Value(GetDesign(farm, "GetFormDesignInXMl", contentType: "Item", parentListName: "Projects"), "CustomizationId"));
            }
        }

        [Fact]
        public void ContentTypeWithoutDesignGetsTheDefaultDesignOfThatContentType()
        {
            using (var farm = Serve())
            {
                Save(farm, "", "Item design");
                // Folder has no saved design, so its own default design is expected rather than
                // the Item design, and no CustomizationId.
                XElement result = GetDesign(farm, "GetFormDesignInXMl", contentType: "Folder");
                Assert.Equal("", Value(result, "ErrorMessage"));
                Assert.Null(Value(result, "CustomizationId"));
                Assert.Equal("Folder", result.Descendants(XName.Get("Template", Ns)).Single().Element(XName.Get("ContentType", Ns)).Value);
            }
        }

        [Fact]
        public void MalformedGlobalSettingsDoNotStopTheDesignFromLoading()
        {
            // The settings text is cut off inside an element; the saved design must still load
            // without an error.
            using (var farm = Serve(globalSettings: "<Overrides><CO Target='Form' Property='ShowPrint'"))
            {
                string id = Save(farm, "", "Saved");
                XElement result = GetDesign(farm, "GetFormDesignInXMl");
                Assert.Equal("", Value(result, "ErrorMessage"));
                Assert.Equal(id, Value(result, "CustomizationId"));
            }
        }

        [Fact]
        public void MalformedDesignXmlIsAnErrorOfParseFormTemplate()
        {
            using (var farm = Serve(trial: false))
            {
                // The body escapes <List><Controls> as text, so the service receives unclosed XML
                // and reports it in ErrorMessage with no Template.
                XElement result = farm.Soap("PWFDataServices.asmx", Ns, "ParseFormTemplate", "<xml>&lt;List&gt;&lt;Controls&gt;</xml>");
                Assert.Contains("not closed", Value(result, "ErrorMessage"));
                Assert.Null(Value(result, "Template"));
            }
        }

        [Fact]
        public void WithNoLicenceStoredTheDesignIsRefused()
        {
            using (var farm = Serve(trial: false))
            {
                XElement result = GetDesign(farm, "GetFormDesign");
                // With trial false nothing is activated; the refusal message, whose two lines are
                // joined by \n, takes the place of the Template, and the trial flag is false.
                Assert.StartsWith("License validation failed for Application = 'PowerWebForms', List = 'Tasks'\nThe licence is not valid for this principal", Value(result, "ErrorMessage"));
                Assert.Null(Value(result, "Template"));
                Assert.Equal("false", Value(result, "LicenseIsTrial"));
            }
        }

        [Fact]
        public void ListInfoDescribesListsWithTheUsersRights()
        {
            // The farm's CurrentUser is switched to another account, which is expected to be able
            // to insert items but not manage the list.
            using (var farm = Serve(trial: false, edit: f => f.SetAttributeValue("CurrentUser", @"CONTOSO\alice")))
            {
                XElement list = farm.Soap("ListInfo.asmx", ListInfoNs, "GetListInfo", "<ListUrl>" + farm.Url + "</ListUrl><ListIdOrName>Tasks</ListIdOrName>")
                    .Descendants(XName.Get("List", ListInfoNs)).Single();
                Assert.Equal("Lists/Tasks/EditForm.aspx", (string)list.Attribute("EditFormUrl"));
                Assert.Equal("true", (string)list.Attribute("UserCanInsert"));
                Assert.Equal("false", (string)list.Attribute("UserCanManage"));
                Assert.Contains(list.Descendants(XName.Get("Field", ListInfoNs)), f => (string)f.Attribute("Name") == "Status");
                Assert.Equal("All Items", list.Descendants(XName.Get("ListView", ListInfoNs)).Single().Element(XName.Get("Name", ListInfoNs)).Value);
                // Tasks is expected to have two content types; selecting 0x0120 gives Folder, and
                // that user may insert into the configuration list.
                Assert.Equal(2, list.Element(XName.Get("ContentTypes", ListInfoNs)).Elements().Count());

                XElement byType = farm.Soap("ListInfo.asmx", ListInfoNs, "GetListInfoByContentType", "<ListUrl>" + farm.Url + "</ListUrl><ListDisplayName>Tasks</ListDisplayName>"
                    + "<ContentTypeIdOrName>0x0120</ContentTypeIdOrName><ConfListUrl>" + farm.Url + "</ConfListUrl><ConfListName>" + Conf + "</ConfListName>");
                Assert.Equal("Folder", byType.Descendants(XName.Get("SelectedContentType", ListInfoNs)).Single().Element(XName.Get("Name", ListInfoNs)).Value);
                Assert.Equal("true", (string)byType.Descendants(XName.Get("List", ListInfoNs)).Single().Attribute("UserCanInsertConfList"));

                XElement lists = farm.Soap("ListInfo.asmx", ListInfoNs, "GetListsShort", "<Url>" + farm.Url + "</Url>");
                Assert.Equal(new[] { "Tasks", Conf }, lists.Descendants(XName.Get("List", ListInfoNs)).Select(l => (string)l.Attribute("Title")).ToArray());
            }
        }

        [Fact]
        public void FormulaResultIsTheValueOrTheError()
        {
            // GetFormulaResult needs no farm: a result comes back as text (6), ParentList with no
            // context gives empty text, and a parse error comes back prefixed with "Error: "
            // instead of throwing.
            var services = new DataServices();
            Assert.Equal("6", services.GetFormulaResult("len('abc') * 2"));
            Assert.Equal("", services.GetFormulaResult("ParentList()"));
            Assert.StartsWith("Error: ", services.GetFormulaResult("1 +"));
        }

        [Fact]
        public void HelperPrintsThroughAnXsltAndExportsToSpreadsheetML()
        {
            using (var farm = new ServedFarm())
            {
                // The XSLT is written into the farm's folder, and its path is posted with the
                // data; the page is expected to return the transformed HTML.
                string xslt = System.IO.Path.Combine(farm.Folder, "print.xslt");
                System.IO.File.WriteAllText(xslt, "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'><xsl:output method='html' />"
                    + "<xsl:template match='/'><html><body><h1><xsl:value-of select='/Form/@Title' /></h1></body></html></xsl:template></xsl:stylesheet>");
                string page = ServedFarm.Layouts + "Helper.aspx";
                string form = "application/x-www-form-urlencoded";

                // The post is form-urlencoded, so each value is escaped with EscapeDataString.
                Assert.Contains("<h1>Task 1</h1>", farm.Post(page, form, "action=print&xsl=" + Uri.EscapeDataString(xslt) + "&data=" + Uri.EscapeDataString("<Form Title='Task 1' />"), null));
                string design = Value(farm.Soap("PWFDataServices.asmx", Ns, "GetFormDesignXML", "<template><Controls><FormControl><Name>txt_Status</Name><ControlType>TextBox</ControlType>"
                    + "<TargetFieldName>Status</TargetFieldName><Value>Open</Value></FormControl></Controls></template>"), "Result");
                // Without xsl, the design XML is expected to print as one table row per control:
                // the field Status in th and Open in td.
                Assert.Matches(@"<th>Status</th>\s*<td>Open</td>", farm.Post(page, form, "action=print&data=" + Uri.EscapeDataString(design), null));
                Assert.Equal("<b>Hello</b>", farm.Post(page, form, "action=print_html&data=" + Uri.EscapeDataString("<b>Hello</b>"), null));

                // Columns and data are JSON arrays; the second row lacks Title, and A & B holds an
                // ampersand that both the form encoding and SpreadsheetML must carry.
                string excel = farm.Post(page, form, "action=excel_export&pwfexcelexportsheetname=Tasks"
                    + "&pwfexcelexportcolumns=" + Uri.EscapeDataString("[{\"field\":\"Title\",\"title\":\"Task\"},{\"field\":\"Hours\",\"title\":\"Hours\"}]")
                    + "&pwfexcelexportdata=" + Uri.EscapeDataString("[{\"Title\":\"A & B\",\"Hours\":\"3\"},{\"Hours\":\"4\"}]"), null);
                XNamespace ss = "urn:schemas-microsoft-com:office:spreadsheet";
                // Anything before the Workbook element is skipped before parsing; Worksheet and
                // its Name attribute are in the SpreadsheetML namespace.
                XElement sheet = XElement.Parse(excel.Substring(excel.IndexOf("<Workbook"))).Element(ss + "Worksheet");
                Assert.Equal("Tasks", (string)sheet.Attribute(ss + "Name"));
                // Data cells in order: header titles first, then row values. The second row's
                // missing Title has no Data element, so 4 follows 3 directly.
                Assert.Equal(new[] { "Task", "Hours", "A & B", "3", "4" }, sheet.Descendants(ss + "Data").Select(d => d.Value).ToArray());
                // The last row still has two cells, the first one empty, so the columns stay
                // aligned.
                Assert.Equal(new[] { "", "4" }, sheet.Descendants(ss + "Row").Last().Elements(ss + "Cell").Select(c => c.Value).ToArray());
            }
        }

        [Fact]
        public void DesignerPageHostsTheDesignerWithItsStartParameters()
        {
            using (var farm = new ServedFarm())
            {
                string page = farm.Get(ServedFarm.Layouts + "Designer.aspx?url=" + Uri.EscapeDataString(farm.Url) + "&list=Tasks&confUrl=" + Uri.EscapeDataString(farm.Url)
                    + "&confList=" + Uri.EscapeDataString(Conf) + "&customizationId=3&debug=1&WebServiceUrl=ws");
                // The xap is expected under a binaries library of the site, and the start
                // parameters are passed on as comma-separated name=value pairs that keep their
                // escaped forms.
                Assert.Contains("value=\"" + farm.Url + "BELRELIO PowerForms Binaries/BELRELIO.PowerWebForms.Designer.xap\"", page);
                Assert.Contains("value=\"url=" + Uri.EscapeDataString(farm.Url) + ",list=Tasks,confUrl=" + Uri.EscapeDataString(farm.Url)
                    + ",confList=BELRELIO%20PowerWebForms%20Customizations,customizationId=3,debug=1,WebServiceUrl=ws\"", page);
            }
        }

        [Fact]
        public void ControllerRendersTheInlineCustomizationAndTheRequestValues()
        {
            // the page loads the design of the list "PWF1" from its own fixed site, an alternate address of the seed's web application
            using (var farm = Serve(edit: f => f.Descendants("Lists").First().Add(new XElement("List", new XAttribute("Id", Guid.NewGuid()), new XAttribute("Title", "PWF1")))))
            {
                // Each query value is expected as a script variable, with Type=1 becoming
                // PF_IS_NEW_FOLDER true; with _InLineCustomization=1 the design is embedded as
                // JSON whose MossList has an ID and the title PWF1.
                string page = farm.Get(ServedFarm.Layouts + "BELRELIOPowerWebFormsController.aspx?_InLineCustomization=1&ContentTypeId=0x01&VersionNo=3&RootFolder=/Lists/PWF1/Sub&Type=1");
                Assert.Contains("PF_ROOT_FOLDER = \"/Lists/PWF1/Sub\";", page);
                Assert.Contains("PF_VERSION_NO = \"3\";", page);
                Assert.Contains("PF_IS_NEW_FOLDER = true;", page);
                Assert.Contains("PF_CONTENT_TYPE_ID = \"0x01\";", page);
                Assert.Contains("PF_CUSTOMIZATION = {\"MossList\":{\"ID\":", page);
                Assert.Contains("\"Title\":\"PWF1\"", page);
                // Without _InLineCustomization, no design is embedded.
                Assert.Contains("PF_CUSTOMIZATION = null;", farm.Get(ServedFarm.Layouts + "BELRELIOPowerWebFormsController.aspx?ContentTypeId=0x01"));
            }
        }
    }
}
