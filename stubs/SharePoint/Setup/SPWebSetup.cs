// Stand-in for the parts of SharePoint's site, web, list and field object model that the setup (007) calls to
// create its lists, libraries, galleries, sub-sites and fields: site collection features (Site/Features/Feature
// Id), the site's webs (a sub-site is a Webs/Web element inside its parent web), the web part gallery (a library
// _catalogs/wp of the root web, made on first use as every site collection has one), new lists with their default
// view, new fields written into the list's Fields element, and file uploads from streams.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Microsoft.SharePoint.Administration;

namespace Microsoft.SharePoint
{
    public enum SPListTemplateType { InvalidType = -1, GenericList = 100, DocumentLibrary = 101, WebPartCatalog = 113 }

    public enum SPDateTimeFieldFormatType { DateOnly = 0, DateTime = 1 }

    public partial class SPSite
    {
        public SPWebApplication WebApplication { get { return new SPWebApplication(site.E.Parent); } }

        public SPFeatureCollection Features { get { return new SPFeatureCollection(site); } }

        public SPWebCollection AllWebs { get { return new SPWebCollection(this); } }

        /// <summary>The web at that URL, relative to the site collection or to the server.</summary>
        public SPWeb OpenWeb(string strUrl)
        {
            string path = strUrl.StartsWith("/") ? strUrl : ServerRelativeUrl.TrimEnd('/') + "/" + strUrl;
            path = path.Length > 1 ? path.TrimEnd('/') : path;
            XElement web = site.E.Descendants("Web").FirstOrDefault(w => string.Equals(FarmStore.Attr(w, "Url", "/"), path, StringComparison.OrdinalIgnoreCase));
            if (web == null)
                throw new FileNotFoundException("There is no Web named \"" + path + "\".");
            return new SPWeb(web, this);
        }

        public SPList GetCatalog(SPListTemplateType typeCatalog) { return RootWeb.GetCatalog(typeCatalog); }
    }

    public partial class SPWebCollection : IEnumerable
    {
        private readonly SPSite site;

        internal SPWebCollection(SPSite site) { this.site = site; }

        private List<SPWeb> Webs { get { return site.Element.Descendants("Web").Select(w => new SPWeb(w, site)).ToList(); } }

        public int Count { get { return Webs.Count; } }

        /// <summary>Makes a sub-site below the web whose URL is the longest prefix of the new one.</summary>
        public SPWeb Add(string strWebUrl, string strTitle, string strDescription, uint nLCID, string strWebTemplate, bool useUniquePermissions, bool bConvertIfThere)
        {
            string path = strWebUrl.StartsWith("/") ? strWebUrl.TrimEnd('/') : site.ServerRelativeUrl.TrimEnd('/') + "/" + strWebUrl.TrimEnd('/');
            lock (FarmStore.Sync)
            {
                XElement siteElement = site.Element;
                if (siteElement.Descendants("Web").Any(w => string.Equals(FarmStore.Attr(w, "Url", "/"), path, StringComparison.OrdinalIgnoreCase)))
                    throw new SPException("The Web site address \"" + path + "\" is already in use.");
                XElement parent = SPAddress.Web(siteElement, path.Substring(0, path.LastIndexOf('/')));
                var web = new XElement("Web", new XAttribute("Id", Guid.NewGuid()), new XAttribute("Url", path), new XAttribute("Title", strTitle),
                    new XAttribute("Description", strDescription ?? ""), new XAttribute("Language", nLCID), new XAttribute("WebTemplate", strWebTemplate),
                    new XElement("Properties"), new XElement("Lists"));
                if (useUniquePermissions && parent.Element("RoleAssignments") != null)
                    web.Add(new XElement(parent.Element("RoleAssignments")));
                FarmStore.Child(parent, "Webs").Add(web);
                FarmStore.Save();
                return new SPWeb(web, site);
            }
        }

        public IEnumerator GetEnumerator() { return Webs.GetEnumerator(); }
    }

    public partial class SPWeb
    {
        /// <summary>The web that holds this one; null for the root web.</summary>
        public SPWeb ParentWeb
        {
            get
            {
                XElement parent = web.E.Ancestors("Web").FirstOrDefault();
                return parent == null ? null : new SPWeb(parent, site);
            }
        }

        public bool IsRootWeb { get { return web.E.Parent.Name == "Site"; } }

        /// <summary>The top folders of the web: the root folders of its lists.</summary>
        public SPFolderCollection Folders
        {
            get { return new SPFolderCollection(Lists.Cast<SPList>().Select(l => new SPFolder(this, l.RootServerRelativeUrl)).ToList()); }
        }

        public string GetFileAsString(string strUrl)
        {
            return new StreamReader(new MemoryStream(GetFile(strUrl).OpenBinary()), Encoding.UTF8, true).ReadToEnd();
        }

