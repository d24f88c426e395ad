// Stand-in for the list of SharePoint's request context (SPContext.List): the list that a page belongs to, named by
// the page's "List" query string value (the list's id, as SharePoint writes it, or its title), or else the list whose
// folder holds the page (its form pages).
using System;
using System.Linq;
using System.Web;

namespace Microsoft.SharePoint
{
    public partial class SPContext
    {
        private SPList list;

        /// <summary>The list of the request in the current web; null on pages that name no list and lie in no list's
        /// folder; throws when the list named does not exist.</summary>
        public SPList List
        {
            get
            {
                if (list != null)
                    return list;
                HttpRequest request = HttpContext.Current == null ? null : HttpContext.Current.Request;
                if (request == null)
                    return null;
                string named = request.QueryString["List"];
                if (string.IsNullOrEmpty(named))
                {
                    string path = SPAddress.PathOf(new Uri(request.Url, request.RawUrl));
                    return list = web.Lists.Cast<SPList>().Where(l => SPAddress.Under(path, l.RootServerRelativeUrl))
                        .OrderByDescending(l => l.RootServerRelativeUrl.Length).FirstOrDefault();
                }
                Guid id;
                list = Guid.TryParse(named, out id) ? web.Lists[id] : web.Lists[named];
                return list;
            }
        }
    }
}
