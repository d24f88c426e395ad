/*
 * Holds a dashboard's definition (tabs, sections, controls, data queries, translations and display
 * settings) and converts it to and from a hand-built XML string. Serialize writes everything under
 * a List root, collecting sections from each tab's own list. Deserialize reads the same layout
 * back and rebuilds the links between the parts. Sections are attached to tabs by ID and controls
 * to sections by ID, so Deserialize must load tabs, then sections, then controls, in that order;
 * GetTabById and GetSectionById serve those steps. Collection getters create their lists on first
 * read, so they never return null.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Serialization;

using System.Xml.Linq;
using System.Web.Script.Serialization;
using System.Web;
 
namespace BELRELIO.PowerWebForms
{
    public class Dashboard 
    {
        /// <summary>
        /// Empty until UID is first read. UID then fills it with a new GUID with hyphens removed
        /// (32 hex characters) and returns that same value on every later read. Serialize does not
        /// write it, so a deserialized dashboard gets a fresh one.
        /// </summary>
        private string _UID = "";

        /// <summary>
        /// Unique identifier
        /// </summary>
        public string UID
		{			
			get 
            {
                if (string.IsNullOrEmpty(_UID))
                {
                    _UID = Guid.NewGuid().ToString().Replace("-", "");
                }
                return _UID;
			}
		}

        /// <summary>
        /// Customization ID to run, even if they have the same type
        /// </summary>
        public string CustomizationID { get; set; }

        /// <summary>
        /// Created on first read. Deserialize appends to this list rather than replacing it, so
        /// loading into a dashboard that already has tabs keeps the old ones ahead of the new, and
        /// Tabs[0] stays the old first tab.
        /// </summary>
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
        private List<FormSection> _Sections;
        /// <summary>
        /// Flat index of sections used by GetSectionById; within this class only Deserialize fills
        /// it. Serialize ignores it and writes sections from each tab's own list instead. The
        /// attributes keep it out of JavaScriptSerializer and XmlSerializer output.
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
        private List<WebServiceCall> _WebServiceCalls;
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
        /// <summary>
        /// Written inside an Includes element only when non-empty. Deserialize leaves the current
        /// value untouched when that element is missing.
        /// </summary>
        public string Includes { get; set; }

        private int _Height = 0;
        /// <summary>
        /// Height of the dashboard
        /// </summary>
        public int Height
        {
            get
            {
                return _Height;
            }
            set
            {
                _Height = value;
            }
        }
        private int _Width = 0;
        /// <summary>
        /// Width of the dashboard
        /// </summary>
        public int Width
        {
            get
            {
                return _Width;
            }
            set
            {
                _Width = value;
            }
        }
        private bool _RTL = false;
        /// <summary>
        /// Is the Dashboard in RTL mode
        /// </summary>
        public bool RTL
        {
            get
            {
                return _RTL;
            }
            set
            {
                _RTL = value;
            }
        }
        private bool _AsyncLoadCompleted = false;
        /// <summary>
        /// when all controls are async, need to notify the dashboad loading completed event
        /// </summary>
        public bool AsyncLoadCompleted
        {
            get
            {
                return _AsyncLoadCompleted;
            }
            set
            {
                _AsyncLoadCompleted = value;
            }
        }
        /// <summary>
        /// Like Includes, written only when non-empty and kept as is by Deserialize when its
        /// element is absent.
        /// </summary>
        private string _LoadCompletedScript;
        public string LoadCompletedScript
        {
            get
            {
                return _LoadCompletedScript;
            }
            set
            {
                _LoadCompletedScript = value;
            }
        }
        /// <summary>
        /// The setter accepts null, in which case the getter creates a new empty list on the next
        /// read.
        /// </summary>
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
        /// <summary>
        /// Deserialize sets this to 11 when the FontSize attribute is absent, and to 0 when it is
        /// present but does not parse.
        /// </summary>
        private double _FontSize;
        /// <summary>
        /// Whole dashboard font size
        /// </summary>
        public double FontSize
        {
            get
            {
                return _FontSize;
            }
            set
            {
                _FontSize = value;
            }
        }
        private string _FontFamily = "";
        public string FontFamily
        {
            get
            {
                return _FontFamily;
            }
            set
            {
                _FontFamily = value;
            }
        }
        private List<FormControl> _Controls;
        /// <summary>
        /// List of controls on the page, the control can belong to a tab, and to a specified section, when the section is empty, it will be on the first section anyway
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
        /// <summary>
        /// Starts from Utils.ApplicationVersion. Serialize does not write it and Deserialize does
        /// not read it.
        /// </summary>
        private string _PFVersion = Utils.ApplicationVersion.ToString();
        /// <summary>
        /// PWF version 
        /// </summary>
        public string PFVersion
        {
            get
            {
                return _PFVersion;
            }
            set
            {
                _PFVersion = value;
            }
        }
        /// <summary>
        /// Write in string format
        /// </summary>
        /// <returns></returns>
        public string Serialize()
        {
            StringBuilder xRes = new StringBuilder();
            // Height and Width are formatted with the current culture. FontSize uses Utils.CI_US,
            // the same culture Deserialize parses it with, so the value round-trips. Booleans are
            // written as the exact strings True and False that Deserialize compares against.
            xRes.Append("<List Height=\"" + Height.ToString() + "\" "
                +" Width=\"" + Width.ToString() + "\" "
                
                + " RTL=\"" + (RTL ?"True" : "False") + "\" "

                + " AsyncLoadCompleted=\"" + (AsyncLoadCompleted ? "True" : "False") + "\" "

                + " FontSize=\"" + FontSize.ToString(Utils.CI_US) + "\" "
                + " FontFamily=\"" + Utils.ClearXml(FontFamily) + "\" "
                + " >\n");


            if (!string.IsNullOrEmpty(Includes))
            {
                xRes.Append("<Includes>");
                xRes.Append(Utils.ClearXml(Includes));
                xRes.Append("</Includes>");
            }

            if (!string.IsNullOrEmpty(LoadCompletedScript))
            {
                xRes.Append("<LoadCompletedScript>");
                xRes.Append(Utils.ClearXml(LoadCompletedScript));
                xRes.Append("</LoadCompletedScript>");
            }


            // Sections are gathered into a separate buffer while tabs are written. Tab elements
            // hold only their HTML template and sections go in a sibling Sections element, linked to their tab
            // through ParentTab.
            StringBuilder xSections = new StringBuilder();
            xRes.Append("  <Tabs>\n");
            foreach (FormTab tab in Tabs)
            {
                xRes.Append("<Tab ");
                if (!string.IsNullOrEmpty(tab.Header))
                    xRes.Append("Header=\"" + Utils.ClearXml(tab.Header) + "\" ");
                if (!string.IsNullOrEmpty(tab.ID))
                    xRes.Append("ID=\"" + Utils.ClearXml(tab.ID) + "\" ");
                xRes.Append(" >\n");
                if (!string.IsNullOrEmpty(tab.HTMLTemplate))
                {
                    xRes.Append("<HTMLTemplate>");
                    xRes.Append(Utils.ClearXml(tab.HTMLTemplate));
                    xRes.Append("</HTMLTemplate>\n");
                }
                xRes.Append("</Tab>\n");

                foreach (FormSection item in tab.Sections)
                {
                    // Assigned just before the section serializes itself, so the ParentTab link is
                    // current at that moment, even for sections added to tab.Sections directly.
                    item.ParentTab = tab;
                    xSections.Append(item.Serialize());
                }
            }
            xRes.Append("  </Tabs>\n");

            xRes.Append("  <Sections>\n");
            xRes.Append(xSections.ToString());
            xRes.Append("  </Sections>\n");

            // Always written, even when empty, as one flat list; each control writes itself
            // through its own Serialize.
            xRes.Append("  <Controls>\n");
            for (int i = 0; i < Controls.Count; i++)
            {
                FormControl iControl = Controls[i];
                xRes.Append(iControl.Serialize());
            }
            xRes.Append("  </Controls>\n");

            // The three query lists get an element only when non-empty, whereas Controls and
            // Translations always get one.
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
            
            xRes.Append("<Translations>\n");
            foreach (ListItemValue lT in Translations)
            {
                // Each translation becomes a T element. Deserialize accepts any child element name
                // here, so only the Key and Value attributes matter.
                xRes.Append("<T Key=\"" + Utils.ClearXml(lT.Name) + "\" Value=\"" + Utils.ClearXml(lT.Value) 
                    + "\" />\n");
            }

            xRes.Append("</Translations>\n");
            
            xRes.Append("</List>");
            return xRes.ToString();
        }
        /// <summary>
        /// Reverse the serialization
        /// </summary>
        /// <param name="xml"></param>
        public void Deserialize(string xml)
        {
            // XDocument.Parse throws on malformed XML before any property changes. Lists are
            // appended to and never cleared. Scalar properties keep their old values where an
            // attribute is missing, except FontSize and FontFamily, which are always reset.
            XDocument xDoc = XDocument.Parse(xml);

            if (xDoc.Root.Attribute("Height")!=null)
            {
                string stHeight=xDoc.Root.Attribute("Height").Value ?? "";

                // A non-numeric, empty or out-of-range value throws inside Convert.ToInt32 and is
                // swallowed, leaving the previous Height; for example, Height="abc" keeps 0 on a
                // new dashboard.
                try
                {
                    Height = Convert.ToInt32(stHeight);
                }
                catch { }
            }

            if (xDoc.Root.Attribute("Width") != null)
            {
                string stWidth = xDoc.Root.Attribute("Width").Value ?? "";

                try
                {
                    Width = Convert.ToInt32(stWidth);
                }
                catch { }
            }

            if (xDoc.Root.Attribute("RTL") != null)
            {
                string stR = xDoc.Root.Attribute("RTL").Value ?? "";

                // The comparison is exact and case-sensitive: "True" gives true, while "true" or
                // "1" gives false.
                if (stR == "True")
                {
                    RTL = true;
                }
                else
                {
                    RTL = false;
                }

            }

            if (xDoc.Root.Attribute("AsyncLoadCompleted") != null)
            {
                string stR = xDoc.Root.Attribute("AsyncLoadCompleted").Value;

                if (stR == "True")
                {
                    AsyncLoadCompleted = true;
                }
                else
                {
                    AsyncLoadCompleted = false;
                }

            }


            // 11 applies only when the attribute is missing. If the attribute is present but
            // unparseable, TryParse writes 0 into vParFontSize, so FontSize becomes 0.
            double vParFontSize = 11;
            if(xDoc.Root.Attribute("FontSize")!=null)
                double.TryParse(xDoc.Root.Attribute("FontSize").Value,
                System.Globalization.NumberStyles.Number, Utils.CI_US, out vParFontSize);
            FontSize = vParFontSize;

            // Reset to empty first, so a missing attribute clears any earlier value.
            FontFamily = "";
            if (xDoc.Root.Attribute("FontFamily") != null)
                FontFamily = xDoc.Root.Attribute("FontFamily").Value;

            XElement xIncludes = xDoc.Root.Element("Includes");

            if (xIncludes != null)
            {
                Includes = xIncludes.Value;
            }


            XElement xLoadCompletedScript = xDoc.Root.Element("LoadCompletedScript");

            if (xLoadCompletedScript != null)
            {
                LoadCompletedScript = xLoadCompletedScript.Value;
            }

            // tabs
            foreach (XElement xTabs in xDoc.Root.Elements("Tabs"))
            {
                // Every Tabs wrapper is read, not just the first, and tabs keep document order, so
                // Tabs[0] below is the first Tab in the XML (or an earlier existing tab).
                foreach (XElement xTab in xTabs.Elements("Tab"))
                {
                    FormTab uTab = new FormTab();

                    if (xTab.Attribute("ID") != null)
                        uTab.ID = xTab.Attribute("ID").Value;
                    if (xTab.Attribute("Header") != null)
                        uTab.Header = xTab.Attribute("Header").Value;

                    XElement xHTMLTemplate = xTab.Element("HTMLTemplate");

                    if (xHTMLTemplate != null)
                    {
                        uTab.HTMLTemplate = xHTMLTemplate.Value;
                    }

                    Tabs.Add(uTab);
                }
            }

            // sections
            foreach (XElement xSections in xDoc.Root.Elements("Sections"))
            {
                foreach (XElement xSection in xSections.Elements("Section"))
                {
                    FormSection uSection = new FormSection();
                    uSection.Deserialize(xSection);
                    

                    // When present, Placeholder is assigned after FormSection.Deserialize has run,
                    // so this value is the one kept.
                    if (xSection.Attribute("Placeholder") != null)
                        uSection.Placeholder = xSection.Attribute("Placeholder").Value;

                    // A section whose TabID is empty or matches no tab (ignoring case) falls back
                    // to the first tab; with no tabs at all, Tabs[0] throws
                    // ArgumentOutOfRangeException. Either way the section goes into both the flat
                    // Sections index and the tab's own list.
                    if (!string.IsNullOrEmpty(uSection.TabID) && GetTabById(uSection.TabID)!=null)
                    {
                        FormTab tParentTab = GetTabById(uSection.TabID);
                        uSection.ParentTab = tParentTab;
                        Sections.Add(uSection);
                        tParentTab.Sections.Add(uSection);
                    }
                    else
                    {
                        FormTab tParentTab = Tabs[0];
                        uSection.ParentTab = tParentTab;
                        Sections.Add(uSection);
                        tParentTab.Sections.Add(uSection);

                    }
                }
            }


            foreach (XElement xControls in xDoc.Root.Elements("Controls"))
            {
                foreach (XElement xControl in xControls.Elements("Control"))
                {
                    FormControl iControl = new FormControl();
                    // Assigned before Deserialize so that ParentDashboard is already available
                    // during that call.
                    iControl.ParentDashboard = this;
                    iControl.Deserialize(xControl);
                    // A control with no Section is added to Controls only, with no ParentSection
                    // or ParentTab set. GetSectionById needs the sections loaded, which is why
                    // this loop follows the sections loop.
                    if (!string.IsNullOrEmpty(iControl.Section))
                    {
                        FormSection iSection = GetSectionById(iControl.Section);
                        if (iSection != null)
                        {
                            iControl.ParentSection = iSection;
                            iControl.ParentTab = iSection.ParentTab;
                            iSection.Controls.Add(iControl);
                        }
                        else
                        {
                            // For an unknown section ID, the control is moved to the first section
                            // of the first tab and its Section is cleared to empty. This needs at
                            // least one tab with at least one section, otherwise the indexing
                            // throws ArgumentOutOfRangeException.
                            FormTab iTab = Tabs[0];
                            iTab.Sections[0].Controls.Add(iControl);
                            iControl.ParentSection = iTab.Sections[0];
                            iControl.ParentTab = iTab;
                            iControl.Section = "";
                        }
                    }
                    Controls.Add(iControl);
                }
            }




            // Only the first ListQueries, WebServiceCalls and SQLQueries element is read, unlike
            // Tabs, Sections and Controls, where every wrapper is. Each entry is built by its
            // type's XElement constructor.
            XElement xListQueries = xDoc.Root.Element("ListQueries");
            if (xListQueries != null)
            {
                foreach (XElement xL in xListQueries.Elements("ListQuery"))
                {
                    ListQueries.Add(new ListQuery(xL));
                }
            }
            XElement xWSCs = xDoc.Root.Element("WebServiceCalls");
            if (xWSCs != null)
            {
                foreach (XElement xL in xWSCs.Elements("WebServiceCall"))
                {
                    WebServiceCalls.Add(new WebServiceCall(xL));
                }
            }
            XElement xSQLQs = xDoc.Root.Element("SQLQueries");
            if (xSQLQs != null)
            {
                foreach (XElement xL in xSQLQs.Elements("SQLQuery"))
                {
                    SQLQueries.Add(new SQLQuery(xL));
                }
            }

            XElement xTr=xDoc.Root.Element("Translations");
            if (xTr != null)
            {
                // Elements without a Key are skipped, and a missing Value becomes empty. A key
                // that matches an existing Name exactly (case-sensitive) overwrites its value, so
                // with duplicates the last one wins. Translations already present but absent from
                // the XML stay.
                foreach (var item in xTr.Elements())
                {
                    if (item.Attribute("Key") != null)
                    {
                        string stKey = item.Attribute("Key").Value;
                        string stVal = "";
                        if (item.Attribute("Value") != null)
                        {
                            stVal = item.Attribute("Value").Value;
                        }
                        ListItemValue iTransl = Translations.FirstOrDefault(a => a.Name == stKey);
                        if (iTransl != null)
                        {
                            iTransl.Value = stVal;
                        }
                        else
                        {
                            Translations.Add(new ListItemValue(stKey, stVal));
                        }
                    }
                }
            }



        }

        /// <summary>
        /// Linear search returning the first tab whose ID equals tabId ignoring case, by lowering
        /// both with Utils.CI_US; for example, "Main" finds a tab with ID "MAIN". Returns null when
        /// nothing matches. A null tabId throws NullReferenceException once there is a tab to
        /// compare against.
        /// </summary>
        public FormTab GetTabById(string tabId)
        {
            foreach (FormTab tTab in this.Tabs)
            {
                if (tTab.ID.ToLower(Utils.CI_US) == tabId.ToLower(Utils.CI_US))
                {
                    return tTab;
                }
            }
            return null;
        }
        /// <summary>
        /// Same case-insensitive search, but over the flat Sections index, so it finds only
        /// sections added there (such as by Deserialize); sections held only in a tab's own list
        /// are not found.
        /// </summary>
        public FormSection GetSectionById(string sectionId)
        {
            foreach (FormSection tSection in this.Sections)
            {
                if (tSection.ID.ToLower(Utils.CI_US) == sectionId.ToLower(Utils.CI_US))
                {
                    return tSection;
                }
            }
            return null;
        }
    }
}
