// Stand-in for the list of SharePoint's request context (SPContext.List): the list that a list page or a form page
// belongs to, named by the page's "List" query string value (the list's id, as SharePoint writes it, or its title).
using System;
using System.Web;

namespace Microsoft.SharePoint
{
    public partial class SPContext
    {
        private SPList list;

        /// <summary>The list of the request in the current web; null on pages that name no list; throws when the
        /// list named does not exist.</summary>
        public SPList List
        {
            get
            {
                if (list != null)
                    return list;
                string named = HttpContext.Current == null ? null : HttpContext.Current.Request.QueryString["List"];
                if (string.IsNullOrEmpty(named))
                    return null;
                Guid id;
                list = Guid.TryParse(named, out id) ? web.Lists[id] : web.Lists[named];
                return list;
            }
        }
    }
}
