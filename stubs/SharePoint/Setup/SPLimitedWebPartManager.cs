// Stand-in for SharePoint's web part manager of a page (Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager):
// the web parts of a page are the web's WebPartPages/Page Url (server-relative)/WebPart elements: ID, Type (the
// type's assembly-qualified name), Zone, ZoneIndex, the imported .webpart XML and the saved Property Name Value
// pairs (the web part's personalizable properties, Title, Hidden, Width and Height). A web part is instantiated by
// reflection when its type can be loaded (from the process, else from the hive's GAC folder, where a deployed solution
// puts its assemblies); otherwise it stays an ErrorWebPart that keeps its XML.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;
using System.Web.UI.WebControls.WebParts;

namespace Microsoft.SharePoint.WebPartPages
{
    public partial class SPLimitedWebPartManager : IDisposable
    {
        private readonly SPWeb web;
        private readonly string pageUrl;

        internal SPLimitedWebPartManager(SPWeb web, string pageUrl)
        {
            this.web = web;
            this.pageUrl = SPAddress.ServerRelative(web.Element, pageUrl);
        }

        private XElement Page(bool make)
        {
            XElement pages = web.Element.Element("WebPartPages");
            XElement page = pages?.Elements("Page").FirstOrDefault(p => string.Equals(FarmStore.Attr(p, "Url"), pageUrl, StringComparison.OrdinalIgnoreCase));
            if (page == null && make)
            {
                page = new XElement("Page", new XAttribute("Url", pageUrl));
                FarmStore.Child(web.Element, "WebPartPages").Add(page);
            }
            return page;
        }

        private XElement Stored(System.Web.UI.WebControls.WebParts.WebPart webPart)
        {
            XElement stored = Page(false)?.Elements("WebPart").FirstOrDefault(w => FarmStore.Attr(w, "ID") == webPart.ID);
            if (stored == null)
                throw new SPException("The web part " + webPart.ID + " is not on the page " + pageUrl + ".");
            return stored;
        }

        /// <summary>The web parts of the page, in zone order.</summary>
        public SPLimitedWebPartCollection WebParts
        {
            get
            {
                XElement page = Page(false);
                IEnumerable<XElement> stored = page == null ? Enumerable.Empty<XElement>() : page.Elements("WebPart").OrderBy(w => FarmStore.Attr(w, "Zone")).ThenBy(w => (int?)w.Attribute("ZoneIndex") ?? 0);
                return new SPLimitedWebPartCollection(stored.Select(Load).ToList());
            }
        }

        /// <summary>Reads a .webpart (v3) file: instantiates the type its metaData names with the properties of its
        /// data, or, when that type cannot be loaded, an ErrorWebPart keeping the XML.</summary>
        public System.Web.UI.WebControls.WebParts.WebPart ImportWebPart(XmlReader reader, out string errorMessage)
        {
            errorMessage = null;
            XElement xml = XElement.Load(reader);
            XElement type = xml.Descendants().FirstOrDefault(e => e.Name.LocalName == "type");
            if (type == null)
            {
                errorMessage = "The file is not a valid .webpart file: it names no type.";
                return null;
            }
            System.Web.UI.WebControls.WebParts.WebPart webPart = Create(FarmStore.Attr(type, "name"), xml);
            if (webPart is ErrorWebPart)
                errorMessage = ((ErrorWebPart)webPart).ErrorMessage;
            return webPart;
        }

        public void AddWebPart(System.Web.UI.WebControls.WebParts.WebPart webPart, string zoneId, int zoneIndex)
        {
            lock (FarmStore.Sync)
            {
                if (string.IsNullOrEmpty(webPart.ID))
                    webPart.ID = "g_" + Guid.NewGuid().ToString().Replace('-', '_');
                var error = webPart as ErrorWebPart;
                var element = new XElement("WebPart", new XAttribute("ID", webPart.ID),
                    new XAttribute("Type", error != null ? error.TypeName : webPart.GetType().AssemblyQualifiedName),
                    new XAttribute("Zone", zoneId), new XAttribute("ZoneIndex", zoneIndex));
                XElement xml = error != null ? error.Xml : ImportedXmls.TryGetValue(webPart, out XElement imported) ? imported : null;
                if (xml != null)
                    element.Add(new XElement("Xml", xml));
                Page(true).Add(element);
                WriteProperties(element, webPart);
                FarmStore.Save();
            }
        }

        public void SaveChanges(System.Web.UI.WebControls.WebParts.WebPart webPart)
        {
            lock (FarmStore.Sync)
            {
                WriteProperties(Stored(webPart), webPart);
                FarmStore.Save();
            }
        }

        public void DeleteWebPart(System.Web.UI.WebControls.WebParts.WebPart webPart)
        {
            lock (FarmStore.Sync)
            {
                Stored(webPart).Remove();
                FarmStore.Save();
            }
        }

        public void Dispose() { }

        /// <summary>The .webpart XML each imported web part came from, kept with the page when it is added.</summary>
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<System.Web.UI.WebControls.WebParts.WebPart, XElement> ImportedXmls =
            new System.Runtime.CompilerServices.ConditionalWeakTable<System.Web.UI.WebControls.WebParts.WebPart, XElement>();

