/*
 * Holds the settings of one web service call: its address, method, namespace, XPath query, XML
 * body, parameters, headers, and the result attributes to read with their display headers. The
 * scalar settings raise PropertyChanged when set; the list properties and the attribute string
 * setters do not. Parameters and headers are FieldValue lists that can also be read or written as
 * one string of "name;value" pairs joined by '|'. Attribute names and headers are string lists
 * that go through ';'-joined strings via Utils, and GetAttributesFromStrings pairs them by
 * position. New calls are named WebService1, WebService2 and so on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.ComponentModel;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// Single web service attribute that is used to call web service with
    /// </summary>
    public class WebServiceCallAttribute
    {
        /// <summary>
        /// The attribute name, trimmed from its entry in the ';'-joined names string.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// The same as Name unless a non-blank header stands at the same position in the headers
        /// string.
        /// </summary>
        public string Header { get; set; }
    }

    /// <summary>
    /// Setting Name, Url, XML or any other scalar setting raises PropertyChanged with that
    /// property's name, so listeners can track edits to the call.
    /// </summary>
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
        /// Prefix of generated names: DefaultName(3) gives "WebService3".
        /// </summary>
        const string _DefaultName = "WebService";
        private string _XML;
        /// <summary>
        /// Created on first read of Parameters; the setter may store null, and the next read
        /// replaces it with an empty list.
        /// </summary>
        List<FieldValue> _Parameters;

        List<FieldValue> _Headers;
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
        /// Starts out true, so a new call handles namespaces unless it is turned off.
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
        /// Assigning a new list here raises no PropertyChanged, unlike setting ParametersAsString.
        /// </summary>
        public List<FieldValue> Parameters
        {
            get
            {
                if (_Parameters == null)
                {
                    _Parameters = new List<FieldValue>();
                }
                return _Parameters;
            }
            set { _Parameters = value; }
        }
        public List<FieldValue> Headers
        {
            get
            {
                if (_Headers == null)
                {
                    _Headers = new List<FieldValue>();
                }
                return _Headers;
            }
            set { _Headers = value; }
        }


        /// <summary>
        /// Holds trimmed, non-blank names when filled through AttributesAsString, but the setter
        /// takes any list as given.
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


        /// <summary>
        /// The getter joins with ';' and no spaces. The setter trims each entry and drops blank
        /// ones, so " id ; ;title" is stored as id and title; null or "" leaves the list empty.
        /// </summary>
        public string AttributesAsString
        {
            get
            {
                return Lib.Utils.BuildStringFromList(Attributes);
            }
            set
            {
                // Clears and refills the existing list instead of replacing it, so a reference
                // taken earlier from Attributes sees the new entries.
                Attributes.Clear();
                Attributes.AddRange(Lib.Utils.BuildStringList(value));
            }
        }

        public string AttributeHeadersAsString
        {
            get
            {
                return Lib.Utils.BuildStringFromList(AttributeHeaders);
            }
            set
            {
                AttributeHeaders.Clear();
                AttributeHeaders.AddRange(Lib.Utils.BuildStringList(value));
            }
        }

        /// <summary>
        /// Splits the joined strings on ';' and pairs them by position; a name without a header
        /// keeps the name as its header. The stored lists hold no blank entries, so names "id;title"
        /// with headers "Caption" give id/Caption and title/title. Extra headers beyond the names
        /// are ignored.
        /// </summary>
        public IEnumerable<WebServiceCallAttribute> GetAttributesFromStrings()
        {
            string attrsSemis = AttributesAsString;
            if (attrsSemis == null)
            {
                attrsSemis = string.Empty;
            }
            string attrsSemiHeaders = AttributeHeadersAsString ?? string.Empty;
            // Splitting "" yields one empty entry; it is removed by the filter at the end.
            var atts = (from attr in attrsSemis.Split(';')
                        select new WebServiceCallAttribute
                        {
                            Name = attr.Trim(),
                            Header = attr.Trim()
                        }).ToArray();
            var headers = (from header in attrsSemiHeaders.Split(';')
                           select header.Trim()).ToArray();
            // Stops at the shorter array, so unmatched names keep their own name as header.
            for (int i = 0; (i < headers.Length) && (i < atts.Length); i++)
            {
                if (headers[i].Length > 0)
                {
                    atts[i].Header = headers[i];
                }
            }

            // An entry survives if it has a name or a header. With no names but headers "Caption",
            // the single empty name gets Header "Caption" and stays, with an empty Name.
            return atts.Where(x => (x.Name.Length > 0) || (x.Header.Length > 0)).ToList();
        }


        /// <summary>
        /// Written as "a;1|b;2", with no escaping of ';' or '|' inside names or values.
        /// </summary>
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
            set
            {
                // Clears first, so null or "" leaves no parameters.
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
                            // A pair without exactly one ';' is skipped. For example,
                            // "a;1|b|c;2;3" keeps only a/1, and names and values are not trimmed.
                            if (param.Length == 2)
                            {
                                Parameters.Add(new FieldValue(param[0], param[1]));
                            }
                        }
                    }
                }
                OnPropertyChanged(nameof(ParametersAsString));
            }
        }

        /// <summary>
        /// Same "name;value|name;value" form and parsing rules as ParametersAsString, applied to
        /// Headers.
        /// </summary>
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
                                Headers.Add(new FieldValue(param[0], param[1]));
                            }
                        }
                    }
                }
                OnPropertyChanged(nameof(HeadersAsString));
            }
        }

        /// <summary>
        /// Always WebService1, whatever other calls exist; use the other constructor to avoid
        /// clashes.
        /// </summary>
        public WebServiceCall()
        {
            Name = DefaultName(1);
        }

        /// <summary>
        /// Picks the lowest free index. With WebService1 and WebService3 existing, the loop tests 1
        /// (taken), then 2 (free), giving WebService2. Names are compared case-sensitively, and
        /// existingItems is enumerated again on each test.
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
        /// Parameters are copied into new FieldValue objects, so the copy does not share them.
        /// Name and ContextUrl are not copied, so the copy keeps the default name WebService1.
        /// </summary>
        public WebServiceCall Clone()
        {
            WebServiceCall wsCall = new WebServiceCall();
            foreach (FieldValue param in this.Parameters)
            {
                wsCall.Parameters.Add(new FieldValue(param.Name, param.Value));
            }
            // Attributes and headers are copied through their string forms, so the copy gets its
            // own lists. A header whose name or value contains ';' or '|' is not rebuilt the same
            // way.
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

        private static string DefaultName(int index)
        {
            return string.Format("{0}{1}", _DefaultName, index);
        }

        /// <summary>
        /// Raises nothing when no handler is attached.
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
