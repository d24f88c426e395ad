// Stand-in for SharePoint's site collections and sites (SPSite, SPWeb, SPContext, SPSecurity, property bags,
// regional settings, permissions): web applications, site collections and webs are elements of the farm file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Web;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    /// <summary>Finds web applications, site collections and webs of the farm file by URL.</summary>
    internal static class SPAddress
    {
        internal static IEnumerable<XElement> WebApplications
        {
            get { return FarmStore.Child(FarmStore.Root, "WebApplications").Elements("WebApplication"); }
        }

        /// <summary>The web application whose URL, or one of its alternate access mappings (AlternateUrl Url children),
        /// has the URL's scheme, host and port; null when none has.</summary>
        internal static XElement WebApplication(Uri uri)
        {
            return WebApplications.FirstOrDefault(w => new[] { w }.Concat(w.Elements("AlternateUrl")).Any(a =>
                Uri.Compare(new Uri(FarmStore.Attr(a, "Url")), uri, UriComponents.SchemeAndServer, UriFormat.Unescaped, StringComparison.OrdinalIgnoreCase) == 0));
        }

        /// <summary>The absolute http(s) URL; any other (relative, empty) names no web application.</summary>
        internal static Uri ToUri(string url)
        {
            if (Uri.TryCreate(url, UriKind.Absolute, out Uri absolute) && (absolute.Scheme == Uri.UriSchemeHttp || absolute.Scheme == Uri.UriSchemeHttps))
                return absolute;
            throw new System.IO.FileNotFoundException("The Web application at " + url + " could not be found.");
        }

        internal static string PathOf(Uri uri)
        {
            string path = Uri.UnescapeDataString(uri.AbsolutePath).TrimEnd('/');
            return path == "" ? "/" : path;
        }

        /// <summary>Whether the server-relative path lies at or below the prefix.</summary>
        internal static bool Under(string path, string prefix)
        {
            prefix = prefix.TrimEnd('/');
            return prefix == "" || string.Equals(path, prefix, StringComparison.OrdinalIgnoreCase)
                || path.StartsWith(prefix + "/", StringComparison.OrdinalIgnoreCase);
        }

        internal static XElement Site(Uri uri)
        {
            XElement application = WebApplication(uri);
            string path = PathOf(uri);
            return application?.Elements("Site").Where(s => Under(path, FarmStore.Attr(s, "Url", "/")))
                .OrderByDescending(s => FarmStore.Attr(s, "Url", "/").Length).FirstOrDefault();
        }

        internal static XElement Web(XElement site, string path)
        {
            return site.Descendants("Web").Where(w => Under(path, FarmStore.Attr(w, "Url", "/")))
                .OrderByDescending(w => FarmStore.Attr(w, "Url", "/").Length).FirstOrDefault();
        }

        /// <summary>The web whose URL is the longest prefix of the given URL, or null.</summary>
        internal static XElement Web(string url)
        {
            Uri uri = ToUri(url);
            XElement site = Site(uri);
            return site == null ? null : Web(site, PathOf(uri));
        }

        internal static string BaseUrl(XElement inside)
        {
            XElement application = inside.AncestorsAndSelf("WebApplication").First();
            return FarmStore.Attr(application, "Url").TrimEnd('/');
        }

        internal static string FullUrl(XElement inside, string serverRelativeUrl)
        {
            string path = serverRelativeUrl == "/" ? "" : serverRelativeUrl;
            return BaseUrl(inside) + path;
        }

        /// <summary>The server-relative URL of the file or folder, when the URL names one below the web.</summary>
        internal static string ServerRelative(XElement web, string url)
        {
            if (Uri.TryCreate(url, UriKind.Absolute, out Uri absolute) && absolute.Scheme.StartsWith("http"))
                return PathOf(absolute);
            if (url.StartsWith("/"))
                return url.TrimEnd('/');
            string webUrl = FarmStore.Attr(web, "Url", "/").TrimEnd('/');
            return webUrl + "/" + url.Trim('/');
        }
    }

    public partial class SPException : Exception
    {
        public SPException(string message) : base(message) { }
    }

    public partial class SPSite : IDisposable
    {
        private readonly Uri uri;
        private readonly FarmRef site;
        private SPWeb rootWeb;

        public SPSite(string requestUrl)
        {
            uri = SPAddress.ToUri(requestUrl);
            if (SPAddress.WebApplication(uri) == null)
                throw new System.IO.FileNotFoundException("The Web application at " + requestUrl + " could not be found.");
            XElement element = SPAddress.Site(uri);
            if (element == null)
                throw new System.IO.FileNotFoundException("The site " + requestUrl + " could not be found in the Web application.");
            site = new FarmRef(element);
        }

        internal SPSite(XElement element)
        {
            site = new FarmRef(element);
            uri = new Uri(SPAddress.FullUrl(element, FarmStore.Attr(element, "Url", "/")) + "/");
        }

        internal XElement Element { get { return site.E; } }

        public Guid ID { get { return new Guid(FarmStore.Attr(site.E, "Id", Guid.Empty.ToString())); } }

        public string Url { get { return SPAddress.FullUrl(site.E, FarmStore.Attr(site.E, "Url", "/")); } }

        public string ServerRelativeUrl { get { return FarmStore.Attr(site.E, "Url", "/"); } }

        /// <summary>
        /// Only stored in this stub, and no update here reads it. In SharePoint, updates made
        /// during a GET request fail security validation unless this flag is set.
        /// </summary>
        public bool AllowUnsafeUpdates { get; set; }

        /// <summary>The web that the URL given to the constructor names.</summary>
        public SPWeb OpenWeb()
        {
            XElement web = SPAddress.Web(site.E, SPAddress.PathOf(uri));
            if (web == null)
                throw new System.IO.FileNotFoundException("There is no Web named \"" + uri.AbsolutePath + "\".");
            return new SPWeb(web, this);
        }

        public SPWeb RootWeb
        {
            get { return rootWeb ?? (rootWeb = new SPWeb(site.E.Element("Web"), this)); }
        }

        public string MakeFullUrl(string strUrl)
        {
            if (strUrl.StartsWith("http://", StringComparison.OrdinalIgnoreCase) || strUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase))
                return strUrl;
            return SPAddress.BaseUrl(site.E) + (strUrl.StartsWith("/") ? strUrl : "/" + strUrl);
        }

        /// <summary>
        /// Does nothing in this stub. SharePoint's SPSite releases the site collection's resources
        /// on Close.
        /// </summary>
        public void Close() { }

        /// <summary>
        /// Does nothing in this stub, unlike SharePoint, where Dispose frees the site collection's
        /// resources and any webs it opened. The stub has no resources to free, so a site used
        /// after Dispose keeps working here.
        /// </summary>
        public void Dispose() { }
    }

    public partial class SPWeb : IDisposable
    {
        private readonly FarmRef web;
        private SPSite site;
        private SPPropertyBag properties;
        private Hashtable allProperties;
        private Hashtable allPropertiesRead;

        internal SPWeb(XElement element, SPSite site)
        {
            web = new FarmRef(element);
            this.site = site;
        }

        internal XElement Element { get { return web.E; } }

        internal XElement SiteElement { get { return web.E.Ancestors("Site").First(); } }

        public Guid ID { get { return new Guid(FarmStore.Attr(web.E, "Id", Guid.Empty.ToString())); } }

        public SPSite Site { get { return site ?? (site = new SPSite(SiteElement)); } }

        public string Title { get { return FarmStore.Attr(web.E, "Title"); } }

        public string Url { get { return SPAddress.FullUrl(web.E, ServerRelativeUrl); } }

        public string ServerRelativeUrl { get { return FarmStore.Attr(web.E, "Url", "/"); } }

        /// <summary>
        /// Only stored in this stub, and no update here reads it. SharePoint's
        /// SPWeb.AllowUnsafeUpdates decides whether writes are allowed during a GET request.
        /// </summary>
        public bool AllowUnsafeUpdates { get; set; }

        public uint Language { get { return uint.Parse(FarmStore.Attr(web.E, "Language", "1033")); } }

        public CultureInfo Locale { get { return new CultureInfo((int)RegionalSettings.LocaleId); } }

        public SPRegionalSettings RegionalSettings
        {
            get { return new SPRegionalSettings(web.E.Element("RegionalSettings") ?? new XElement("RegionalSettings", new XAttribute("LocaleId", Language))); }
        }

        public SPListCollection Lists { get { return new SPListCollection(this); } }

        public SPUserCollection AllUsers { get { return new SPUserCollection(this, null); } }

        /// <summary>
        /// Gives every group of the site collection, the same as SiteGroups. In SharePoint, Groups
        /// holds only the groups that have permissions on this web, and SiteGroups holds all groups
        /// of the site collection.
        /// </summary>
        public SPGroupCollection Groups { get { return new SPGroupCollection(this); } }

        public SPGroupCollection SiteGroups { get { return new SPGroupCollection(this); } }

        /// <summary>The user of the request: the system account while elevated, the authenticated user of the
        /// HTTP request, else the farm file's CurrentUser.</summary>
        public SPUser CurrentUser
        {
            get
            {
                string login = SPSecurity.Elevated ? SPUser.SystemAccount : null;
                if (login == null && HttpContext.Current != null && HttpContext.Current.User != null && HttpContext.Current.User.Identity.IsAuthenticated)
                    login = HttpContext.Current.User.Identity.Name;
                if (login == null)
                    login = FarmStore.Attr(FarmStore.Root, "CurrentUser", SPUser.SystemAccount);
                return SPUser.Find(this, login) ?? (login == SPUser.SystemAccount ? SPUser.System(this) : EnsureUser(login));
            }
        }

        /// <summary>The site user of that login (or name or e-mail); a person of the farm's directory
        /// (its user profiles) becomes a site user on first use; an empty name is refused.</summary>
        public SPUser EnsureUser(string logonName)
        {
            SPUser user = SPUser.Find(this, logonName);
            if (user != null)
                return user;
            XElement person = string.IsNullOrEmpty(logonName) ? null : UserProfilesOf().FirstOrDefault(p => SPUser.Matches(FarmStore.Attr(p, "AccountName"), logonName)
                || string.Equals(SPUser.ProfileValue(p, "PreferredName"), logonName, StringComparison.OrdinalIgnoreCase)
                || string.Equals(SPUser.ProfileValue(p, "WorkEmail"), logonName, StringComparison.OrdinalIgnoreCase));
            if (person == null)
                throw new SPException("The user does not exist or is not unique.");
            lock (FarmStore.Sync)
            {
                XElement users = FarmStore.Child(SiteElement, "Users");
                var element = new XElement("User", new XAttribute("ID", SPUser.NextPrincipalId(SiteElement)),
                    new XAttribute("LoginName", FarmStore.Attr(person, "AccountName")),
                    new XAttribute("Name", SPUser.ProfileValue(person, "PreferredName") ?? FarmStore.Attr(person, "AccountName")),
                    new XAttribute("Email", SPUser.ProfileValue(person, "WorkEmail") ?? ""));
                users.Add(element);
                FarmStore.Save();
                return new SPUser(element, this);
            }
        }

        internal static IEnumerable<XElement> UserProfilesOf()
        {
            return FarmStore.Child(FarmStore.Root, "UserProfiles").Elements("UserProfile");
        }

        public SPPropertyBag Properties
        {
            get { return properties ?? (properties = new SPPropertyBag(web)); }
        }

        public Hashtable AllProperties
        {
            get
            {
                if (allProperties == null)
                {
                    allProperties = FarmStore.ReadProperties(web.E);
                    allPropertiesRead = new Hashtable(allProperties, StringComparer.OrdinalIgnoreCase);
                }
                return allProperties;
            }
        }

        /// <summary>Writes the AllProperties entries changed since they were read.</summary>
        public void Update()
        {
            lock (FarmStore.Sync)
            {
                XElement element = web.E;
                if (allProperties != null)
                {
                    foreach (DictionaryEntry entry in allPropertiesRead)
                        if (!allProperties.ContainsKey(entry.Key))
                            FarmStore.SetProperty(element, (string)entry.Key, null);
                    foreach (DictionaryEntry entry in allProperties.Cast<DictionaryEntry>().ToList())
                    {
                        if (!Equals(entry.Value, allPropertiesRead[entry.Key]) || entry.Value == null)
                            FarmStore.SetProperty(element, (string)entry.Key, entry.Value == null ? null : Convert.ToString(entry.Value, CultureInfo.InvariantCulture));
                        if (entry.Value == null)
                            allProperties.Remove(entry.Key);
                    }
                    allPropertiesRead = new Hashtable(allProperties, StringComparer.OrdinalIgnoreCase);
                }
                FarmStore.Save();
            }
        }

        /// <summary>The file at that URL: a document of a library or an attachment of a list item.</summary>
        public SPFile GetFile(string strUrl)
        {
            return SPFile.Find(this, SPAddress.ServerRelative(web.E, strUrl)) ?? new SPFile(this, SPAddress.ServerRelative(web.E, strUrl));
        }

        public SPFile GetFile(Guid uniqueId)
        {
            foreach (SPList list in Lists)
                foreach (XElement item in list.ItemElements)
                    if (item.Element("File") != null && string.Equals(FarmStore.Attr(item.Element("File"), "UniqueId"), uniqueId.ToString(), StringComparison.OrdinalIgnoreCase))
                        return new SPListItem(item, list).File;
            throw new System.IO.FileNotFoundException("File Not Found.");
        }

        public SPFolder GetFolder(string strUrl)
        {
            return new SPFolder(this, SPAddress.ServerRelative(web.E, strUrl));
        }

        /// <summary>Set by Dispose: what is read afresh through a disposed web (an item's versions) fails.</summary>
        internal bool Disposed { get; private set; }

        /// <summary>
        /// Does nothing in this stub. SharePoint's SPWeb releases its resources on Close.
        /// </summary>
        public void Close() { }

        /// <summary>
        /// Only marks the web as disposed, unlike SharePoint, where Dispose frees the web's
        /// resources.
        /// </summary>
        public void Dispose() { Disposed = true; }
    }

    /// <summary>The web's property bag: keys kept in lower case, Update writes the entries changed since read.</summary>
    public partial class SPPropertyBag : StringDictionary
    {
        private readonly FarmRef owner;
        private readonly Dictionary<string, string> read = new Dictionary<string, string>();

        internal SPPropertyBag(FarmRef owner)
        {
            this.owner = owner;
            foreach (DictionaryEntry entry in FarmStore.ReadProperties(owner.E))
            {
                base.Add((string)entry.Key, (string)entry.Value);
                read[((string)entry.Key).ToLowerInvariant()] = (string)entry.Value;
            }
        }

        public void Update()
        {
            lock (FarmStore.Sync)
            {
                XElement element = owner.E;
                foreach (string key in read.Keys)
                    if (!ContainsKey(key))
                        FarmStore.SetProperty(element, key, null);
                foreach (string key in Keys.Cast<string>().ToList())
                {
                    string value = this[key];
                    if (value == null || !read.TryGetValue(key, out string before) || before != value)
                        FarmStore.SetProperty(element, key, value);
                    if (value == null)
                        Remove(key);
                }
                read.Clear();
                foreach (string key in Keys)
                    read[key] = this[key];
                FarmStore.Save();
            }
        }
    }

    public partial class SPRegionalSettings
    {
        private readonly XElement element;

        internal SPRegionalSettings(XElement element) { this.element = element; }

        public uint LocaleId { get { return uint.Parse(FarmStore.Attr(element, "LocaleId", "1033")); } }

        public short CalendarType { get { return short.Parse(FarmStore.Attr(element, "CalendarType", "1")); } }

        public short AdjustHijriDays { get { return short.Parse(FarmStore.Attr(element, "AdjustHijriDays", "0")); } }
    }

    /// <summary>The web of the current HTTP request: the one whose URL is the longest prefix of the request URL.</summary>
    public partial class SPContext
    {
        private readonly SPWeb web;

        private SPContext(SPWeb web) { this.web = web; }

        public static SPContext Current
        {
            get
            {
                HttpContext http = HttpContext.Current;
                if (http == null)
                    return null;
                if (http.Items["SPContext.Current"] is SPContext known)
                    return known;
                XElement element = SPAddress.Web(new Uri(http.Request.Url, http.Request.RawUrl).ToString());
                if (element == null)
                    return null;
                var context = new SPContext(new SPWeb(element, null));
                http.Items["SPContext.Current"] = context;
                return context;
            }
        }

        public SPWeb Web { get { return web; } }

        public SPSite Site { get { return web.Site; } }
    }

    public static class SPSecurity
    {
        public delegate void CodeToRunElevated();

        [ThreadStatic]
        private static int elevation;

        internal static bool Elevated { get { return elevation > 0; } }

        /// <summary>Runs the code as the system account.</summary>
        public static void RunWithElevatedPrivileges(CodeToRunElevated secureCode)
        {
            elevation++;
            try { secureCode(); }
            finally { elevation--; }
        }
    }

    public partial class SPServiceContext
    {
        private SPServiceContext(SPSite site) { Site = site; }

        internal SPSite Site { get; private set; }

        public static SPServiceContext Current
        {
            get { return SPContext.Current == null ? new SPServiceContext(null) : new SPServiceContext(SPContext.Current.Site); }
        }

        public static SPServiceContext GetContext(SPSite site) { return new SPServiceContext(site); }
    }

    [Flags]
    public enum SPBasePermissions : ulong
    {
        EmptyMask = 0x0,
        ViewListItems = 0x1,
        AddListItems = 0x2,
        EditListItems = 0x4,
        DeleteListItems = 0x8,
        ApproveItems = 0x10,
        OpenItems = 0x20,
        ViewVersions = 0x40,
        DeleteVersions = 0x80,
        CancelCheckout = 0x100,
        ManagePersonalViews = 0x200,
        ManageLists = 0x800,
        ViewFormPages = 0x1000,
        Open = 0x10000,
        ViewPages = 0x20000,
        AddAndCustomizePages = 0x40000,
        ManagePermissions = 0x2000000,
        BrowseUserInfo = 0x8000000,
        ManageWeb = 0x40000000,
        FullMask = 0x7FFFFFFFFFFFFFFF
    }

    /// <summary>Role assignments (RoleAssignments/RoleAssignment PrincipalId, Role or Permissions) of a web, list or
    /// item; the nearest element holding them decides, a site administrator may do everything.</summary>
    internal static class SPPermissions
    {
        private static readonly Dictionary<string, SPBasePermissions> Roles = new Dictionary<string, SPBasePermissions>(StringComparer.OrdinalIgnoreCase)
        {
            { "Full Control", SPBasePermissions.FullMask },
            { "Design", SPBasePermissions.FullMask & ~SPBasePermissions.ManagePermissions },
            { "Contribute", SPBasePermissions.ViewListItems | SPBasePermissions.AddListItems | SPBasePermissions.EditListItems | SPBasePermissions.DeleteListItems | SPBasePermissions.OpenItems | SPBasePermissions.ViewVersions | SPBasePermissions.ViewFormPages | SPBasePermissions.Open | SPBasePermissions.ViewPages | SPBasePermissions.BrowseUserInfo },
            { "Read", SPBasePermissions.ViewListItems | SPBasePermissions.OpenItems | SPBasePermissions.ViewVersions | SPBasePermissions.ViewFormPages | SPBasePermissions.Open | SPBasePermissions.ViewPages },
        };

        internal static SPBasePermissions Effective(XElement securable, SPWeb web)
        {
            SPUser user = web.CurrentUser;
            if (user.IsSiteAdmin)
                return SPBasePermissions.FullMask;
            XElement holder = securable.AncestorsAndSelf().FirstOrDefault(e => e.Element("RoleAssignments") != null);
            if (holder == null)
                return SPBasePermissions.FullMask;
            var principals = new HashSet<int>(user.Groups.Cast<SPGroup>().Select(g => g.ID)) { user.ID };
            SPBasePermissions granted = SPBasePermissions.EmptyMask;
            foreach (XElement assignment in holder.Element("RoleAssignments").Elements("RoleAssignment"))
            {
                if (!principals.Contains((int)assignment.Attribute("PrincipalId")))
                    continue;
                string role = FarmStore.Attr(assignment, "Role");
                if (role != "" && Roles.TryGetValue(role, out SPBasePermissions mask))
                    granted |= mask;
                string permissions = FarmStore.Attr(assignment, "Permissions");
                if (permissions != "")
                    granted |= (SPBasePermissions)Enum.Parse(typeof(SPBasePermissions), permissions);
            }
            return granted;
        }
    }

    /// <summary>Holds an element of the farm file; after the file was read again, finds the element that now stands
    /// in its place, so an object made before never writes into a stale copy.</summary>
    internal sealed class FarmRef
    {
        private XElement element;

        internal FarmRef(XElement element) { this.element = element; }

        internal XElement E
        {
            get
            {
                if (element.Document != null && element.Document == FarmStore.Root.Document)
                    return element;
                XElement current = FarmStore.Resolve(element);
                if (current == null)
                    throw new SPException("The object has been deleted or is no longer in the farm.");
                return element = current;
            }
        }
    }
}
