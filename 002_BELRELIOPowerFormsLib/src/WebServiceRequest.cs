/*
 * Rewrites the call's parameter values and XML through the form template's FixFormula, then runs
 * the call in one of two ways. Load copies the call into the data service's own WebServiceCall
 * type and lets the server run it, turning the returned list items into GenericListItem rows.
 * CallWebService sends its own SOAP body from here with WebClient. Both finish asynchronously and
 * report through CallCompleted, which carries rows only from Load.
 */
using System;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib.WSData;
using WebServiceCall = BELRELIO.PowerForms.Core.WebServiceCall;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Calls the web service that a WebServiceCall describes, with the form's values put into its
    /// parameters and XML: Load goes through the server, which returns the rows the XPath selects;
    /// CallWebService posts the request from here and keeps the raw answer in Response.
    /// </summary>
    public class WebServiceRequest
    {
        public WebServiceCall Call { get; private set; }

        /// <summary>
        /// The text the web service answered to CallWebService.
        /// </summary>
        public string Response { get; private set; }

        public event EventHandler<GenericItemLoadEventArgs> CallCompleted;

        public WebServiceRequest(WebServiceCall call)
        {
            Call = call;
        }

        /// <summary>
        /// Changes Call in place, so the fixed parameter values and XML stay in Call for every
        /// later Load or CallWebService; with no template nothing is changed.
        /// </summary>
        private void FixFormulas(IFormTemplate template)
        {
            if (template == null) return;
            foreach (FieldValue p in Call.Parameters)
            {
                p.Value = template.FixFormula(p.Value);
            }
            if (!string.IsNullOrEmpty(Call.XML))
            {
                Call.XML = template.FixFormula(Call.XML);
            }
        }

        /// <summary>
        /// Does nothing when no handler is attached; items is null whenever error is set, and
        /// always for CallWebService.
        /// </summary>
        private void RaiseCallCompleted(Exception error, System.Collections.Generic.List<GenericListItem> items)
        {
            if (CallCompleted != null)
            {
                CallCompleted(this, new GenericItemLoadEventArgs(items) { Error = error });
            }
        }

        public void Load(IFormTemplate template)
        {
            FixFormulas(template);
            // ContextUrl falls back to LibrarySettings.ServerUrl when the call leaves it empty;
            // Parameters, Headers, Attributes and AttributeHeaders are copied into new arrays, so
            // each must be non-null.
            WSData.WebServiceCall query = new WSData.WebServiceCall
            {
                Name = Call.Name,
                StoredCredentials = Call.StoredCredentials,
                ContextUrl = string.IsNullOrEmpty(Call.ContextUrl) ? LibrarySettings.ServerUrl : Call.ContextUrl,
                Url = Call.Url,
                MethodName = Call.MethodName,
                XmlNs = Call.XmlNs,
                XPathQuery = Call.XPathQuery,
                HandleNamespaces = Call.HandleNamespaces,
                XML = Call.XML,
                Parameters = Call.Parameters.Select(p => new ListItemValue { Name = p.Name, Value = p.Value }).ToArray(),
                Headers = Call.Headers.Select(p => new ListItemValue { Name = p.Name, Value = p.Value }).ToArray(),
                Attributes = Call.Attributes.ToArray(),
                AttributeHeaders = Call.AttributeHeaders.ToArray(),
                ParametersAsString = Call.ParametersAsString,
                HeadersAsString = Call.HeadersAsString
            };

            DataServicesSoapClient client = DataLoader.CreateClient();
            client.GetWebServiceDataCompleted += (s, e) =>
            {
                // e.Result is read only when the transport succeeded; a non-empty server
                // ErrorMessage can still turn a delivered reply into an error.
                Exception error = DataLoader.GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                // Rows are converted only when there is no error, so handlers get null items
                // together with any error.
                RaiseCallCompleted(error, error == null ? DataLoader.ToGenericItems(e.Result.ListItems) : null);
            };
            client.GetWebServiceDataAsync(query);
        }

        /// <summary>
        /// Posts the SOAP request (the call's XML, or an envelope built from its method, namespace
        /// and parameters, as the server builds it) with the call's headers.
        /// </summary>
        public void CallWebService(IFormTemplate template)
        {
            FixFormulas(template);
            // A non-empty XML is posted as it stands; the envelope is built only when XML is null
            // or empty.
            string raw = Call.XML;
            if (string.IsNullOrEmpty(raw))
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                sb.Append("<soap:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\">");
                sb.Append("<soap:Body><" + Call.MethodName + " xmlns=\"" + Call.XmlNs + "\">");
                foreach (FieldValue p in Call.Parameters)
                {
                    // Only the value is escaped, so a value of a<b is sent as a&lt;b; the element
                    // name goes in as written.
                    sb.Append("<" + p.Name + ">" + SecurityElement.Escape(p.Value) + "</" + p.Name + ">");
                }
                sb.Append("</" + Call.MethodName + "></soap:Body></soap:Envelope>");
                raw = sb.ToString();
            }

            WebClient client = new WebClient { Encoding = Encoding.UTF8 };
            // The call's own headers are applied after this, so one named Content-Type replaces
            // this value.
            client.Headers[HttpRequestHeader.ContentType] = "text/xml; charset=utf-8";
            foreach (FieldValue h in Call.Headers)
            {
                client.Headers[h.Name] = h.Value;
            }
            client.UploadStringCompleted += (s, e) =>
            {
                // On a failed post Response keeps whatever an earlier successful call stored.
                if (e.Error == null)
                {
                    Response = e.Result;
                }
                RaiseCallCompleted(e.Error, null);
            };
            // UriKind.Absolute makes a relative Url throw here, before any request is sent or
            // CallCompleted is raised.
            client.UploadStringAsync(new Uri(Call.Url, UriKind.Absolute), "POST", raw);
        }
    }
}
