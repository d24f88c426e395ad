// Stand-in for SharePoint's farm object (Microsoft.SharePoint.Administration): the farm element of the farm file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Administration
{
    public partial class SPFarm
    {
        private readonly XElement element;
        private Hashtable properties;

        private SPFarm(XElement element) { this.element = element; }

        public static SPFarm Local { get { return new SPFarm(FarmStore.Root); } }

        public Version BuildVersion { get { return new Version(FarmStore.Attr(element, "BuildVersion", "14.0.0.0")); } }

        private Hashtable propertiesRead;

        public Hashtable Properties
        {
            get
            {
                if (properties == null)
                {
                    properties = FarmStore.ReadProperties(element);
                    propertiesRead = new Hashtable(properties, StringComparer.OrdinalIgnoreCase);
                }
                return properties;
            }
        }

        public IEnumerable<SPServer> Servers
        {
            get { return FarmStore.Child(element, "Servers").Elements("Server").Select(e => new SPServer(e)).ToList(); }
        }

        public SPServiceCollection Services { get { return new SPServiceCollection(); } }

        /// <summary>
        /// Real SharePoint rejects an Update on an object that was changed since it was read by
        /// throwing an update conflict exception; this stub never throws for that and merges
        /// instead, so another process's newer values survive.
        /// </summary>
        public void Update()
        {
            lock (FarmStore.Sync)
            {
                // only the entries changed since they were read, so a farm object made before another
                // process wrote the file does not put back older values
                if (properties != null)
                {
                    foreach (DictionaryEntry entry in propertiesRead)
                        if (!properties.ContainsKey(entry.Key))
                            FarmStore.SetProperty(FarmStore.Root, (string)entry.Key, null);
                    foreach (DictionaryEntry entry in properties)
                        if (!Equals(entry.Value, propertiesRead[entry.Key]) || entry.Value == null)
                            FarmStore.SetProperty(FarmStore.Root, (string)entry.Key, entry.Value);
                    propertiesRead = new Hashtable(properties, StringComparer.OrdinalIgnoreCase);
                }
                FarmStore.Save();
            }
        }
    }

    public enum SPServerRole { Invalid, WebFrontEnd, Application, SingleServer }

    public partial class SPServer
    {
        private readonly XElement element;
        internal SPServer(XElement element) { this.element = element; }
        public string Name { get { return FarmStore.Attr(element, "Name"); } }
        public SPServerRole Role { get { return (SPServerRole)Enum.Parse(typeof(SPServerRole), FarmStore.Attr(element, "Role", "Invalid")); } }
    }

    public partial class SPService
    {
    }

    public partial class SPServiceCollection
    {
        /// <summary>The farm's service of that kind.</summary>
        public T GetValue<T>() where T : SPService
        {
            // Every call constructs a new T through its non-public constructor, so this never
            // gives null; SharePoint returns the farm's registered service of that type, or null
            // when there is none.
            return (T)Activator.CreateInstance(typeof(T), true);
        }
    }
}