        /// <summary>The gallery of the site collection, kept in its root web; made on first use.</summary>
        public SPList GetCatalog(SPListTemplateType typeCatalog)
        {
            if (typeCatalog != SPListTemplateType.WebPartCatalog)
                throw new ArgumentException("The gallery " + typeCatalog + " is not held by this farm.");
            SPWeb root = Site.RootWeb;
            string template = ((int)typeCatalog).ToString();
            SPList catalog = root.Lists.Cast<SPList>().FirstOrDefault(l => FarmStore.Attr(l.Element, "BaseTemplate") == template);
            if (catalog != null)
                return catalog;
            lock (FarmStore.Sync)
            {
                var element = new XElement("List", new XAttribute("Id", Guid.NewGuid()), new XAttribute("Title", "Web Part Gallery"), new XAttribute("BaseTemplate", template),
                    new XAttribute("BaseType", "DocumentLibrary"), new XAttribute("Url", "_catalogs/wp"));
                FarmStore.Child(root.Element, "Lists").Add(element);
                FarmStore.Save();
                return SPList.Create(element, root);
            }
        }

        public Navigation.SPNavigation Navigation { get { return new Navigation.SPNavigation(this); } }

        public WebPartPages.SPLimitedWebPartManager GetLimitedWebPartManager(string pageUrl, System.Web.UI.WebControls.WebParts.PersonalizationScope scope)
        {
            return new WebPartPages.SPLimitedWebPartManager(this, pageUrl);
        }
    }

    /// <summary>The features activated on a site collection (Features/Feature Id).</summary>
    public partial class SPFeatureCollection : IEnumerable
    {
        private readonly FarmRef owner;

        internal SPFeatureCollection(FarmRef owner) { this.owner = owner; }

        private IEnumerable<XElement> Elements { get { return owner.E.Elements("Features").Elements("Feature"); } }

        public int Count { get { return Elements.Count(); } }

        /// <summary>The activated feature of that id, or null.</summary>
        public SPFeature this[Guid featureId]
        {
            get { return Elements.Any(f => new Guid(FarmStore.Attr(f, "Id")) == featureId) ? new SPFeature(featureId) : null; }
        }

        public SPFeature Add(Guid featureId)
        {
            lock (FarmStore.Sync)
            {
                if (this[featureId] != null)
                    throw new SPException("Feature with Id '" + featureId + "' is already activated at scope '" + owner.E.Name + "'.");
                FarmStore.Child(owner.E, "Features").Add(new XElement("Feature", new XAttribute("Id", featureId), new XAttribute("Activated", DateTime.Now.ToString("s"))));
                FarmStore.Save();
                return new SPFeature(featureId);
            }
        }

        public void Remove(Guid featureId)
        {
            lock (FarmStore.Sync)
            {
                if (this[featureId] == null)
                    throw new SPException("Feature with Id '" + featureId + "' is not activated at this scope.");
                Elements.Where(f => new Guid(FarmStore.Attr(f, "Id")) == featureId).Remove();
                FarmStore.Save();
            }
        }

        public IEnumerator GetEnumerator() { return Elements.Select(f => new SPFeature(new Guid(FarmStore.Attr(f, "Id")))).ToList().GetEnumerator(); }
    }

    public partial class SPFeature
    {
        internal SPFeature(Guid id) { }
    }

    public partial class SPListCollection
    {
        /// <summary>Makes a list (or library) of the title, with its default view "All Items".</summary>
        public Guid Add(string title, string description, SPListTemplateType templateType)
        {
            lock (FarmStore.Sync)
            {
                if (TryGetList(title) != null)
                    throw new SPException("A list, survey, discussion board, or document library with the specified title already exists in this Web site.  Please choose another title.");
                Guid id = Guid.NewGuid();
                var element = new XElement("List", new XAttribute("Id", id), new XAttribute("Title", title), new XAttribute("Description", description ?? ""),
                    new XAttribute("BaseTemplate", (int)templateType),
                    new XElement("Views", new XElement("View", new XAttribute("ID", Guid.NewGuid()), new XAttribute("Name", "All Items"), new XAttribute("DefaultView", "TRUE"),
                        new XAttribute("Url", "AllItems.aspx"), new XElement("ViewFields", new XElement("FieldRef", new XAttribute("Name", templateType == SPListTemplateType.GenericList ? "LinkTitle" : "FileLeafRef"))))));
                if (templateType != SPListTemplateType.GenericList)
                    element.SetAttributeValue("BaseType", "DocumentLibrary");
                FarmStore.Child(web.Element, "Lists").Add(element);
                FarmStore.Save();
                return id;
            }
        }
    }

    public partial class SPList
    {
        public bool OnQuickLaunch
        {
            get { return FarmStore.Attr(list.E, "OnQuickLaunch").ToUpperInvariant() == "TRUE"; }
            set { list.E.SetAttributeValue("OnQuickLaunch", value ? "TRUE" : "FALSE"); }
        }

        public SPView DefaultView
        {
            get { return Views.Cast<SPView>().FirstOrDefault(v => v.DefaultView) ?? Views.Cast<SPView>().FirstOrDefault(); }
        }

        public void Update() { FarmStore.Save(); }
    }

    public partial class SPFieldCollection
    {
        /// <summary>The list of the fields (every list has built-in fields, so the first names it).</summary>
        internal SPList ParentList { get { return fields[0].List; } }

