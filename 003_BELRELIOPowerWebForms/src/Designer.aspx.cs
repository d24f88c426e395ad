/*
 * Reads the designer page's settings from the request into public string properties on every load,
 * turning any missing value into an empty string.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace BELRELIO.PowerWebForms
{
    public partial class Designer : System.Web.UI.Page
    {
        public string Url { get; set; }
        public string List { get; set; }
        public string ConfUrl { get; set; }
        public string ConfList { get; set; }
        public string CustomizationId { get; set; }
        public string Debug { get; set; }
        public string WebServiceUrl { get; set; }

        protected void Page_Load(object sender, EventArgs e)
        {
            // The HttpRequest indexer searches the query string, form fields, cookies and server
            // variables in turn, so each key may come from any of them.
            this.CustomizationId = Request["customizationId"] ?? "";
            this.Url = Request["url"] ?? "";
            this.List = Request["list"] ?? "";
            this.ConfUrl = Request["confUrl"] ?? "";
            this.ConfList = Request["confList"] ?? "";
            this.Debug = Request["debug"] ?? "";
            this.WebServiceUrl = Request["WebServiceUrl"] ?? "";
        }
    }
}
