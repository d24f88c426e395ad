/*
 * Sends SOAP requests described by a call object over HTTP POST and turns the reply into JSON or
 * into a list of items, and also holds a small assembly record that is read from and written to
 * XML. Both public call methods on WebServiceRequest follow the same path: take the call's
 * ready-made XML or build an envelope from its method name, namespace and parameters, prune empty
 * elements, choose credentials, add headers, post the body and read the reply. Failures are caught
 * and returned in ErrorMessage rather than thrown. AssemblyDefinition parses Name and Filename
 * from an element, writes them back in Serialize, and can pick the first unused default name.
 */
namespace BELRELIO.PowerWebForms
{
    #region references
    using System;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Text;
    using System.Xml.Linq;
    using System.Collections;
    using System.Collections.Generic;

    using System.Data.SqlClient;

    using System.Xml.Serialization;
    using System.Net.NetworkInformation;


    using System.Reflection;

    using System.Security.Cryptography;

    #endregion

    #region WebServices
    /// <summary>
    /// Wraps one WebServiceCall, set only through the constructor, and executes it on demand; each
    /// call method opens a new HTTP request.
    /// </summary>
    public class WebServiceRequest
    {
        private WebServiceCall _Call = null;
        private FormTemplate FormTemplate;

        public WebServiceCall Call
        {

            get
            {
                return _Call;
            }
        }
        public WebServiceRequest(WebServiceCall call)
        {
            _Call = call;
        }