        /// <summary>Adds a field of that name and type; returns its internal name.</summary>
        public string Add(string strDisplayName, SPFieldType type, bool bRequired)
        {
            var field = new SPField(this, type.ToString(), strDisplayName);
            field.Required = bRequired;
            return Add(field);
        }

        public string Add(SPField field)
        {
            lock (FarmStore.Sync)
            {
                if (ParentList.FieldElements.Any(f => FarmStore.Attr(f, "Name") == field.InternalName))
                    throw new SPException("A duplicate field name \"" + field.InternalName + "\" was found.");
                field.BeforeUpdate();
                FarmStore.Child(ParentList.Element, "Fields").Add(new XElement(field.Definition));
                FarmStore.Save();
                return field.InternalName;
            }
        }

        public string AddLookup(string displayName, Guid lookupListId, bool bRequired)
        {
            var field = new SPField(this, "Lookup", displayName);
            field.Required = bRequired;
            field.Definition.SetAttributeValue("List", lookupListId.ToString("B"));
            field.Definition.SetAttributeValue("ShowField", "Title");
            return Add(field);
        }
    }

    public partial class SPField
    {
        /// <summary>A new field (written by SPFieldCollection.Add): its type name and display name, from which its
        /// internal name is made.</summary>
        public SPField(SPFieldCollection fields, string fieldName, string strDisplayName)
            : this(new XElement("Field", new XAttribute("ID", Guid.NewGuid().ToString("B")), new XAttribute("Name", strDisplayName.Replace(" ", "_x0020_")),
                new XAttribute("StaticName", strDisplayName.Replace(" ", "_x0020_")), new XAttribute("DisplayName", strDisplayName), new XAttribute("Type", fieldName)), fields.ParentList)
        {
        }

        internal virtual void BeforeUpdate() { }

        /// <summary>Writes the field's definition into its list.</summary>
        public void Update()
        {
            lock (FarmStore.Sync)
            {
                BeforeUpdate();
                XElement declared = FarmStore.Child(List.Element, "Fields");
                XElement stored = declared.Elements("Field").FirstOrDefault(f => FarmStore.Attr(f, "Name") == InternalName);
                if (stored != null)
                    stored.ReplaceWith(new XElement(Definition));
                else
                    declared.Add(new XElement(Definition));
                FarmStore.Save();
            }
        }
    }

    public partial class SPFieldDateTime : SPField
    {
        public SPFieldDateTime(SPFieldCollection fields, string fieldName, string strDisplayName) : base(fields, fieldName, strDisplayName) { }

        public SPDateTimeFieldFormatType DisplayFormat
        {
            get { return FarmStore.Attr(Definition, "Format") == "DateOnly" ? SPDateTimeFieldFormatType.DateOnly : SPDateTimeFieldFormatType.DateTime; }
            set { Definition.SetAttributeValue("Format", value == SPDateTimeFieldFormatType.DateOnly ? "DateOnly" : "DateTime"); }
        }
    }

    public partial class SPFieldMultiLineText
    {
        public SPFieldMultiLineText(SPFieldCollection fields, string fieldName, string strDisplayName) : base(fields, fieldName, strDisplayName) { }
    }

    public partial class SPFieldMultiChoice
    {
        private StringCollection choices;

        public SPFieldMultiChoice(SPFieldCollection fields, string fieldName, string strDisplayName) : base(fields, fieldName, strDisplayName) { }

        /// <summary>Writes the choices into the definition (CHOICES/CHOICE).</summary>
        internal override void BeforeUpdate()
        {
            if (choices == null)
                return;
            Definition.Elements("CHOICES").Remove();
            Definition.Add(new XElement("CHOICES", choices.Cast<string>().Select(c => new XElement("CHOICE", c))));
        }
    }

    public partial class SPFieldChoice
    {
        public SPFieldChoice(SPFieldCollection fields, string fieldName, string strDisplayName) : base(fields, fieldName, strDisplayName) { }
    }

    public partial class SPView
    {
        private SPViewFieldCollection viewFields;

        /// <summary>Writes the view's fields into its definition.</summary>
        public void Update()
        {
            lock (FarmStore.Sync)
            {
                XElement stored = FarmStore.Child(list.Element, "Views").Elements("View").FirstOrDefault(v => FarmStore.Attr(v, "ID") == FarmStore.Attr(definition, "ID"));
                if (stored == null)
                    throw new SPException("The view does not exist.");
                if (viewFields != null)
                {
                    stored.Elements("ViewFields").Remove();
                    stored.Add(new XElement("ViewFields", viewFields.Names.Select(n => new XElement("FieldRef", new XAttribute("Name", n)))));
                }
                FarmStore.Save();
            }
        }
    }

    public partial class SPViewFieldCollection
    {
        public void Add(string strField) { names.Add(strField); }
    }

    public partial class SPFileCollection
    {
        public SPFile Add(string urlOfFile, Stream file, bool overwrite)
        {
            var content = new MemoryStream();
            file.CopyTo(content);
            return Add(urlOfFile, content.ToArray(), overwrite);
        }
    }

    public partial class SPFile
    {
        public void Update() { FarmStore.Save(); }
    }
}
