/*
 * Holds the settings of one web service call, such as the URL, method name, namespace, XPath
 * query, parameters, headers, attribute selection, stored credentials name and raw XML, and raises
 * PropertyChanged when most of its scalar properties are set. The list properties are kept as
 * objects but also round-trip through delimited strings: parameters and headers become
 * "name;value" pairs joined by "|", and attributes and their display headers go through Utils
 * helpers. Serialize writes one XML element, and the XElement constructor reads the same attribute
 * names back. GetItems parses a response document, selects elements with the stored-style XPath,
 * and turns each matched element into a ListItem keyed by attribute name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Collections;
using System.Xml.Linq;
using System.Xml.XPath;
using System.ComponentModel;
using System.Web.Script.Serialization;

namespace BELRELIO.PowerWebForms
{
    public class WebServiceCall : INotifyPropertyChanged
    {
        private string _Name;
        private string _StoredCredentials;
        private string _ContextUrl;
        private string _Url;
        private string _MethodName;
        private string _XmlNs;
        private string _XPathQuery;
        /// <summary>
        /// Prefix for generated names; DefaultName appends a 1-based index to it.
        /// </summary>
        const string _DefaultName = "WebService";
        private string _XML;
        List<ListItemValue> _Parameters;

        List<ListItemValue> _Headers;
        private List<string> _Attributes;

        private List<string> _AttributeHeaders;

        public string Name
        {
            get { return _Name; }
            set
            {
                _Name = value;
                OnPropertyChanged(nameof(Name));
            }
        }
        public string StoredCredentials
        {
            get { return _StoredCredentials; }
            set
            {
                _StoredCredentials = value;
                OnPropertyChanged(nameof(StoredCredentials));
            }
        }
        public string ContextUrl
        {
            get { return _ContextUrl; }
            set
            {
                _ContextUrl = value;
                OnPropertyChanged(nameof(ContextUrl));
            }
        }
        public string Url
        {
            get { return _Url; }
            set
            {
                _Url = value;
                OnPropertyChanged(nameof(Url));
            }
        }
        public string MethodName
        {
            get { return _MethodName; }
            set
            {
                _MethodName = value;
                OnPropertyChanged(nameof(MethodName));
            }
        }

        public string XmlNs
        {
            get { return _XmlNs; }
            set
            {
                _XmlNs = value;
                OnPropertyChanged(nameof(XmlNs));
            }
        }
        public string XPathQuery
        {
            get { return _XPathQuery; }
            set
            {
                _XPathQuery = value;
                OnPropertyChanged(nameof(XPathQuery));
            }
        }

        /// <summary>
        /// Excluded from both JSON and XmlSerializer output; nothing in this class sets or reads
        /// it.
        /// </summary>
        [ScriptIgnore]
        [System.Xml.Serialization.XmlIgnore]
        public bool IsDirty { get; set; }

        /// <summary>
        /// Defaults to true, so a serialized element without a HandleNamespaces attribute still
        /// resolves document prefixes in GetItems.
        /// </summary>
        private bool _HandleNamespaces = true;
        public bool HandleNamespaces
        {
            get { return _HandleNamespaces; }

            set
            {
                _HandleNamespaces = value;
                OnPropertyChanged(nameof(HandleNamespaces));
            }
        }

        public string XML
        {
            get { return _XML; }
            set
            {
                _XML = value;
                OnPropertyChanged(nameof(XML));
            }
        }
        /// <summary>
        /// The list is created lazily, so callers never see null; assigning the list directly does
        /// not raise PropertyChanged, unlike ParametersAsString.
        /// </summary>
        public List<ListItemValue> Parameters
        {
            get
            {
                if (_Parameters == null)
                {
                    _Parameters = new List<ListItemValue>();
                }
                return _Parameters;
            }
            set { _Parameters = value; }
        }
        public List<ListItemValue> Headers
        {
            get
            {
                if (_Headers == null)
                {
                    _Headers = new List<ListItemValue>();
                }
                return _Headers;
            }
            set { _Headers = value; }
        }


        /// <summary>
        /// Names of the XML attributes or child elements that GetItems copies into each ListItem;
        /// the positions match AttributeHeaders.
        /// </summary>
        public List<string> Attributes
        {
            get
            {
                if (_Attributes == null)
                {
                    _Attributes = new List<string>();
                }
                return _Attributes;
            }
            set { _Attributes = value; }
        }

        /// <summary>
        /// Display headers matched to Attributes by position; an empty entry means "use the
        /// attribute name as header".
        /// </summary>
        public List<string> AttributeHeaders
        {
            get
            {
                if (_AttributeHeaders == null)
                {
                    _AttributeHeaders = new List<string>();
                }
                return _AttributeHeaders;
            }
            set { _AttributeHeaders = value; }
        }


        [ScriptIgnore]
        [System.Xml.Serialization.XmlIgnore]
        public string AttributesAsString
        {
            get
            {
                return Utils.BuildStringFromList(Attributes);
            }
            // Clear before AddRange replaces the list in place, so code holding the Attributes
            // reference sees the new contents.
            set
            {
                Attributes.Clear();
                Attributes.AddRange(Utils.BuildStringList(value));
            }
        }

        [ScriptIgnore]
        [System.Xml.Serialization.XmlIgnore]
        public string AttributeHeadersAsString
        {
            get
            {
                return Utils.BuildStringFromList(AttributeHeaders);
            }
            set
            {
                AttributeHeaders.Clear();
                AttributeHeaders.AddRange(Utils.BuildStringList(value));
            }
        }

        /// <summary>
        /// Pairs each attribute name with the header at the same position. The code splits the
        /// joined strings on ';'. For example, names "id;name" and headers ";Title" give id/id and
        /// name/Title, because an empty header keeps the name. Extra headers beyond the name count
        /// are ignored. Entries where both name and header are empty are dropped, so empty settings
        /// yield an empty list. An entry with an empty name but a header survives.
        /// </summary>
        IEnumerable<WebServiceCallAttribute> GetAttributesFromStrings()
        {
            string attrsSemis = AttributesAsString;
            if (attrsSemis == null)
            {
                attrsSemis = string.Empty;
            }
            string attrsSemiHeaders = AttributeHeadersAsString ?? string.Empty;
            // ToArray materializes the objects so that the header overrides below change the same
            // instances that are returned.
            var atts = (from attr in attrsSemis.Split(';')
                        select new WebServiceCallAttribute
                        {
                            Name = attr.Trim(),
                            Header = attr.Trim()
                        }).ToArray();
            var headers = (from header in attrsSemiHeaders.Split(';')
                           select header.Trim()).ToArray();
            for (int i = 0; (i < headers.Length) && (i < atts.Length); i++)
            {
                if (headers[i].Length > 0)
                {
                    atts[i].Header = headers[i];
                }
            }

            // An empty string splits into one empty entry; this filter removes it, so an
            // unconfigured call returns zero attributes and GetItems falls back to discovery.
            return atts.Where(x => (x.Name.Length > 0) || (x.Header.Length > 0)).ToList();
        }


        /// <summary>
        /// Flattens Parameters to "name;value" pairs joined by "|". For example, a=1 and b=2 give
        /// "a;1|b;2", and an empty list gives "".
        /// </summary>
        [ScriptIgnore]
        public string ParametersAsString
        {

            get
            {
                StringBuilder sParams = new StringBuilder();
                int count = 0;
                foreach (var param in Parameters)
                {
                    count++;
                    if (count > 1)
                    {
                        sParams.Append("|");
                    }
                    sParams.Append(param.Name + ";" + param.Value);
                }
                return sParams.ToString();
            }
            // Rebuilds Parameters from the flat form. Blank pairs are skipped, and a pair is kept
            // only if it splits into exactly two parts, so "a" or "a;b;c" is silently dropped.
            // Names or values containing ';' or '|' therefore do not survive a round trip.
            set
            {
                Parameters.Clear();
                string vvalue = value ?? "";
                if (!string.IsNullOrEmpty(vvalue))
                {
                    string[] pairs = vvalue.Split("|".ToCharArray());
                    foreach (string pair in pairs)
                    {
                        if (pair.Trim() != "")
                        {
                            string[] param = pair.Split(";".ToCharArray());
                            if (param.Length == 2)
                            {
                                Parameters.Add(new ListItemValue(param[0], param[1]));
                            }
                        }
                    }
                }
                OnPropertyChanged(nameof(ParametersAsString));
            }
        }

        /// <summary>
        /// Same "name;value|name;value" format and parsing rules as ParametersAsString, applied to
        /// Headers.
        /// </summary>
        [ScriptIgnore]
        public string HeadersAsString
        {

            get
            {
                StringBuilder sParams = new StringBuilder();
                int count = 0;
                foreach (var head in Headers)
                {
                    count++;
                    if (count > 1)
                    {
                        sParams.Append("|");
                    }
                    sParams.Append(head.Name + ";" + head.Value);
                }
                return sParams.ToString();
            }
            set
            {
                Headers.Clear();
                string vvalue = value ?? "";
                if (!string.IsNullOrEmpty(vvalue))
                {
                    string[] pairs = vvalue.Split("|".ToCharArray());
                    foreach (string pair in pairs)
                    {
                        if (pair.Trim() != "")
                        {
                            string[] param = pair.Split(";".ToCharArray());
                            if (param.Length == 2)
                            {
                                Headers.Add(new ListItemValue(param[0], param[1]));
                            }
                        }
                    }
                }
                OnPropertyChanged(nameof(HeadersAsString));
            }
        }

        /// <summary>
        /// Gets the name WebService1 without checking other calls; use the overload below to avoid
        /// duplicates.
        /// </summary>
        public WebServiceCall()
        {
            Name = DefaultName(1);
        }

        /// <summary>
        /// Picks the lowest free index. For example, with WebService1 and WebService2 already
        /// present, i stops at 3 and the name becomes WebService3. Each existing item needs a
        /// non-null Name for the Equals check.
        /// </summary>
        public WebServiceCall(IEnumerable<WebServiceCall> existingItems)
        {
            int i = 1;
            while (existingItems.Any(x => x.Name.Equals(DefaultName(i))))
            {
                i++;
            }
            Name = DefaultName(i);
        }
        /// <summary>
        /// Reads the element produced by Serialize. Each property is set only if its attribute
        /// exists, so missing attributes leave defaults: Name stays null, and HandleNamespaces
        /// stays true.
        /// </summary>
        public WebServiceCall(XElement ws)
        {
            if (ws.Attribute("Name") != null)
            {
                Name = ws.Attribute("Name").Value ?? "";
            }
            if (ws.Attribute("StoredCredentials") != null)
            {
                StoredCredentials = ws.Attribute("StoredCredentials").Value ?? "";
            }
            if (ws.Attribute("Url") != null)
            {
                Url = ws.Attribute("Url").Value ?? "";
            }
            if (ws.Attribute("MethodName") != null)
            {
                MethodName = ws.Attribute("MethodName").Value ?? "";
            }
            if (ws.Attribute("Xmlns") != null)
            {
                XmlNs = ws.Attribute("Xmlns").Value ?? "";
            }
            if (ws.Attribute("XPathQuery") != null)
            {
                XPathQuery = ws.Attribute("XPathQuery").Value ?? "";
            }
            // The string setters replace the list contents, so these four lines fully define the
            // attribute, header, parameter and header-pair lists from the stored text.
            if (ws.Attribute("Attributes") != null)
            {
                AttributesAsString = ws.Attribute("Attributes").Value ?? "";
            }
            if (ws.Attribute("AttributeHeaders") != null)
            {
                AttributeHeadersAsString = ws.Attribute("AttributeHeaders").Value ?? "";
            }
            if (ws.Attribute("Parameters") != null)
            {
                ParametersAsString = ws.Attribute("Parameters").Value ?? "";
            }
            if (ws.Attribute("Headers") != null)
            {
                HeadersAsString = ws.Attribute("Headers").Value ?? "";
            }
            if (ws.Attribute("HandleNamespaces") != null)
            {
                // Case-insensitive match against "true", which accepts the "True" that Serialize
                // writes; any other text sets false.
                HandleNamespaces = ws.Attribute("HandleNamespaces").Value.ToLower(Utils.CI_US) == "true";
            }
            // XML is reset to "" first, so a missing XML child yields an empty string rather than
            // null.
            XML = "";
            var xml = ws.Element("XML");
            if (xml != null)
            {
                XML = xml.Value;
            }
        }

        /// <summary>
        /// Builds the element by string concatenation, passing every text value through
        /// Utils.ClearXml. String properties and lists are written only when non-empty, while
        /// HandleNamespaces is always written. The attribute names here must match those read in
        /// the XElement constructor, for example "Xmlns" for XmlNs.
        /// </summary>
        public string Serialize()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("<WebServiceCall ");
            if (!string.IsNullOrEmpty(Name))
            {
                sb.Append("Name=\"" + Utils.ClearXml(Name) + "\" ");
            }
            if (!string.IsNullOrEmpty(StoredCredentials))
            {
                sb.Append("StoredCredentials=\"" + Utils.ClearXml(StoredCredentials) + "\" ");
            }
            if (!string.IsNullOrEmpty(Url))
            {
                sb.Append("Url=\"" + Utils.ClearXml(Url) + "\" ");
            }
            if (!string.IsNullOrEmpty(XmlNs))
            {
                sb.Append("Xmlns=\"" + Utils.ClearXml(XmlNs) + "\" ");
            }
            if (!string.IsNullOrEmpty(MethodName))
            {
                sb.Append("MethodName=\"" + Utils.ClearXml(MethodName) + "\" ");
            }
            if (!string.IsNullOrEmpty(XPathQuery))
            {
                sb.Append("XPathQuery=\"" + Utils.ClearXml(XPathQuery) + "\" ");
            }
            // AttributesAsString is read without a null check, so this relies on
            // Utils.BuildStringFromList returning a non-null string for the lazily created list.
            if (AttributesAsString.Length > 0)
            {
                sb.Append("Attributes=\"" + Utils.ClearXml(AttributesAsString) + "\" ");
            }
            if (AttributeHeadersAsString.Length > 0)
            {
                sb.Append("AttributeHeaders=\"" + Utils.ClearXml(AttributeHeadersAsString) + "\" ");
            }
            if (Parameters.Count > 0)
            {
                sb.Append("Parameters=\"" + Utils.ClearXml(ParametersAsString) + "\" ");
            }
            if (Headers.Count > 0)
            {
                sb.Append("Headers=\"" + Utils.ClearXml(HeadersAsString ) + "\" ");
            }
            sb.Append("HandleNamespaces=\"" + (HandleNamespaces ? "True" : "False") + "\" ");
            sb.Append(">\n");
            if (!string.IsNullOrEmpty(XML))
            {
                sb.Append("<XML>");
                sb.Append(Utils.ClearXml(XML));
                sb.Append("</XML>\n");
            }
            sb.Append("</WebServiceCall>");
            return sb.ToString();
        }
        /// <summary>
        /// Copies the settings through the same string forms used for serialization, so the clone
        /// gets its own list instances. Name is not assigned here, so the clone keeps the
        /// WebService1 given by the parameterless constructor.
        /// </summary>
        public WebServiceCall Clone()
        {
            WebServiceCall wsCall = new WebServiceCall();
            // Parameters are copied item by item into new ListItemValue objects, so editing a
            // clone's parameter does not touch the original.
            foreach (ListItemValue param in this.Parameters)
            {
                wsCall.Parameters.Add(new ListItemValue(param.Name, param.Value));
            }
            wsCall.AttributesAsString = AttributesAsString;
            wsCall.AttributeHeadersAsString = AttributeHeadersAsString;
            wsCall.HeadersAsString = HeadersAsString;
            wsCall.MethodName = MethodName;
            wsCall.Url = Url;
            wsCall.XmlNs = XmlNs;
            wsCall.XPathQuery = XPathQuery;
            wsCall.HandleNamespaces = HandleNamespaces;
            wsCall.XML = XML;
            wsCall.StoredCredentials = StoredCredentials;

            return wsCall;
        }

        /// <summary>
        /// For example, index 3 gives "WebService3".
        /// </summary>
        private static string DefaultName(int index)
        {
            return string.Format("{0}{1}", _DefaultName, index);
        }

        /// <summary>
        /// XDocument.Parse runs outside the try, so malformed input throws to the caller. Any
        /// failure during XPath selection or extraction is swallowed, and the items built so far
        /// are returned.
        /// </summary>
        public List<ListItem> GetItems(string xmlDoc, string xpath)
        {
            var items = new List<ListItem>();
            var xDoc = XDocument.Parse(xmlDoc);
            var xNamespace = xDoc.Root.Name.Namespace;
            var attrs = GetAttributesFromStrings();
            // With no configured attributes, the first matched element's attributes define the
            // columns for every item.
            bool getAttrs = attrs.Count() == 0;

            try
            {
                // Collects every namespace declaration in the document, so the XPath can use the
                // document's own prefixes. For example, with xmlns:s declared, "//s:Item"
                // resolves.
                var namespaceManager = new XmlNamespaceManager(new NameTable());
                if (HandleNamespaces)
                {
                    var xitems = xDoc.CreateNavigator().Select("//namespace::*");
                    while (xitems.MoveNext())
                    {
                        namespaceManager.AddNamespace(xitems.Current.Name, xitems.Current.Value);
                    }
                }

                IEnumerable<XElement> xitems1;
                if (HandleNamespaces)
                {
                    xitems1 = xDoc.Root.XPathSelectElements(xpath, namespaceManager);
                }
                else
                {
                    xitems1 = xDoc.Root.XPathSelectElements(xpath);
                }

                // Each matched element produces exactly one ListItem, even if none of its values
                // are found.
                foreach (XElement item in xitems1)
                {
                    if (item != null)
                    {
                        if (getAttrs)
                        {
                            // Discovery uses local names, dropping namespaces, and runs only once,
                            // so later elements with other attributes still use the first
                            // element's set.
                            attrs = (from attribute in item.Attributes()
                                     select new WebServiceCallAttribute
                                     {
                                         Name = attribute.Name.LocalName,
                                         Header = attribute.Name.LocalName
                                     }
                                    ).ToList();
                            getAttrs = false;
                        }
                        ListItem li = new ListItem();
                        items.Add(li);
                        foreach (var attr in attrs)
                        {
                            if (attr.Name.Length > 0)
                            {
                                // The name is looked up as an unqualified attribute first. If that
                                // fails, it falls back to the first direct child element with that
                                // local name, whatever its namespace. A value missing from both
                                // leaves that key unset on the ListItem.
                                if (item.Attribute(attr.Name) != null)
                                {
                                    li.SetValue(attr.Name, item.Attribute(attr.Name).Value);
                                }
                                else
                                {
                                    var subItem = FindSubElement(item, attr.Name);
                                    if (subItem != null)
                                    {
                                        li.SetValue(attr.Name, subItem.Value);
                                    }
                                }
                            }
                            else
                            {
                                // Reached only for entries with a header but an empty name, as
                                // kept by GetAttributesFromStrings.
                                li.SetValue("_empty", "");
                            }
                        }
                    }
                }

            }
            catch
            {
            }
            return items;

        }

        /// <summary>
        /// Searches direct children only, not deeper descendants, and returns the first match by
        /// local name or null.
        /// </summary>
        private XElement FindSubElement(XElement root, string localName)
        {
            foreach (XElement child in root.Elements())
            {
                if (child.Name.LocalName == localName)
                {
                    return child;
                }
            }
            return null;
        }

        /// <summary>
        /// Only the scalar property setters and the two pair-string setters call this; the list
        /// setters and IsDirty do not notify.
        /// </summary>
        private void OnPropertyChanged(string propName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propName));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

    }
}
