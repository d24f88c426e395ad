// Stand-in for SharePoint Server's user profiles (Microsoft.Office.Server.UserProfiles): the farm file's
// UserProfiles element, holding optional Property (Name, IsMultivalued) elements and UserProfile (AccountName)
// elements with Value Name="property" children (a multi-valued property repeats its Value).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint;

namespace Microsoft.Office.Server.UserProfiles
{
    public class UserNotFoundException : Exception
    {
        public UserNotFoundException(string message) : base(message) { }
    }

    public class UserProfileManager : IEnumerable
    {
        private readonly SPServiceContext context;

        /// <summary>
        /// The service context is stored but never read here, so every context sees the same
        /// profiles, which come from the farm file's UserProfiles element. SharePoint's
        /// UserProfileManager instead uses the context to reach the user profile service
        /// application that serves it.
        /// </summary>
        public UserProfileManager(SPServiceContext serviceContext) { context = serviceContext; }

        private static XElement Store { get { return FarmStore.Child(FarmStore.Root, "UserProfiles"); } }

        /// <summary>The profile properties: those the farm file declares, else every name its profiles use.</summary>
        public PropertyCollection Properties
        {
            get
            {
                List<XElement> declared = Store.Elements("Property").ToList();
                if (declared.Count > 0)
                    return new PropertyCollection(declared.Select(p => new Property(FarmStore.Attr(p, "Name"), FarmStore.Attr(p, "IsMultivalued").ToLowerInvariant() == "true")));
                var names = new List<string> { "AccountName" };
                names.AddRange(Store.Elements("UserProfile").Elements("Value").Select(v => FarmStore.Attr(v, "Name")).Where(n => !names.Contains(n)).Distinct());
                return new PropertyCollection(names.Select(n => new Property(n, Store.Elements("UserProfile").Any(u => u.Elements("Value").Count(v => FarmStore.Attr(v, "Name") == n) > 1))));
            }
        }

        private static XElement Find(string accountName)
        {
            return Store.Elements("UserProfile").FirstOrDefault(u => string.Equals(FarmStore.Attr(u, "AccountName"), accountName, StringComparison.OrdinalIgnoreCase)
                || FarmStore.Attr(u, "AccountName").EndsWith("|" + accountName, StringComparison.OrdinalIgnoreCase));
        }

        public bool UserExists(string accountName) { return Find(accountName) != null; }

        public UserProfile GetUserProfile(string accountName)
        {
            XElement profile = Find(accountName);
            if (profile == null)
                throw new UserNotFoundException("A user with the account name " + accountName + " could not be found.");
            return new UserProfile(profile, this);
        }

        public IEnumerator GetEnumerator()
        {
            return Store.Elements("UserProfile").Select(u => new UserProfile(u, this)).ToList().GetEnumerator();
        }
    }

    public class UserProfile
    {
        private readonly XElement profile;

        internal UserProfile(XElement profile, UserProfileManager manager)
        {
            this.profile = profile;
            ProfileManager = manager;
        }

        public UserProfileManager ProfileManager { get; private set; }

        public UserProfileValueCollection this[string strPropName]
        {
            get
            {
                if (strPropName == "AccountName")
                    return new UserProfileValueCollection(new List<object> { FarmStore.Attr(profile, "AccountName") });
                return new UserProfileValueCollection(profile.Elements("Value").Where(v => FarmStore.Attr(v, "Name") == strPropName).Select(v => (object)v.Value).ToList());
            }
        }
    }

    public class UserProfileValueCollection : IEnumerable
    {
        private readonly List<object> values;

        internal UserProfileValueCollection(List<object> values) { this.values = values; }

        public int Count { get { return values.Count; } }

        /// <summary>The value at that position, or null where the property holds fewer values.</summary>
        public object this[int index] { get { return index < values.Count ? values[index] : null; } }

        public object Value { get { return this[0]; } }

        public IEnumerator GetEnumerator() { return values.GetEnumerator(); }
    }

    public class Property
    {
        internal Property(string name, bool isMultivalued)
        {
            Name = name;
            IsMultivalued = isMultivalued;
        }

        public string Name { get; private set; }

        public bool IsMultivalued { get; private set; }
    }

    public class PropertyCollection : IEnumerable
    {
        private readonly List<Property> properties;

        internal PropertyCollection(IEnumerable<Property> properties) { this.properties = properties.ToList(); }

        public int Count { get { return properties.Count; } }

        public IEnumerator GetEnumerator() { return properties.GetEnumerator(); }
    }
}