        /// <summary>
        /// Returns the raw response XML converted by JsonToXMLHelper.XmlStringToJSON; on any caught
        /// failure only ErrorMessage is filled and Result is left unset.
        /// </summary>
        public JsonSerializedResult CallWebServiceJson()
        {
            if (Call == null)
                return new JsonSerializedResult() { ErrorMessage = "No Web Service Call Defined" };
            // A non-empty Call.XML is sent instead of a generated envelope, though it still goes
            // through the empty-node pruning below.
            string raw = Call.XML;
            if (string.IsNullOrEmpty(Call.XML))
            {
                foreach (ListItemValue lv in Call.Parameters)
                {
                    var g = lv.Value;       // Retrieve Choice Function Call
                }
                // Each parameter becomes a child element named by lv.Name, with its value escaped
                // by SecurityElement.Escape; for example name "id" and value "a<b" give
                // <id>a&lt;b</id>.
                raw = "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
               "<soap:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\">" +
               "<soap:Body>" +
                   "<" + Call.MethodName + " xmlns=\"" + Call.XmlNs + "\">";
                foreach (ListItemValue lv in Call.Parameters)
                {
                    raw = raw + "<" + lv.Name + ">" + System.Security.SecurityElement.Escape(lv.Value) + "</" + lv.Name + ">";
                }
                raw = raw + "</" + Call.MethodName + ">" +
               "</soap:Body>" +
              "</soap:Envelope>";
            }
            try
            {
                //Remove empty nodes
                XDocument docx = XDocument.Parse(raw);
                // Parameters with an empty value become leaf elements with no text and no
                // attributes, so they are removed here and the service sees them as absent rather
                // than empty.
                RemoveEmptySubElements(docx.Root);
                // XDocument.ToString omits the XML declaration, so it is put back in front of the
                // serialized tree.
                raw = "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n" + docx.ToString();

                // Call.Url must be absolute; otherwise the Uri constructor throws and the general
                // catch returns its message.
                HttpWebRequest webRequest = (HttpWebRequest)HttpWebRequest.Create(new Uri(Call.Url, UriKind.Absolute));

                string sCreds = "";
                if (!string.IsNullOrEmpty(Call.StoredCredentials))
                {
                    // Stored credentials are turned into a string via Encryption.GetCredentials,
                    // keyed by ContextUrl; the code below reads it as semicolon-separated parts.
                    sCreds = Encryption.GetCredentials(Call.ContextUrl, Call.StoredCredentials);
                }

                if (string.IsNullOrEmpty(sCreds))
                {
                    webRequest.Credentials = webRequest.Credentials = CredentialCache.DefaultCredentials;
                }
                else
                {
                    // Empty entries are dropped before counting. "u;p;d" gives user u, password p
                    // and domain d, "u;p" gives an empty domain, and "u" alone falls back to
                    // default credentials. Because of RemoveEmptyEntries, "u;;d" yields only u and
                    // d, so d is used as the password.
                    string[] credArray = sCreds.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    if (credArray.Length >= 2)
                    {
                        string user = credArray[0];
                        string pass = credArray[1];
                        string domain = "";
                        if (credArray.Length > 2)
                        {
                            domain = credArray[2];
                        }
                        webRequest.Credentials = new NetworkCredential(user, pass, domain);
                    }
                    else
                    {
                        webRequest.Credentials = CredentialCache.DefaultCredentials;
                    }
                }
                webRequest.Method = "POST";
                webRequest.ContentType = "text/xml; charset=utf-8";
                // Custom headers are set by name and replace any earlier value for the same name;
                // an exception thrown here ends in the general catch.
                foreach (ListItemValue lv in Call.Headers)
                {
                    webRequest.Headers[lv.Name] = lv.Value;
                }


                // Only header names, not their values, are collected for the debug log.
                string hvals = "";
                if (webRequest.Headers != null && webRequest.Headers.Count > 0)
                {
                    foreach (string header in webRequest.Headers)
                    {
                        hvals += header + ";";
                    }
                }
                Utils.Debug("WebServiceRequest (json)::CallWebServiceJson Headers: " + hvals);


                // The writer must be closed, which flushes the body, before GetResponse is called,
                // or the request would be sent incomplete.
                StreamWriter requestWriter = new StreamWriter(webRequest.GetRequestStream());
                requestWriter.Write(raw);
                requestWriter.Close();

                // The reply is decoded as UTF-8 whatever charset the server declares; an HTTP
                // error status makes GetResponse throw, and that is reported through the general
                // catch.
                StreamReader responseReader = new StreamReader(webRequest.GetResponse().GetResponseStream(), Encoding.UTF8);
                string resultString = responseReader.ReadToEnd();

                responseReader.Close();

                return new JsonSerializedResult() { ErrorMessage = "", Result = JsonToXMLHelper.XmlStringToJSON(resultString) };
            }
            catch (System.Web.Services.Protocols.SoapException s)
            {
                // The fault detail XML is only logged; the caller receives just the exception
                // message.
                string detail = "";
                if (s.Detail != null)
                {
                    detail = s.Detail.InnerXml;
                }
                Utils.Debug("WebServiceRequest::CallWebServiceJson Error Calling web service: " + s.Message + " . Detail: " + detail);
                return new JsonSerializedResult() { ErrorMessage = s.Message };
            }
            catch (Exception ex)
            {
                Utils.Debug("WebServiceRequest::CallWebServiceJson Error Calling web service: " + ex.Message);
                return new JsonSerializedResult() { ErrorMessage = ex.Message };
            }

        }
        /// <summary>
        /// Same request path as CallWebServiceJson, but the reply is handed to Call.GetItems with
        /// Call.XPathQuery and the resulting items are returned as an array.
        /// </summary>
        public ListItemCollectionResult CallWebService()
        {
            if (Call == null)
                return new ListItemCollectionResult() { ErrorMessage = "No Web Service Call Defined" };
            string raw = Call.XML;
            if (string.IsNullOrEmpty(Call.XML))
            {
                foreach (ListItemValue lv in Call.Parameters)
                {
                    var g = lv.Value;       // Retrieve Choice Function Call
                }
                raw = "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
               "<soap:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\">" +
               "<soap:Body>" +
                   "<" + Call.MethodName + " xmlns=\"" + Call.XmlNs + "\">";
                foreach (ListItemValue lv in Call.Parameters)
                {
                    raw = raw + "<" + lv.Name + ">" + System.Security.SecurityElement.Escape(lv.Value) + "</" + lv.Name + ">";
                }
                raw = raw + "</" + Call.MethodName + ">" +
               "</soap:Body>" +
              "</soap:Envelope>";
            }
            try
            {
                //Remove empty nodes
                XDocument docx = XDocument.Parse(raw);
                RemoveEmptySubElements(docx.Root);
                raw = "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n" + docx.ToString();

                HttpWebRequest webRequest = (HttpWebRequest)HttpWebRequest.Create(new Uri(Call.Url, UriKind.Absolute));

                string sCreds = "";
                if (!string.IsNullOrEmpty(Call.StoredCredentials))
                {
                    sCreds = Encryption.GetCredentials(Call.ContextUrl, Call.StoredCredentials);
                }

                if (string.IsNullOrEmpty(sCreds))
                {
                    webRequest.Credentials = webRequest.Credentials = CredentialCache.DefaultCredentials;
                }
                else
                {
                    string[] credArray = sCreds.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    if (credArray.Length >= 2)
                    {
                        string user = credArray[0];
                        string pass = credArray[1];
                        string domain = "";
                        if (credArray.Length > 2)
                        {
                            domain = credArray[2];
                        }
                        webRequest.Credentials = new NetworkCredential(user, pass, domain);
                    }
                    else
                    {
                        webRequest.Credentials = CredentialCache.DefaultCredentials;
                    }
                }
                webRequest.Method = "POST";
                webRequest.ContentType = "text/xml; charset=utf-8";

                foreach (ListItemValue lv in Call.Headers)
                {
                    webRequest.Headers[lv.Name] = lv.Value;
                }

                string hvals = "";
                if (webRequest.Headers != null && webRequest.Headers.Count > 0)
                {
                    foreach (string header in webRequest.Headers)
                    {
                        hvals += header + ";";
                    }
                }
                Utils.Debug("WebServiceRequest::CallWebService Headers: " + hvals);


                StreamWriter requestWriter = new StreamWriter(webRequest.GetRequestStream());
                requestWriter.Write(raw);
                requestWriter.Close();

                StreamReader responseReader = new StreamReader(webRequest.GetResponse().GetResponseStream(), Encoding.UTF8);
                string resultString = responseReader.ReadToEnd();
                responseReader.Close();

                // An empty item list with an empty ErrorMessage means the call succeeded but the
                // query matched nothing.
                return new ListItemCollectionResult() { ErrorMessage = "", ListItems = Call.GetItems(resultString, Call.XPathQuery).ToArray() };
            }
            catch (System.Web.Services.Protocols.SoapException s)
            {
                string detail = "";
                if (s.Detail != null)
                {
                    detail = s.Detail.InnerXml;
                }
                Utils.Debug("WebServiceRequest::CallWebService Error Calling web service: " + s.Message + " . Detail: " + detail);
                return new ListItemCollectionResult() { ErrorMessage = s.Message };
            }
            catch (Exception ex)
            {
                Utils.Debug("WebServiceRequest::CallWebService Error Calling web service: " + ex.Message);
                return new ListItemCollectionResult() { ErrorMessage = ex.Message };
            }

        }
        /// <summary>
        /// Walks the tree depth first and removes leaf elements that have no attributes and no
        /// text; the document root is never removed because it has no parent. A parent whose
        /// children were all removed is kept, since its check happened before recursion:
        /// &lt;a&gt;&lt;b/&gt;&lt;/a&gt; becomes &lt;a /&gt;. Text made only of whitespace counts
        /// as non-empty and is kept.
        /// </summary>
        private void RemoveEmptySubElements(XElement root)
        {
            if (root.Elements().Count() > 0)
            {
                // The children are copied to a list and visited in reverse because removing
                // elements while enumerating the live Elements() sequence would disturb the
                // iteration.
                List<XElement> children = new List<XElement>();
                children.AddRange(root.Elements());
                for (int i = children.Count() - 1; i >= 0; i--)
                {
                    RemoveEmptySubElements(children[i]);
                }
            }
            else
            {
                if (root.Attributes().Count() == 0 && string.IsNullOrEmpty(root.Value))
                {
                    if (root.Parent != null)
                        root.Remove();
                }
            }
        }
    }
    #endregion