        /// <summary>The properties kept for a web part: Title, Hidden, Width, Height and those marked Personalizable.</summary>
        private static IEnumerable<PropertyInfo> SavedProperties(Type type)
        {
            return type.GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0
                && (new[] { "Title", "Hidden", "Width", "Height" }.Contains(p.Name) || p.GetCustomAttributes(typeof(PersonalizableAttribute), true).Any()));
        }

        private static void WriteProperties(XElement element, System.Web.UI.WebControls.WebParts.WebPart webPart)
        {
            if (webPart is ErrorWebPart)
                return;
            element.Elements("Property").Remove();
            foreach (PropertyInfo property in SavedProperties(webPart.GetType()))
            {
                object value = property.GetValue(webPart, null);
                if (value != null)
                    element.Add(new XElement("Property", new XAttribute("Name", property.Name), new XAttribute("Value", TypeDescriptor.GetConverter(property.PropertyType).ConvertToInvariantString(value))));
            }
        }

        private static System.Web.UI.WebControls.WebParts.WebPart Load(XElement stored)
        {
            XElement xml = stored.Element("Xml")?.Elements().FirstOrDefault();
            System.Web.UI.WebControls.WebParts.WebPart webPart = Create(FarmStore.Attr(stored, "Type"), xml);
            webPart.ID = FarmStore.Attr(stored, "ID");
            if (!(webPart is ErrorWebPart))
                foreach (XElement property in stored.Elements("Property"))
                    SetProperty(webPart, FarmStore.Attr(property, "Name"), FarmStore.Attr(property, "Value"));
            return webPart;
        }

        private static System.Web.UI.WebControls.WebParts.WebPart Create(string typeName, XElement xml)
        {
            Type type = ResolveType(typeName);
            if (type == null || !typeof(System.Web.UI.WebControls.WebParts.WebPart).IsAssignableFrom(type))
                return new ErrorWebPart(typeName, xml, "Cannot import this Web Part: the type " + typeName + " could not be loaded.");
            var webPart = (System.Web.UI.WebControls.WebParts.WebPart)Activator.CreateInstance(type);
            if (xml != null)
            {
                foreach (XElement property in xml.Descendants().Where(e => e.Name.LocalName == "property"))
                    SetProperty(webPart, FarmStore.Attr(property, "name"), property.Value);
                ImportedXmls.Add(webPart, xml);
            }
            return webPart;
        }

        private static void SetProperty(object webPart, string name, string value)
        {
            PropertyInfo property = webPart.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance);
            if (property != null && property.CanWrite)
                property.SetValue(webPart, TypeDescriptor.GetConverter(property.PropertyType).ConvertFromInvariantString(value), null);
        }

        /// <summary>The type of that assembly-qualified name: from the loaded assemblies and the probing path, else from
        /// the hive's GAC folder.</summary>
        private static Type ResolveType(string typeName)
        {
            Type type = null;
            try { type = Type.GetType(typeName, false); }
            catch (Exception) { }
            if (type != null)
                return type;
            int comma = typeName.IndexOf(',');
            if (comma < 0)
                return null;
            string assemblyName = new AssemblyName(typeName.Substring(comma + 1).Trim()).Name;
            Assembly loaded = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == assemblyName);
            // A type not found in the process is looked for only in the hive's GAC folder, by
            // simple assembly name, ignoring version, culture and public key token. The .NET
            // global assembly cache that SharePoint loads from matches the full strong name.
            string file = Path.Combine(Utilities.SPUtility.GetGenericSetupPath("GAC"), assemblyName + ".dll");
            if (loaded == null && File.Exists(file))
            {
                AppDomain.CurrentDomain.AssemblyResolve += ResolveFromGac;
                loaded = Assembly.LoadFrom(file);
            }
            return loaded?.GetType(typeName.Substring(0, comma).Trim(), false);
        }

        private static Assembly ResolveFromGac(object sender, ResolveEventArgs args)
        {
            string file = Path.Combine(Utilities.SPUtility.GetGenericSetupPath("GAC"), new AssemblyName(args.Name).Name + ".dll");
            return File.Exists(file) ? Assembly.LoadFrom(file) : null;
        }
    }

    public partial class SPLimitedWebPartCollection : IEnumerable
    {
        private readonly List<System.Web.UI.WebControls.WebParts.WebPart> webParts;

        internal SPLimitedWebPartCollection(List<System.Web.UI.WebControls.WebParts.WebPart> webParts) { this.webParts = webParts; }

        public int Count { get { return webParts.Count; } }

        public System.Web.UI.WebControls.WebParts.WebPart this[int index] { get { return webParts[index]; } }

        public IEnumerator GetEnumerator() { return webParts.GetEnumerator(); }
    }

    /// <summary>A web part whose type could not be loaded: it keeps the type's name and the .webpart XML.</summary>
    public partial class ErrorWebPart : System.Web.UI.WebControls.WebParts.WebPart
    {
        internal ErrorWebPart(string typeName, XElement xml, string errorMessage)
        {
            TypeName = typeName;
            Xml = xml;
            ErrorMessage = errorMessage;
        }

        internal string TypeName { get; private set; }

        internal XElement Xml { get; private set; }

        public string ErrorMessage { get; private set; }
    }
}
