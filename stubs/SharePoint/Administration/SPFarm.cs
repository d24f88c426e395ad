// Stand-in for SharePoint's farm object (Microsoft.SharePoint.Administration): the farm element of the farm file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Administration
{
    public class SPFarm
    {
        private readonly XElement element;
        private Hashtable properties;

        private SPFarm(XElement element) { this.element = element; }

        public static SPFarm Local { get { return new SPFarm(FarmStore.Root); } }

        public Version BuildVersion { get { return new Version(FarmStore.Attr(element, "BuildVersion", "14.0.0.0")); } }

        public Hashtable Properties { get { return properties ?? (properties = FarmStore.ReadProperties(element)); } }

        public IEnumerable<SPServer> Servers
        {
            get { return FarmStore.Child(element, "Servers").Elements("Server").Select(e => new SPServer(e)).ToList(); }
        }

        public void Update()
        {
            lock (FarmStore.Sync)
            {
                if (properties != null)
                    FarmStore.WriteProperties(FarmStore.Root, properties);
                FarmStore.Save();
            }
        }
    }

    public enum SPServerRole { Invalid, WebFrontEnd, Application, SingleServer }

    public class SPServer
    {
        private readonly XElement element;
        internal SPServer(XElement element) { this.element = element; }
        public string Name { get { return FarmStore.Attr(element, "Name"); } }
        public SPServerRole Role { get { return (SPServerRole)Enum.Parse(typeof(SPServerRole), FarmStore.Attr(element, "Role", "Invalid")); } }
    }
}