    #region AssemblyDefinition

    /// <summary>
    /// Describes an assembly by name and file, with an optional loaded Assembly instance and a
    /// Loaded flag that this class stores but never sets itself.
    /// </summary>
    public class AssemblyDefinition
    {
        private string _Name = null;
        private string _Filename = null;
        private const string _DefaultName = "Assembly";
        #region Properties
        public string Name
        {
            get
            {
                return _Name;
            }
            set
            {
                _Name = value;
            }
        }
        public string Filename
        {
            get
            {
                return _Filename;
            }
            set
            {
                _Filename = value;
            }
        }

        public Assembly Assembly { get; set; }
        public bool Loaded { get; set; }
        #endregion

        #region Initialization
        public AssemblyDefinition()
        { }
        /// <summary>
        /// Picks the lowest index from 1 whose default name is unused; with Assembly1 and Assembly2
        /// present the result is Assembly3. Every existing item needs a non-null Name, since Equals
        /// is called on it.
        /// </summary>
        public AssemblyDefinition(IEnumerable<AssemblyDefinition> existingItems)
        {
            int i = 1;
            while (existingItems.Any(x => x.Name.Equals(DefaultName(i))))
                i++;
            this.Name = DefaultName(i);
        }
        /// <summary>
        /// A missing attribute leaves the matching field null rather than empty.
        /// </summary>
        public AssemblyDefinition(XElement ws)
        {
            if (ws.Attribute("Name") != null)
            {
                this.Name = ws.Attribute("Name").Value ?? "";
            }
            if (ws.Attribute("Filename") != null)
            {
                this.Filename = ws.Attribute("Filename").Value ?? "";
            }
        }
        #endregion
        #region Methods
        /// <summary>
        /// Builds a self-closing Assembly element and omits any attribute whose value is null or
        /// empty, so reading the output back gives null for it; Name "Lib" with no Filename
        /// produces &lt;Assembly Name="Lib"  /&gt; followed by a newline.
        /// </summary>
        public string Serialize()
        {

            StringBuilder sb = new StringBuilder();
            sb.Append("<Assembly ");
            if (!string.IsNullOrEmpty(this.Name))
            {
                sb.Append("Name=\"" + Utils.ClearXml(Name) + "\" ");
            }
            if (!string.IsNullOrEmpty(this.Filename))
            {
                sb.Append("Filename=\"" + Utils.ClearXml(Filename) + "\" ");
            }
            sb.Append(" />\n");
            return sb.ToString();
        }
        #endregion

        #region Private
        /// <summary>
        /// Appends the index to the fixed prefix, for example 3 gives Assembly3.
        /// </summary>
        private static string DefaultName(int index)
        {
            return string.Format("{0}{1}", _DefaultName, index);
        }
        #endregion
    }
    #endregion
}
