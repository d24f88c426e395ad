using System;
using System.Xml.Serialization;
using System.Web.Services.Protocols;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Single web service attribute that is used to call web service with
    /// </summary>
    public class WebServiceCallAttribute
    {
        /// <summary>
        /// The attribute name paired with a display header.
        /// </summary>
        public string Name { get; set; }

        public string Header { get; set; }
    }
}
