/*
 * Holds the whole design of one list form and converts it to and from XML. Serialize writes the
 * settings as attributes of a List root, the scripts as child elements, then Tabs, Sections,
 * Controls, the query and call groups, Icons and Translations. Deserialize reads that layout and
 * rebuilds the object graph in order: tabs, then sections attached to a tab, then controls
 * attached to a section and, when MossList is set, bound to their list field. Sections and
 * controls sit both in flat lists on the template and inside their parents, and GetTabById and
 * GetSectionById find them by ID ignoring case.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Serialization;

using System.Xml.Linq;
using System.Web.Script.Serialization;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Layout of one list form: settings, tabs, sections, controls, queries, service calls,
    /// icons and translations. Serialize and Deserialize turn it into the XML kept in the
    /// Metadata field of a customization and back; the record's own fields (customization id,
    /// condition, content type, list title) and the list are set by the caller.
    /// </summary>
    public class FormTemplate
    {
        /// <summary>
        /// When set before Deserialize, each control is bound to its field in this list while
        /// loading; setting it afterwards rebinds nothing.
        /// </summary>
        public List MossList { get; set; }
        public User CurrentUser { get; set; }
        public string CustomizationId { get; set; }
        public string Condition { get; set; }
        public string Metadata { get; set; }
        public string ContentType { get; set; }

        private List<WebServiceCall> _WebServiceCalls;
        /// <summary>
        /// These collection properties create an empty list on first read and have no setter, so
        /// they are never null and callers fill them in place.
        /// </summary>
        public List<WebServiceCall> WebServiceCalls
        {
            get
            {
                if (_WebServiceCalls == null)
                {
                    _WebServiceCalls = new List<WebServiceCall>();
                }
                return _WebServiceCalls;
            }
        }
        private List<SQLQuery> _SQLQueries;
        public List<SQLQuery> SQLQueries
        {
            get
            {
                if (_SQLQueries == null)
                {
                    _SQLQueries = new List<SQLQuery>();
                }
                return _SQLQueries;
            }
        }
        private List<ListQuery> _ListQueries;
        public List<ListQuery> ListQueries
        {
            get
            {
                if (_ListQueries == null)
                {
                    _ListQueries = new List<ListQuery>();
                }
                return _ListQueries;
            }
        }
        private List<FormTab> _Tabs;
        public List<FormTab> Tabs
        {
            get
            {
                if (_Tabs == null)
                {
                    _Tabs = new List<FormTab>();
                }
                return _Tabs;
            }
        }
        /// <summary>
        /// Filled by Deserialize next to each tab's own Sections; GetSectionById and the control
        /// placement fallback search this list.
        /// </summary>
        private List<FormSection> _Sections;
        /// <summary>
        /// Every section of every tab, for lookups by ID. Serialize writes the sections from each
        /// tab's own Sections list.
        /// </summary>
        [ScriptIgnore]
        [XmlIgnore]
        public List<FormSection> Sections
        {
            get
            {
                if (_Sections == null)
                {
                    _Sections = new List<FormSection>();
                }
                return _Sections;
            }
        }

        /// <summary>
        /// The field initializers are the defaults: Deserialize passes the current value as its
        /// fallback, so an attribute missing from the XML leaves these values in place.
        /// </summary>
        private string _HAlign = "Center";
        public string HAlign { get { return _HAlign; } set { _HAlign = value; } }
        public string Header { get; set; }
        public string ListTitle { get; set; }
        public string Includes { get; set; }
        private int _Height = 450;
        public int Height { get { return _Height; } set { _Height = value; } }
        private int _Width = 500;
        public int Width { get { return _Width; } set { _Width = value; } }
        private string _Culture = "";
        public string Culture { get { return _Culture; } set { _Culture = value; } }
        private string _Calendar = "";
        public string Calendar { get { return _Calendar; } set { _Calendar = value; } }
        public bool RTL { get; set; }
        private string _ShowProgressForm = "Always";
        public string ShowProgressForm { get { return _ShowProgressForm; } set { _ShowProgressForm = value; } }
        private string _TabAnimation = "FadeIn";
        public string TabAnimation { get { return _TabAnimation; } set { _TabAnimation = value; } }
        private string _ToolbarPosition = "Top";
        public string ToolbarPosition { get { return _ToolbarPosition; } set { _ToolbarPosition = value; } }
        public bool ShowHeader { get; set; }
        private bool _ShowToolbar = true;
        public bool ShowToolbar { get { return _ShowToolbar; } set { _ShowToolbar = value; } }
        public bool ShowPrint { get; set; }
        public bool ShowAlertMe { get; set; }
        private bool _AllowNew = true;
        public bool AllowNew { get { return _AllowNew; } set { _AllowNew = value; } }
        private bool _AllowDelete = true;
        public bool AllowDelete { get { return _AllowDelete; } set { _AllowDelete = value; } }
        private bool _ShowSaveButton = true;
        public bool ShowSaveButton { get { return _ShowSaveButton; } set { _ShowSaveButton = value; } }
        public bool ShowUserLoginName { get; set; }
        private bool _ShowSaveAndExitButton = true;
        public bool ShowSaveAndExitButton { get { return _ShowSaveAndExitButton; } set { _ShowSaveAndExitButton = value; } }
        private bool _ShowCancelButton = true;
        public bool ShowCancelButton { get { return _ShowCancelButton; } set { _ShowCancelButton = value; } }
        private bool _ShowAttachments = true;
        public bool ShowAttachments { get { return _ShowAttachments; } set { _ShowAttachments = value; } }
        public bool ToolbarImageOnly { get; set; }
        public bool ToolbarTooltips { get; set; }
        private bool _SaveLocalizations = true;
        public bool SaveLocalizations { get { return _SaveLocalizations; } set { _SaveLocalizations = value; } }
        private string _LocalizationsUrl = "";
        public string LocalizationsUrl { get { return _LocalizationsUrl; } set { _LocalizationsUrl = value; } }
        public bool MarkRequiredFields { get; set; }
        private string _RequiredFieldBorderColor = "blue";
        public string RequiredFieldBorderColor { get { return _RequiredFieldBorderColor; } set { _RequiredFieldBorderColor = value; } }
        public string ValidateScript { get; set; }
        public bool AsyncValidation { get; set; }
        public bool AsyncLoadCompleted { get; set; }
        public string LoadCompletedScript { get; set; }
        public bool AsyncSaveCompleted { get; set; }
        public string SaveCompletedScript { get; set; }
        public bool AsyncDeleteCompleted { get; set; }
        public string DeleteCompletedScript { get; set; }
        public string CancelScript { get; set; }
        public string FormDesignLoadedScript { get; set; }

        private List<ListItemValue> _Icons;
        public List<ListItemValue> Icons
        {
            get
            {
                if (_Icons == null)
                {
                    _Icons = new List<ListItemValue>();
                }
                return _Icons;
            }
            // Setting null is allowed, since the getter then creates a fresh empty list.
            set
            {
                _Icons = value;
            }
        }
        private List<ListItemValue> _Translations;
        public List<ListItemValue> Translations
        {
            get
            {
                if (_Translations == null)
                {
                    _Translations = new List<ListItemValue>();
                }
                return _Translations;
            }
            set
            {
                _Translations = value;
            }
        }
        public double FontSize { get; set; }
        private string _FontFamily = "";
        public string FontFamily { get { return _FontFamily; } set { _FontFamily = value; } }

        /// <summary>
        /// Deserialize adds every control here, and also to its section's Controls when the section
        /// is found.
        /// </summary>
        private List<FormControl> _Controls;
        /// <summary>
        /// Every control of the form, hidden ones (without a section) included.
        /// </summary>
        public List<FormControl> Controls
        {
            get
            {
                if (_Controls == null)
                {
                    _Controls = new List<FormControl>();
                }
                return _Controls;
            }
        }

        public string HelpPage { get; set; }
        private string _PrintControls = "";
        public string PrintControls { get { return _PrintControls; } set { _PrintControls = value; } }
        private string _PrintHeaders = "";
        public string PrintHeaders { get { return _PrintHeaders; } set { _PrintHeaders = value; } }
        private string _PrintTemplate = "";
        public string PrintTemplate { get { return _PrintTemplate; } set { _PrintTemplate = value; } }
        private string _PrintCaption = "";
        public string PrintCaption { get { return _PrintCaption; } set { _PrintCaption = value; } }
        /// <summary>
        /// The running version; like Dashboard.PFVersion it is not kept in the XML.
        /// </summary>
        private string _PFVersion = Utils.ApplicationVersion.ToString();
        public string PFVersion { get { return _PFVersion; } set { _PFVersion = value; } }

        /// <summary>
        /// Write in string format
        /// </summary>
        public string Serialize()
        {
            StringBuilder xRes = new StringBuilder();
            // Every setting is written on each save. Booleans are written as exactly 'True' or
            // 'False', the only spelling the boolean GetAttribute reads as true, and FontSize uses
            // the US culture, the one Deserialize reads it with.
            xRes.Append("<List HAlign=\"" + Utils.ClearXml(HAlign) + "\" "
                + " Header=\"" + Utils.ClearXml(Header) + "\" "
                + " Height=\"" + Height.ToString() + "\" "
                + " Width=\"" + Width.ToString() + "\" "
                + " Culture=\"" + Utils.ClearXml(Culture) + "\" "
                + " Calendar=\"" + Utils.ClearXml(Calendar) + "\" "
                + " RTL=\"" + (RTL ? "True" : "False") + "\" "
                + " ShowProgressForm=\"" + Utils.ClearXml(ShowProgressForm) + "\" "
                + " TabAnimation=\"" + Utils.ClearXml(TabAnimation) + "\" "
                + " ToolbarPosition=\"" + Utils.ClearXml(ToolbarPosition) + "\" "
                + " ShowHeader=\"" + (ShowHeader ? "True" : "False") + "\" "
                + " ShowToolbar=\"" + (ShowToolbar ? "True" : "False") + "\" "
                + " ShowPrint=\"" + (ShowPrint ? "True" : "False") + "\" "
                + " ShowAlertMe=\"" + (ShowAlertMe ? "True" : "False") + "\" "
                + " AllowNew=\"" + (AllowNew ? "True" : "False") + "\" "
                + " AllowDelete=\"" + (AllowDelete ? "True" : "False") + "\" "
                + " ShowSaveButton=\"" + (ShowSaveButton ? "True" : "False") + "\" "
                + " ShowUserLoginName=\"" + (ShowUserLoginName ? "True" : "False") + "\" "
                + " ShowSaveAndExitButton=\"" + (ShowSaveAndExitButton ? "True" : "False") + "\" "
                + " ShowCancelButton=\"" + (ShowCancelButton ? "True" : "False") + "\" "
                + " ShowAttachments=\"" + (ShowAttachments ? "True" : "False") + "\" "
                + " ToolbarImageOnly=\"" + (ToolbarImageOnly ? "True" : "False") + "\" "
                + " ToolbarTooltips=\"" + (ToolbarTooltips ? "True" : "False") + "\" "
                + " SaveLocalizations=\"" + (SaveLocalizations ? "True" : "False") + "\" "
                + " LocalizationsUrl=\"" + Utils.ClearXml(LocalizationsUrl) + "\" "
                + " MarkRequiredFields=\"" + (MarkRequiredFields ? "True" : "False") + "\" "
                + " RequiredFieldBorderColor=\"" + Utils.ClearXml(RequiredFieldBorderColor) + "\" "
                + " AsyncValidation=\"" + (AsyncValidation ? "True" : "False") + "\" "
                + " AsyncLoadCompleted=\"" + (AsyncLoadCompleted ? "True" : "False") + "\" "
                + " AsyncSaveCompleted=\"" + (AsyncSaveCompleted ? "True" : "False") + "\" "
                + " AsyncDeleteCompleted=\"" + (AsyncDeleteCompleted ? "True" : "False") + "\" "
                + " FontSize=\"" + FontSize.ToString(Utils.CI_US) + "\" "
                + " FontFamily=\"" + Utils.ClearXml(FontFamily) + "\" "
                + " HelpPage=\"" + Utils.ClearXml(HelpPage) + "\" "
                + " PrintControls=\"" + Utils.ClearXml(PrintControls) + "\" "
                + " PrintHeaders=\"" + Utils.ClearXml(PrintHeaders) + "\" "
                + " PrintTemplate=\"" + Utils.ClearXml(PrintTemplate) + "\" "
                + " PrintCaption=\"" + Utils.ClearXml(PrintCaption) + "\" "
                + " >\n");

            // Scripts are kept in child elements, as FormControl keeps its ValueChangeScript.
            AppendElement(xRes, "Includes", Includes);
            AppendElement(xRes, "ValidateScript", ValidateScript);
            AppendElement(xRes, "LoadCompletedScript", LoadCompletedScript);
            AppendElement(xRes, "SaveCompletedScript", SaveCompletedScript);
            AppendElement(xRes, "DeleteCompletedScript", DeleteCompletedScript);
            AppendElement(xRes, "CancelScript", CancelScript);
            AppendElement(xRes, "FormDesignLoadedScript", FormDesignLoadedScript);

            // Tabs hold their tab sections; the sections of all tabs go in a sibling Sections
            // element, linked to their tab through the Tab attribute.
            StringBuilder xSections = new StringBuilder();
            // A tab writes its Header only when it is non-empty and LazyLoading only when it is
            // true; on reading, a missing header keeps a new tab's default and a missing
            // LazyLoading means false.
            xRes.Append("  <Tabs>\n");
            foreach (FormTab tab in Tabs)
            {
                xRes.Append("<Tab ");
                if (!string.IsNullOrEmpty(tab.Header))
                    xRes.Append("Header=\"" + Utils.ClearXml(tab.Header) + "\" ");
                xRes.Append("ID=\"" + Utils.ClearXml(tab.ID) + "\" ");
                if (tab.LazyLoading)
                    xRes.Append("LazyLoading=\"True\" ");
                xRes.Append(" >\n");
                AppendElement(xRes, "HTMLTemplate", tab.HTMLTemplate);
                foreach (TabSection tabSection in tab.TabSections)
                {
                    xRes.Append(tabSection.Serialize());
                }
                xRes.Append("</Tab>\n");

                foreach (FormSection item in tab.Sections)
                {
                    // ParentTab is set from the holding tab before each section is written, so the
                    // link written is to this tab whatever ParentTab held before.
                    item.ParentTab = tab;
                    xSections.Append(item.Serialize());
                }
            }
            xRes.Append("  </Tabs>\n");

            xRes.Append("  <Sections>\n");
            xRes.Append(xSections.ToString());
            xRes.Append("  </Sections>\n");

            // Controls are written from the flat list, so hidden controls without a section are
            // kept too.
            xRes.Append("  <Controls>\n");
            foreach (FormControl iControl in Controls)
            {
                xRes.Append(iControl.Serialize());
            }
            xRes.Append("  </Controls>\n");

            // These three groups are written only when non-empty; Deserialize treats a missing
            // group as an empty one.
            if (ListQueries.Count > 0)
            {
                xRes.Append("<ListQueries>\n");
                foreach (ListQuery po in ListQueries)
                {
                    xRes.Append(po.Serialize());
                }
                xRes.Append("</ListQueries>\n");
            }
            if (WebServiceCalls.Count > 0)
            {
                xRes.Append("<WebServiceCalls>\n");
                foreach (WebServiceCall po in WebServiceCalls)
                {
                    xRes.Append(po.Serialize());
                }
                xRes.Append("</WebServiceCalls>\n");
            }
            if (SQLQueries.Count > 0)
            {
                xRes.Append("<SQLQueries>\n");
                foreach (SQLQuery po in SQLQueries)
                {
                    xRes.Append(po.Serialize());
                }
                xRes.Append("</SQLQueries>\n");
            }

            // Icons and Translations are always written, even as empty elements.
            AppendValues(xRes, "Icons", Icons);
            AppendValues(xRes, "Translations", Translations);

            xRes.Append("</List>");
            return xRes.ToString();
        }

        /// <summary>
        /// An empty or null value writes no element, and Deserialize then keeps the property's
        /// current value, as it does for any absent element.
        /// </summary>
        private static void AppendElement(StringBuilder xRes, string name, string value)
        {
            if (!string.IsNullOrEmpty(value))
            {
                xRes.Append("<" + name + ">" + Utils.ClearXml(value) + "</" + name + ">\n");
            }
        }

        /// <summary>
        /// Each pair becomes a T element with Key and Value attributes; ReadValues accepts any
        /// child element name and requires only Key.
        /// </summary>
        private static void AppendValues(StringBuilder xRes, string name, List<ListItemValue> values)
        {
            xRes.Append("<" + name + ">\n");
            foreach (ListItemValue lT in values)
            {
                xRes.Append("<T Key=\"" + Utils.ClearXml(lT.Name) + "\" Value=\"" + Utils.ClearXml(lT.Value) + "\" />\n");
            }
            xRes.Append("</" + name + ">\n");
        }

        /// <summary>
        /// Reverse the serialization. Missing attributes keep the current values. When MossList is
        /// set, each control is bound to its list field.
        /// </summary>
        public void Deserialize(string xml)
        {
            // XDocument.Parse throws on text that is not well-formed XML, before any property has
            // been changed.
            XElement xRoot = XDocument.Parse(xml).Root;

            HAlign = GetAttribute(xRoot, "HAlign", HAlign);
            Header = GetAttribute(xRoot, "Header", Header);
            Height = GetAttribute(xRoot, "Height", Height);
            Width = GetAttribute(xRoot, "Width", Width);
            Culture = GetAttribute(xRoot, "Culture", Culture);
            Calendar = GetAttribute(xRoot, "Calendar", Calendar);
            RTL = GetAttribute(xRoot, "RTL", RTL);
            ShowProgressForm = GetAttribute(xRoot, "ShowProgressForm", ShowProgressForm);
            TabAnimation = GetAttribute(xRoot, "TabAnimation", TabAnimation);
            ToolbarPosition = GetAttribute(xRoot, "ToolbarPosition", ToolbarPosition);
            ShowHeader = GetAttribute(xRoot, "ShowHeader", ShowHeader);
            ShowToolbar = GetAttribute(xRoot, "ShowToolbar", ShowToolbar);
            ShowPrint = GetAttribute(xRoot, "ShowPrint", ShowPrint);
            ShowAlertMe = GetAttribute(xRoot, "ShowAlertMe", ShowAlertMe);
            AllowNew = GetAttribute(xRoot, "AllowNew", AllowNew);
            AllowDelete = GetAttribute(xRoot, "AllowDelete", AllowDelete);
            ShowSaveButton = GetAttribute(xRoot, "ShowSaveButton", ShowSaveButton);
            ShowUserLoginName = GetAttribute(xRoot, "ShowUserLoginName", ShowUserLoginName);
            ShowSaveAndExitButton = GetAttribute(xRoot, "ShowSaveAndExitButton", ShowSaveAndExitButton);
            ShowCancelButton = GetAttribute(xRoot, "ShowCancelButton", ShowCancelButton);
            ShowAttachments = GetAttribute(xRoot, "ShowAttachments", ShowAttachments);
            ToolbarImageOnly = GetAttribute(xRoot, "ToolbarImageOnly", ToolbarImageOnly);
            ToolbarTooltips = GetAttribute(xRoot, "ToolbarTooltips", ToolbarTooltips);
            SaveLocalizations = GetAttribute(xRoot, "SaveLocalizations", SaveLocalizations);
            LocalizationsUrl = GetAttribute(xRoot, "LocalizationsUrl", LocalizationsUrl);
            MarkRequiredFields = GetAttribute(xRoot, "MarkRequiredFields", MarkRequiredFields);
            RequiredFieldBorderColor = GetAttribute(xRoot, "RequiredFieldBorderColor", RequiredFieldBorderColor);
            AsyncValidation = GetAttribute(xRoot, "AsyncValidation", AsyncValidation);
            AsyncLoadCompleted = GetAttribute(xRoot, "AsyncLoadCompleted", AsyncLoadCompleted);
            AsyncSaveCompleted = GetAttribute(xRoot, "AsyncSaveCompleted", AsyncSaveCompleted);
            AsyncDeleteCompleted = GetAttribute(xRoot, "AsyncDeleteCompleted", AsyncDeleteCompleted);
            // FontSize is read by hand because it is a double. A present but unreadable value
            // makes TryParse set it to 0 instead of keeping the current size, unlike the int
            // attributes.
            double vParFontSize = FontSize;
            if (xRoot.Attribute("FontSize") != null)
                double.TryParse(xRoot.Attribute("FontSize").Value,
                System.Globalization.NumberStyles.Number, Utils.CI_US, out vParFontSize);
            FontSize = vParFontSize;
            FontFamily = GetAttribute(xRoot, "FontFamily", FontFamily);
            HelpPage = GetAttribute(xRoot, "HelpPage", HelpPage);
            PrintControls = GetAttribute(xRoot, "PrintControls", PrintControls);
            PrintHeaders = GetAttribute(xRoot, "PrintHeaders", PrintHeaders);
            PrintTemplate = GetAttribute(xRoot, "PrintTemplate", PrintTemplate);
            PrintCaption = GetAttribute(xRoot, "PrintCaption", PrintCaption);

            // A present but empty element sets the script to an empty string; only an absent
            // element keeps the current value.
            Includes = GetElement(xRoot, "Includes", Includes);
            ValidateScript = GetElement(xRoot, "ValidateScript", ValidateScript);
            LoadCompletedScript = GetElement(xRoot, "LoadCompletedScript", LoadCompletedScript);
            SaveCompletedScript = GetElement(xRoot, "SaveCompletedScript", SaveCompletedScript);
            DeleteCompletedScript = GetElement(xRoot, "DeleteCompletedScript", DeleteCompletedScript);
            CancelScript = GetElement(xRoot, "CancelScript", CancelScript);
            FormDesignLoadedScript = GetElement(xRoot, "FormDesignLoadedScript", FormDesignLoadedScript);

            // Lists are appended to and not cleared, so on a template that already holds tabs the
            // loaded ones come after them.
            foreach (XElement xTabs in xRoot.Elements("Tabs"))
            {
                foreach (XElement xTab in xTabs.Elements("Tab"))
                {
                    FormTab uTab = new FormTab();
                    uTab.ID = GetAttribute(xTab, "ID", uTab.ID);
                    uTab.Header = GetAttribute(xTab, "Header", uTab.Header);
                    uTab.LazyLoading = GetAttribute(xTab, "LazyLoading", false);
                    // HTMLTemplate falls back to null rather than to a current value, because the
                    // tab is new.
                    uTab.HTMLTemplate = GetElement(xTab, "HTMLTemplate", null);
                    // Only TS children become tab sections; other child elements of a tab are
                    // ignored here.
                    foreach (XElement xTabSection in xTab.Elements("TS"))
                    {
                        TabSection uTabSection = new TabSection();
                        uTabSection.Deserialize(xTabSection);
                        uTab.TabSections.Add(uTabSection);
                    }
                    Tabs.Add(uTab);
                }
            }

            // A section whose tab is missing or unknown goes to the first tab.
            foreach (XElement xSections in xRoot.Elements("Sections"))
            {
                foreach (XElement xSection in xSections.Elements("Section"))
                {
                    FormSection uSection = new FormSection();
                    uSection.Deserialize(xSection);
                    // All tabs are read before any section, so the lookup sees every tab.
                    FormTab tParentTab = string.IsNullOrEmpty(uSection.TabID) ? null : GetTabById(uSection.TabID);
                    if (tParentTab == null && Tabs.Count > 0)
                    {
                        tParentTab = Tabs[0];
                    }
                    uSection.ParentTab = tParentTab;
                    // When there are no tabs at all, the section keeps a null ParentTab and lives
                    // only in the flat Sections list.
                    if (tParentTab != null)
                    {
                        tParentTab.Sections.Add(uSection);
                    }
                    Sections.Add(uSection);
                }
            }

            // Controls are loaded after sections so that GetSectionById can find them.
            foreach (XElement xControls in xRoot.Elements("Controls"))
            {
                foreach (XElement xControl in xControls.Elements("Control"))
                {
                    FormControl iControl = new FormControl();
                    // ParentTemplate is set before the control reads its XML, so the template is
                    // already reachable from the control while it deserializes.
                    iControl.ParentTemplate = this;
                    iControl.Deserialize(xControl);
                    // An empty Section marks a hidden control, kept only in Controls, with no
                    // parent section or tab.
                    if (!string.IsNullOrEmpty(iControl.Section))
                    {
                        FormSection iSection = GetSectionById(iControl.Section);
                        if (iSection == null && Sections.Count > 0)
                        {
                            // A control naming an unknown section moves to the first section.
                            iSection = Sections[0];
                            // The Section id is rewritten as well, so the next Serialize stores
                            // the control under the section it was moved to.
                            iControl.Section = iSection.ID;
                        }
                        // When there are no sections at all, the control keeps the unknown id and
                        // gets no parent.
                        if (iSection != null)
                        {
                            iControl.ParentSection = iSection;
                            // The tab is taken from the section, so the control's tab is its
                            // section's tab, which may be null.
                            iControl.ParentTab = iSection.ParentTab;
                            iSection.Controls.Add(iControl);
                        }
                    }
                    if (MossList != null)
                    {
                        iControl.BindToListProperty(MossList);
                    }
                    Controls.Add(iControl);
                }
            }

            // Only the first ListQueries, WebServiceCalls and SQLQueries elements are read, while
            // every Tabs, Sections and Controls element is.
            XElement xListQueries = xRoot.Element("ListQueries");
            if (xListQueries != null)
            {
                foreach (XElement xL in xListQueries.Elements("ListQuery"))
                {
                    ListQueries.Add(new ListQuery(xL));
                }
            }
            XElement xWSCs = xRoot.Element("WebServiceCalls");
            if (xWSCs != null)
            {
                foreach (XElement xL in xWSCs.Elements("WebServiceCall"))
                {
                    WebServiceCalls.Add(new WebServiceCall(xL));
                }
            }
            XElement xSQLQs = xRoot.Element("SQLQueries");
            if (xSQLQs != null)
            {
                foreach (XElement xL in xSQLQs.Elements("SQLQuery"))
                {
                    SQLQueries.Add(new SQLQuery(xL));
                }
            }

            // Icons and Translations merge by key into the current lists, so existing entries are
            // updated rather than duplicated.
            ReadValues(xRoot, "Icons", Icons);
            ReadValues(xRoot, "Translations", Translations);
        }

        private static string GetAttribute(XElement x, string name, string defaultValue)
        {
            return x.Attribute(name) != null ? x.Attribute(name).Value : defaultValue;
        }

        /// <summary>
        /// Only the exact text "True", the form Serialize writes, gives true.
        /// </summary>
        private static bool GetAttribute(XElement x, string name, bool defaultValue)
        {
            return x.Attribute(name) != null ? x.Attribute(name).Value == "True" : defaultValue;
        }

        /// <summary>
        /// Text that is not an integer keeps the default, so an unreadable Height leaves the
        /// current value, 450 on a new template.
        /// </summary>
        private static int GetAttribute(XElement x, string name, int defaultValue)
        {
            int value;
            if (x.Attribute(name) != null && int.TryParse(x.Attribute(name).Value, out value))
            {
                return value;
            }
            return defaultValue;
        }

        private static string GetElement(XElement x, string name, string defaultValue)
        {
            // Value is the element's whole text with XML entities decoded.
            return x.Element(name) != null ? x.Element(name).Value : defaultValue;
        }

        /// <summary>
        /// A repeated key overwrites the earlier value; a missing Value becomes an empty string.
        /// </summary>
        private static void ReadValues(XElement xRoot, string name, List<ListItemValue> values)
        {
            XElement xValues = xRoot.Element(name);
            if (xValues == null)
            {
                return;
            }
            // Child elements without a Key attribute are skipped.
            foreach (var item in xValues.Elements())
            {
                if (item.Attribute("Key") != null)
                {
                    string stKey = item.Attribute("Key").Value;
                    string stVal = GetAttribute(item, "Value", "");
                    // Keys are matched exactly, case included, so 'Save' and 'save' are two
                    // entries.
                    ListItemValue iValue = values.FirstOrDefault(a => a.Name == stKey);
                    if (iValue != null)
                    {
                        iValue.Value = stVal;
                    }
                    else
                    {
                        values.Add(new ListItemValue(stKey, stVal));
                    }
                }
            }
        }

        public FormTab GetTabById(string tabId)
        {
            // Both sides are lowercased with the US culture, so 'Tab1' finds 'TAB1', and the first
            // match wins if IDs repeat; Deserialize calls this only with a non-empty id.
            return Tabs.FirstOrDefault(t => t.ID.ToLower(Utils.CI_US) == tabId.ToLower(Utils.CI_US));
        }

        public FormSection GetSectionById(string sectionId)
        {
            // Matches the same way as GetTabById, but over the flat Sections list, so a section in
            // any tab can be found.
            return Sections.FirstOrDefault(s => s.ID.ToLower(Utils.CI_US) == sectionId.ToLower(Utils.CI_US));
        }
    }
}
