// Stand-in for SharePoint's users and groups (SPUser, SPGroup, their collections, SPPrincipalInfo): the site
// collection's Users/User and Groups/Group (with Member ID children) elements of the farm file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    public partial class SPUser
    {
        internal const string SystemAccount = "SHAREPOINT\\system";
        private readonly FarmRef user;
        private readonly XElement detached;
        private readonly SPWeb web;

        internal SPUser(XElement element, SPWeb web)
        {
            if (element.Document == null)
                detached = element;
            else
                user = new FarmRef(element);
            this.web = web;
        }

        private XElement E { get { return detached ?? user.E; } }

        /// <summary>The system account, when the site collection does not list it.</summary>
        internal static SPUser System(SPWeb web)
        {
            return new SPUser(new XElement("User", new XAttribute("ID", 1073741823), new XAttribute("LoginName", SystemAccount),
                new XAttribute("Name", "System Account"), new XAttribute("IsSiteAdmin", "true")), web);
        }

        internal static bool Matches(string login, string wanted)
        {
            if (string.Equals(login, wanted, StringComparison.OrdinalIgnoreCase))
                return true;
            // a claims login (i:0#.w|domain\user) answers to its plain account name too
            int bar = login.LastIndexOf('|');
            return bar >= 0 && string.Equals(login.Substring(bar + 1), wanted, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>The site user of that login, name or e-mail; an empty name is nobody's.</summary>
        internal static SPUser Find(SPWeb web, string logonName)
        {
            if (string.IsNullOrEmpty(logonName))
                return null;
            XElement element = FarmStore.Child(web.SiteElement, "Users").Elements("User").FirstOrDefault(u => Matches(FarmStore.Attr(u, "LoginName"), logonName))
                ?? FarmStore.Child(web.SiteElement, "Users").Elements("User").FirstOrDefault(u =>
                    string.Equals(FarmStore.Attr(u, "Name"), logonName, StringComparison.OrdinalIgnoreCase) || string.Equals(FarmStore.Attr(u, "Email"), logonName, StringComparison.OrdinalIgnoreCase));
            return element == null ? null : new SPUser(element, web);
        }

        internal static int NextPrincipalId(XElement site)
        {
            return FarmStore.NextNumber(FarmStore.Child(site, "Users").Elements("User").Concat(FarmStore.Child(site, "Groups").Elements("Group")), "ID");
        }

        internal static string ProfileValue(XElement profile, string name)
        {
            return profile.Elements("Value").Where(v => FarmStore.Attr(v, "Name") == name).Select(v => v.Value).FirstOrDefault();
        }

        public int ID { get { return (int)E.Attribute("ID"); } }

        public string LoginName { get { return FarmStore.Attr(E, "LoginName"); } }

        public string Name { get { return FarmStore.Attr(E, "Name", LoginName); } }

        public string Email { get { return FarmStore.Attr(E, "Email"); } }

        public bool IsSiteAdmin { get { return FarmStore.Attr(E, "IsSiteAdmin").ToLowerInvariant() == "true"; } }

        /// <summary>The user's own regional settings, or null when the user follows the web's.</summary>
        public SPRegionalSettings RegionalSettings
        {
            get { return E.Element("RegionalSettings") == null ? null : new SPRegionalSettings(E.Element("RegionalSettings")); }
        }

        public SPGroupCollection Groups { get { return new SPGroupCollection(web, ID); } }

        public override string ToString() { return LoginName; }
    }

    public partial class SPUserCollection : IEnumerable
    {
        private readonly SPWeb web;
        private readonly SPGroup group;

        internal SPUserCollection(SPWeb web, SPGroup group)
        {
            this.web = web;
            this.group = group;
        }

        /// <summary>
        /// The users are read again from the farm file on each Count, indexer, GetByID and
        /// enumeration, so an index taken before a change can point at another user; SharePoint's
        /// collection instead keeps the users it loaded the first time.
        /// </summary>
        private List<SPUser> Users
        {
            get
            {
                IEnumerable<XElement> users = FarmStore.Child(web.SiteElement, "Users").Elements("User");
                if (group != null)
                {
                    var members = new HashSet<int>(group.Element.Elements("Member").Select(m => (int)m.Attribute("ID")));
                    users = users.Where(u => members.Contains((int)u.Attribute("ID")));
                }
                return users.Select(u => new SPUser(u, web)).ToList();
            }
        }

        public int Count { get { return Users.Count; } }

        public SPUser this[int index] { get { return Users[index]; } }

        public SPUser GetByID(int id)
        {
            SPUser user = Users.FirstOrDefault(u => u.ID == id);
            if (user == null)
                throw new SPException("User cannot be found.");
            return user;
        }

        public IEnumerator GetEnumerator() { return Users.GetEnumerator(); }
    }

    public partial class SPGroup
    {
        private readonly FarmRef group;
        private readonly SPWeb web;

        internal SPGroup(XElement element, SPWeb web)
        {
            group = new FarmRef(element);
            this.web = web;
        }

        internal XElement Element { get { return group.E; } }

        public int ID { get { return (int)group.E.Attribute("ID"); } }

        public string Name { get { return FarmStore.Attr(group.E, "Name"); } }

        public string DistributionGroupEmail { get { return FarmStore.Attr(group.E, "DistributionGroupEmail"); } }

        public SPUserCollection Users { get { return new SPUserCollection(web, this); } }

        public void AddUser(SPUser user)
        {
            lock (FarmStore.Sync)
            {
                XElement element = group.E;
                if (!element.Elements("Member").Any(m => (int)m.Attribute("ID") == user.ID))
                    element.Add(new XElement("Member", new XAttribute("ID", user.ID)));
                FarmStore.Save();
            }
        }

        public void RemoveUser(SPUser user)
        {
            lock (FarmStore.Sync)
            {
                group.E.Elements("Member").Where(m => (int)m.Attribute("ID") == user.ID).Remove();
                FarmStore.Save();
            }
        }

        public override string ToString() { return Name; }
    }

    public partial class SPGroupCollection : IEnumerable
    {
        private readonly SPWeb web;
        private readonly int? memberId;

        internal SPGroupCollection(SPWeb web, int? memberId = null)
        {
            this.web = web;
            this.memberId = memberId;
        }

        /// <summary>
        /// As with the users, the groups are read again from the farm file on each access, not kept
        /// from the first load as SharePoint does.
        /// </summary>
        private List<SPGroup> Groups
        {
            get
            {
                return FarmStore.Child(web.SiteElement, "Groups").Elements("Group")
                    .Where(g => memberId == null || g.Elements("Member").Any(m => (int)m.Attribute("ID") == memberId))
                    .Select(g => new SPGroup(g, web)).ToList();
            }
        }

        public int Count { get { return Groups.Count; } }

        public SPGroup this[string name]
        {
            get
            {
                SPGroup group = Groups.FirstOrDefault(g => string.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase));
                if (group == null)
                    throw new SPException("Group cannot be found.");
                return group;
            }
        }

        public SPGroup this[int index] { get { return Groups[index]; } }

        public SPGroup GetByID(int id)
        {
            SPGroup group = Groups.FirstOrDefault(g => g.ID == id);
            if (group == null)
                throw new SPException("Group cannot be found.");
            return group;
        }

        public IEnumerator GetEnumerator() { return Groups.GetEnumerator(); }
    }

    [Flags]
    public enum SPPrincipalType { None = 0, User = 1, DistributionList = 2, SecurityGroup = 4, SharePointGroup = 8, All = 15 }

    [Flags]
    public enum SPPrincipalSource { None = 0, UserInfoList = 1, Windows = 2, MembershipProvider = 4, RoleProvider = 8, All = 15 }

    public partial class SPPrincipalInfo
    {
        internal SPPrincipalInfo(int principalId, string loginName, string displayName, string email, bool isSharePointGroup)
        {
            PrincipalId = principalId;
            LoginName = loginName;
            DisplayName = displayName;
            Email = email;
            IsSharePointGroup = isSharePointGroup;
        }

        public int PrincipalId { get; private set; }
        public string LoginName { get; private set; }
        public string DisplayName { get; private set; }
        public string Email { get; private set; }
        public bool IsSharePointGroup { get; private set; }
    }
}
