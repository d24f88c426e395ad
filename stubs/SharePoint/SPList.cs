// Stand-in for SharePoint's lists and their schema (SPList, SPField and its kinds, SPContentType, SPView):
// a web's Lists/List elements of the farm file, each with Fields (SharePoint's own field schema XML),
// ContentTypes, Views and Items. Every list also has SharePoint's built-in fields (ID, Created, Author, ...).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    public enum SPBaseType { UnspecifiedBaseType = -1, GenericList = 0, DocumentLibrary = 1, Unused = 2, DiscussionBoard = 3, Survey = 4, Issue = 5 }

    public partial class SPListCollection : IEnumerable
    {
        private readonly SPWeb web;

        internal SPListCollection(SPWeb web) { this.web = web; }

        private List<SPList> Lists
        {
            get { return FarmStore.Child(web.Element, "Lists").Elements("List").Select(l => SPList.Create(l, web)).ToList(); }
        }

        public int Count { get { return Lists.Count; } }

        public SPList this[string strListName]
        {
            get
            {
                SPList list = Lists.FirstOrDefault(l => string.Equals(l.Title, strListName, StringComparison.OrdinalIgnoreCase));
                if (list == null)
                    throw new ArgumentException("List '" + strListName + "' does not exist at site with URL '" + web.Url + "'.");
                return list;
            }
        }

        public SPList this[Guid uniqueID]
        {
            get
            {
                SPList list = Lists.FirstOrDefault(l => l.ID == uniqueID);
                if (list == null)
                    throw new ArgumentException("List does not exist. The page you selected contains a list that does not exist.");
                return list;
            }
        }

        public SPList TryGetList(string listTitle)
        {
            return Lists.FirstOrDefault(l => string.Equals(l.Title, listTitle, StringComparison.OrdinalIgnoreCase));
        }

        public IEnumerator GetEnumerator() { return Lists.GetEnumerator(); }
    }

    public partial class SPList
    {
        private readonly FarmRef list;
        private readonly SPWeb web;

        internal SPList(XElement element, SPWeb web)
        {
            list = new FarmRef(element);
            this.web = web;
        }

        internal static SPList Create(XElement element, SPWeb web)
        {
            string template = FarmStore.Attr(element, "BaseTemplate");
            if (template == "109")
                return new SPPictureLibrary(element, web);
            if (FarmStore.Attr(element, "BaseType") == "DocumentLibrary" || template == "101")
                return new SPDocumentLibrary(element, web);
            return new SPList(element, web);
        }

        internal XElement Element { get { return list.E; } }

        internal IEnumerable<XElement> ItemElements { get { return FarmStore.Child(list.E, "Items").Elements("Item"); } }

        public Guid ID { get { return new Guid(FarmStore.Attr(list.E, "Id")); } }

        public string Title { get { return FarmStore.Attr(list.E, "Title"); } }

        public SPBaseType BaseType
        {
            get { return this is SPDocumentLibrary ? SPBaseType.DocumentLibrary : (SPBaseType)Enum.Parse(typeof(SPBaseType), FarmStore.Attr(list.E, "BaseType", "GenericList")); }
        }

        public bool EnableAttachments { get { return FarmStore.Attr(list.E, "EnableAttachments", BaseType == SPBaseType.DocumentLibrary ? "FALSE" : "TRUE").ToUpperInvariant() == "TRUE"; } }

        public bool EnableModeration { get { return FarmStore.Attr(list.E, "EnableModeration").ToUpperInvariant() == "TRUE"; } }

        public int WriteSecurity { get { return int.Parse(FarmStore.Attr(list.E, "WriteSecurity", "1")); } }

        /// <summary>Whether the list shows an external (BDC) entity: the list element names one.</summary>
        public bool HasExternalDataSource { get { return FarmStore.Attr(list.E, "Entity") != ""; } }

        public SPWeb ParentWeb { get { return web; } }

        public string ParentWebUrl { get { return web.ServerRelativeUrl; } }

        /// <summary>The list's folder URL relative to its web, e.g. Lists/Tasks or Shared Documents.</summary>
        internal string RootUrl { get { return FarmStore.Attr(list.E, "Url", (this is SPDocumentLibrary ? "" : "Lists/") + Title); } }

        internal string RootServerRelativeUrl { get { return web.ServerRelativeUrl.TrimEnd('/') + "/" + RootUrl; } }

        public SPFolder RootFolder { get { return new SPFolder(web, RootServerRelativeUrl); } }

        public SPFieldCollection Fields { get { return new SPFieldCollection(this); } }

        public SPContentTypeCollection ContentTypes { get { return new SPContentTypeCollection(this); } }

        public SPViewCollection Views { get { return new SPViewCollection(this); } }

        /// <summary>All items of the list, in every folder, without the folders.</summary>
        public SPListItemCollection Items
        {
            get { return new SPListItemCollection(this, ItemElements.Where(i => FarmStore.Attr(i, "FSObjType", "0") == "0").Select(i => new SPListItem(i, this)).ToList()); }
        }

        public SPListItem GetItemById(int id)
        {
            XElement item = ItemElements.FirstOrDefault(i => (int)i.Attribute("ID") == id);
            if (item == null)
                throw new ArgumentException("Item does not exist. It may have been deleted by another user.");
            return new SPListItem(item, this);
        }

        public SPListItemCollection GetItems(SPQuery query)
        {
            return new SPListItemCollection(this, query.Run(this));
        }

        public bool DoesUserHavePermissions(SPBasePermissions permissionMask)
        {
            return (SPPermissions.Effective(list.E, web) & permissionMask) == permissionMask;
        }

        /// <summary>SharePoint's built-in fields, which every list has beside those its Fields element declares.</summary>
        internal static readonly XElement[] BuiltInFields = new[]
        {
            "<Field ID='{1d22ea11-1e32-424e-89ab-9fedbadb6ce1}' Name='ID' DisplayName='ID' Type='Counter' ReadOnly='TRUE' />",
            "<Field ID='{03e45e84-1992-4d42-9116-26f756012634}' Name='ContentTypeId' DisplayName='Content Type ID' Type='ContentTypeId' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{c042a256-787d-4a6f-8a8a-cf6ab767f12d}' Name='ContentType' DisplayName='Content Type' Type='Computed' />",
            "<Field ID='{fa564e0f-0c70-4ab9-b863-0177e6ddd247}' Name='Title' DisplayName='Title' Type='Text' />",
            "<Field ID='{82642ec8-ef9b-478f-acf9-31f7d45fbc31}' Name='LinkTitle' DisplayName='Title' Type='Computed' ReadOnly='TRUE' />",
            "<Field ID='{28cf69c5-fa48-462a-b5cd-27b6f9d2bd5f}' Name='Modified' DisplayName='Modified' Type='DateTime' ReadOnly='TRUE' />",
            "<Field ID='{8c06beca-0777-48f7-91c7-6da68bc07b69}' Name='Created' DisplayName='Created' Type='DateTime' ReadOnly='TRUE' />",
            "<Field ID='{1df5e554-ec7e-46a6-901d-d85a3881cb18}' Name='Author' DisplayName='Created By' Type='User' List='UserInfo' ReadOnly='TRUE' />",
            "<Field ID='{d31655d1-1d5b-4511-95a1-7a09e9b75bf2}' Name='Editor' DisplayName='Modified By' Type='User' List='UserInfo' ReadOnly='TRUE' />",
            "<Field ID='{d4e44a66-ee3a-4d02-88c9-4ec5ff3f4cd5}' Name='owshiddenversion' DisplayName='owshiddenversion' Type='Integer' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{67df98f4-9dec-48ff-a553-29bece9c5bf4}' Name='Attachments' DisplayName='Attachments' Type='Attachments' />",
            "<Field ID='{8553196d-ec8d-4564-9861-3dbe931050c8}' Name='FileLeafRef' DisplayName='Name' Type='File' />",
            "<Field ID='{56605df6-8fa1-47e4-a04c-5b384d59609f}' Name='FileDirRef' DisplayName='Path' Type='Lookup' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{30bb605f-5bae-48fe-b4e3-1f81d9772af9}' Name='FSObjType' DisplayName='Item Type' Type='Lookup' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{ba3c27ee-4791-4867-8821-ff99000bac98}' Name='PermMask' DisplayName='Effective Permissions Mask' Type='Computed' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{dce8262a-3ae9-45aa-aab4-83bd75fb738a}' Name='_UIVersionString' DisplayName='Version' Type='Text' ReadOnly='TRUE' />",
            "<Field ID='{fdc3b2ed-5bf2-4835-a4bc-b885f3396a61}' Name='_ModerationStatus' DisplayName='Approval Status' Type='ModStat' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{34ad21eb-75bd-4544-8c73-0e08330291fe}' Name='_ModerationComments' DisplayName='Approver Comments' Type='Note' Hidden='TRUE' ReadOnly='TRUE' />",
            "<Field ID='{3881510a-4e4a-4ee8-b102-8ee8e2d0dd4b}' Name='CheckoutUser' DisplayName='Checked Out To' Type='User' List='UserInfo' ReadOnly='TRUE' />",
        }.Select(XElement.Parse).ToArray();

        /// <summary>The field definitions of the list: the built-in ones (unless declared) and the declared ones.</summary>
        internal List<XElement> FieldElements
        {
            get
            {
                List<XElement> declared = FarmStore.Child(list.E, "Fields").Elements("Field").ToList();
                // The built-in set here is short, so lists in this stub lack many hidden columns
                // that SharePoint lists carry, such as FileRef and UniqueId.
                var fields = BuiltInFields.Where(b => !declared.Any(d => FarmStore.Attr(d, "Name") == FarmStore.Attr(b, "Name"))).ToList();
                if (!EnableModeration)
                    fields.RemoveAll(f => FarmStore.Attr(f, "Name").StartsWith("_Moderation"));
                if (!(this is SPDocumentLibrary))
                    fields.RemoveAll(f => FarmStore.Attr(f, "Name") == "CheckoutUser");
                fields.AddRange(declared);
                return fields;
            }
        }
    }

    public partial class SPDocumentLibrary : SPList
    {
        internal SPDocumentLibrary(XElement element, SPWeb web) : base(element, web) { }
    }

    public partial class SPPictureLibrary : SPDocumentLibrary
    {
        internal SPPictureLibrary(XElement element, SPWeb web) : base(element, web) { }
    }

    public enum SPFieldType
    {
        Invalid = 0, Integer = 1, Text = 2, Note = 3, DateTime = 4, Counter = 5, Choice = 6, Lookup = 7, Boolean = 8,
        Number = 9, Currency = 10, URL = 11, Computed = 12, Threading = 13, Guid = 14, MultiChoice = 15, GridChoice = 16,
        Calculated = 17, File = 18, Attachments = 19, User = 20, Recurrence = 21, CrossProjectLink = 22, ModStat = 23,
        Error = 24, ContentTypeId = 25, PageSeparator = 26, ThreadIndex = 27, WorkflowStatus = 28, AllDayEvent = 29,
        WorkflowEventType = 30, MaxItems = 31
    }

    public enum SPRichTextMode { Compatible = 0, FullHtml = 1, HtmlAsXml = 2, ThemeHtml = 3 }

    public enum SPFieldUserSelectionMode { PeopleOnly = 0, PeopleAndGroups = 1 }

    /// <summary>A field of a list: its definition is SharePoint's own field schema element.</summary>
    public partial class SPField
    {
        internal readonly XElement Definition;
        internal readonly SPList List;

        internal SPField(XElement definition, SPList list)
        {
            Definition = definition;
            List = list;
        }

        internal static SPField Create(XElement definition, SPList list)
        {
            switch (FarmStore.Attr(definition, "Type"))
            {
                case "Choice": return new SPFieldChoice(definition, list);
                case "MultiChoice": return new SPFieldMultiChoice(definition, list);
                case "Lookup":
                case "LookupMulti": return new SPFieldLookup(definition, list);
                case "User":
                case "UserMulti": return new SPFieldUser(definition, list);
                case "Number":
                case "Currency": return new SPFieldNumber(definition, list);
                case "Note": return new SPFieldMultiLineText(definition, list);
                case "URL": return new SPFieldUrl(definition, list);
                case "BusinessData": return new SPBusinessDataField(definition, list);
                default: return new SPField(definition, list);
            }
        }

        internal bool Flag(string name) { return FarmStore.Attr(Definition, name).ToUpperInvariant() == "TRUE"; }

        public Guid Id { get { return new Guid(FarmStore.Attr(Definition, "ID", Guid.Empty.ToString())); } }

        public string InternalName { get { return FarmStore.Attr(Definition, "Name"); } }

        public string StaticName { get { return FarmStore.Attr(Definition, "StaticName", InternalName); } }

        public string Title { get { return FarmStore.Attr(Definition, "DisplayName", InternalName); } set { Definition.SetAttributeValue("DisplayName", value); } }

        public string Description { get { return FarmStore.Attr(Definition, "Description"); } }

        public string Group { get { return FarmStore.Attr(Definition, "Group"); } }

        public string DefaultValue { get { return Definition.Element("Default") == null ? null : Definition.Element("Default").Value; } set { Definition.SetElementValue("Default", value); } }

        public bool Hidden { get { return Flag("Hidden"); } }

        public bool ReadOnlyField { get { return Flag("ReadOnly"); } }

        public bool Required { get { return Flag("Required"); } set { Definition.SetAttributeValue("Required", value ? "TRUE" : "FALSE"); } }

        public bool? ShowInNewForm
        {
            get { return Definition.Attribute("ShowInNewForm") == null ? (bool?)null : Flag("ShowInNewForm"); }
        }

        public string TypeAsString { get { return FarmStore.Attr(Definition, "Type", "Text"); } }

        public SPFieldType Type
        {
            get
            {
                string type = TypeAsString;
                if (type == "LookupMulti") return SPFieldType.Lookup;
                if (type == "UserMulti") return SPFieldType.User;
                return Enum.TryParse(type, out SPFieldType parsed) ? parsed : SPFieldType.Invalid;
            }
            set { Definition.SetAttributeValue("Type", value.ToString()); }
        }

        public string SchemaXml { get { return Definition.ToString(SaveOptions.DisableFormatting); } }

        public override string ToString() { return Title; }
    }

    public partial class SPFieldMultiChoice : SPField
    {
        internal SPFieldMultiChoice(XElement definition, SPList list) : base(definition, list) { }

        public System.Collections.Specialized.StringCollection Choices
        {
            get
            {
                if (choices != null)
                    return choices;
                choices = new System.Collections.Specialized.StringCollection();
                choices.AddRange(Definition.Descendants("CHOICE").Select(c => c.Value).ToArray());
                return choices;
            }
        }

        public bool FillInChoice { get { return Flag("FillInChoice"); } }
    }

    public partial class SPFieldChoice : SPFieldMultiChoice
    {
        internal SPFieldChoice(XElement definition, SPList list) : base(definition, list) { }
    }

    public partial class SPFieldUrl : SPField
    {
        internal SPFieldUrl(XElement definition, SPList list) : base(definition, list) { }
    }

    public partial class SPFieldNumber : SPField
    {
        internal SPFieldNumber(XElement definition, SPList list) : base(definition, list) { }

        public bool ShowAsPercentage { get { return Flag("Percentage"); } }
    }

    public partial class SPFieldMultiLineText : SPField
    {
        internal SPFieldMultiLineText(XElement definition, SPList list) : base(definition, list) { }

        public bool RichText { get { return Flag("RichText"); } set { Definition.SetAttributeValue("RichText", value ? "TRUE" : "FALSE"); } }

        public SPRichTextMode RichTextMode
        {
            get { return Enum.TryParse(FarmStore.Attr(Definition, "RichTextMode"), out SPRichTextMode mode) ? mode : SPRichTextMode.Compatible; }
            set { Definition.SetAttributeValue("RichTextMode", value.ToString()); }
        }

        public bool AppendOnly { get { return Flag("AppendOnly"); } }
    }

    public partial class SPFieldLookup : SPField
    {
        internal SPFieldLookup(XElement definition, SPList list) : base(definition, list) { }

        /// <summary>The id (or, as the farm file may give it, the title) of the list looked up.</summary>
        public string LookupList { get { return FarmStore.Attr(Definition, "List"); } }

        public string LookupField { get { return FarmStore.Attr(Definition, "ShowField", "Title"); } set { Definition.SetAttributeValue("ShowField", value); } }

        public bool AllowMultipleValues { get { return Flag("Mult") || TypeAsString.EndsWith("Multi"); } }
    }

    public partial class SPFieldUser : SPFieldLookup
    {
        internal SPFieldUser(XElement definition, SPList list) : base(definition, list) { }

        public int SelectionGroup { get { return int.Parse(FarmStore.Attr(Definition, "UserSelectionScope", "0")); } }

        public SPFieldUserSelectionMode SelectionMode
        {
            get { return Enum.TryParse(FarmStore.Attr(Definition, "UserSelectionMode"), out SPFieldUserSelectionMode mode) ? mode : SPFieldUserSelectionMode.PeopleOnly; }
        }
    }

    public partial class SPFieldCollection : IEnumerable
    {
        private readonly List<SPField> fields;

        internal SPFieldCollection(SPList list)
        {
            fields = list.FieldElements.Select(f => SPField.Create(f, list)).ToList();
        }

        public int Count { get { return fields.Count; } }

        internal SPField Find(string name)
        {
            return fields.FirstOrDefault(f => f.InternalName == name)
                ?? fields.FirstOrDefault(f => f.Title == name)
                ?? fields.FirstOrDefault(f => string.Equals(f.InternalName, name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The field of that display name.</summary>
        public SPField this[string strDisplayName]
        {
            get
            {
                // If no display name matches, this falls back to Find, so an internal name also
                // finds a field here; SharePoint's own string indexer looks up only by display
                // name.
                SPField field = fields.FirstOrDefault(f => f.Title == strDisplayName) ?? Find(strDisplayName);
                if (field == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return field;
            }
        }

        public SPField this[Guid id]
        {
            get
            {
                SPField field = fields.FirstOrDefault(f => f.Id == id);
                if (field == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return field;
            }
        }

        public SPField this[int index] { get { return fields[index]; } }

        public SPField GetField(string strName)
        {
            SPField field = Find(strName);
            if (field == null)
                throw new ArgumentException("Field '" + strName + "' does not exist.");
            return field;
        }

        public bool ContainsField(string strName) { return Find(strName) != null; }

        public IEnumerator GetEnumerator() { return fields.GetEnumerator(); }
    }

    /// <summary>A lookup value as SharePoint writes it: "id;#text".</summary>
    public partial class SPFieldLookupValue
    {
        public SPFieldLookupValue() { }

        public SPFieldLookupValue(int lookupId, string lookupValue)
        {
            LookupId = lookupId;
            LookupValue = lookupValue;
        }

        public SPFieldLookupValue(string fieldValue)
        {
            if (string.IsNullOrEmpty(fieldValue))
                return;
            int separator = fieldValue.IndexOf(";#", StringComparison.Ordinal);
            if (separator < 0)
            {
                LookupId = int.Parse(fieldValue);
                return;
            }
            LookupId = int.Parse(fieldValue.Substring(0, separator));
            LookupValue = fieldValue.Substring(separator + 2);
        }

        public int LookupId { get; set; }

        public string LookupValue { get; set; }

        public override string ToString() { return LookupId + ";#" + (LookupValue ?? ""); }
    }

    public partial class SPFieldLookupValueCollection : List<SPFieldLookupValue>
    {
        public SPFieldLookupValueCollection() { }

        public SPFieldLookupValueCollection(string fieldValue)
        {
            string[] parts = (fieldValue ?? "").Split(new[] { ";#" }, StringSplitOptions.None);
            for (int i = 0; i < parts.Length; i += 2)
                if (parts[i] != "")
                    Add(new SPFieldLookupValue(int.Parse(parts[i]), i + 1 < parts.Length ? parts[i + 1] : ""));
        }

        public override string ToString() { return string.Join(";#", this.Select(v => v.ToString())); }
    }

    public partial class SPContentTypeId
    {
        private readonly string id;

        /// <summary>
        /// The id string is stored as given, without the format check that SharePoint's
        /// SPContentTypeId constructor makes, which throws on an id that is not a valid content
        /// type id.
        /// </summary>
        public SPContentTypeId(string id) { this.id = id; }

        public override string ToString() { return id; }
    }

    public partial class SPContentType
    {
        private readonly XElement definition;
        private readonly SPList list;

        internal SPContentType(XElement definition, SPList list)
        {
            this.definition = definition;
            this.list = list;
        }

        public SPContentTypeId Id { get { return new SPContentTypeId(FarmStore.Attr(definition, "ID")); } }

        public string Name { get { return FarmStore.Attr(definition, "Name"); } }

        public string NewFormUrl { get { return FarmStore.Attr(definition, "NewFormUrl"); } }

        public string EditFormUrl { get { return FarmStore.Attr(definition, "EditFormUrl"); } }

        public string DisplayFormUrl { get { return FarmStore.Attr(definition, "DisplayFormUrl"); } }

        public SPList ParentList { get { return list; } }
    }

    public partial class SPContentTypeCollection : IEnumerable
    {
        private readonly List<SPContentType> contentTypes;

        /// <summary>The list's content types; a list that declares none has Item (Document in a library) and Folder.</summary>
        internal SPContentTypeCollection(SPList list)
        {
            List<XElement> declared = FarmStore.Child(list.Element, "ContentTypes").Elements("ContentType").ToList();
            if (declared.Count == 0)
                declared = new List<XElement>
                {
                    list is SPDocumentLibrary ? new XElement("ContentType", new XAttribute("ID", "0x0101"), new XAttribute("Name", "Document"))
                        : new XElement("ContentType", new XAttribute("ID", "0x01"), new XAttribute("Name", "Item")),
                    new XElement("ContentType", new XAttribute("ID", "0x0120"), new XAttribute("Name", "Folder")),
                };
            contentTypes = declared.Select(c => new SPContentType(c, list)).ToList();
        }

        public int Count { get { return contentTypes.Count; } }

        public SPContentType this[int index] { get { return contentTypes[index]; } }

        public SPContentType this[string name]
        {
            get { return contentTypes.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public SPContentType this[SPContentTypeId id]
        {
            get { return contentTypes.FirstOrDefault(c => string.Equals(c.Id.ToString(), id.ToString(), StringComparison.OrdinalIgnoreCase)); }
        }

        public IEnumerator GetEnumerator() { return contentTypes.GetEnumerator(); }
    }

    /// <summary>A view: its Query holds the CAML Where/OrderBy, ViewFields the FieldRef names, RowLimit the page size.</summary>
    public partial class SPView
    {
        private readonly XElement definition;
        private readonly SPList list;

        internal SPView(XElement definition, SPList list)
        {
            this.definition = definition;
            this.list = list;
        }

        public Guid ID { get { return new Guid(FarmStore.Attr(definition, "ID", Guid.Empty.ToString())); } }

        public string Title { get { return FarmStore.Attr(definition, "Name"); } }

        public string Query
        {
            get { return definition.Element("Query") == null ? "" : string.Concat(definition.Element("Query").Nodes().Select(n => n.ToString(SaveOptions.DisableFormatting))); }
        }

        public SPViewFieldCollection ViewFields
        {
            get { return viewFields ?? (viewFields = new SPViewFieldCollection(definition.Elements("ViewFields").Elements("FieldRef").Select(f => FarmStore.Attr(f, "Name")))); }
        }

        public uint RowLimit { get { return uint.Parse(definition.Element("RowLimit") == null ? "0" : definition.Element("RowLimit").Value); } }

        public bool DefaultView { get { return FarmStore.Attr(definition, "DefaultView").ToUpperInvariant() == "TRUE"; } }

        /// <summary>The view page's URL relative to the web, e.g. Lists/Tasks/AllItems.aspx.</summary>
        public string Url
        {
            get { return list.RootUrl + "/" + (list is SPDocumentLibrary ? "Forms/" : "") + FarmStore.Attr(definition, "Url", Title.Replace(" ", "") + ".aspx"); }
        }

        public SPList ParentList { get { return list; } }
    }

    public partial class SPViewFieldCollection : IEnumerable
    {
        private readonly List<string> names;

        internal SPViewFieldCollection(IEnumerable<string> names) { this.names = names.ToList(); }

        public int Count { get { return names.Count; } }

        public string this[int index] { get { return names[index]; } }

        internal IEnumerable<string> Names { get { return names; } }

        public IEnumerator GetEnumerator() { return names.GetEnumerator(); }
    }

    public partial class SPViewCollection : IEnumerable
    {
        private readonly List<SPView> views;

        internal SPViewCollection(SPList list)
        {
            views = FarmStore.Child(list.Element, "Views").Elements("View").Select(v => new SPView(v, list)).ToList();
        }

        public int Count { get { return views.Count; } }

        public SPView this[string strViewName]
        {
            get
            {
                SPView view = views.FirstOrDefault(v => string.Equals(v.Title, strViewName, StringComparison.OrdinalIgnoreCase));
                if (view == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return view;
            }
        }

        public SPView this[Guid guid]
        {
            get
            {
                SPView view = views.FirstOrDefault(v => v.ID == guid);
                if (view == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return view;
            }
        }

        public IEnumerator GetEnumerator() { return views.GetEnumerator(); }
    }
}

namespace Microsoft.SharePoint
{
    /// <summary>An external data column (Type BusinessData): the entity and field it shows, the field holding the
    /// encoded identity (RelatedField), and its secondary fields (SecondaryFieldBdcNames, encoded).</summary>
    public partial class SPBusinessDataField : SPField
    {
        internal SPBusinessDataField(System.Xml.Linq.XElement definition, SPList list) : base(definition, list) { }

        public string EntityName { get { return FarmStore.Attr(Definition, "EntityName"); } }

        public string EntityNamespace { get { return FarmStore.Attr(Definition, "EntityNamespace"); } }

        public string BdcFieldName { get { return FarmStore.Attr(Definition, "BdcField"); } }

        public string RelatedField { get { return FarmStore.Attr(Definition, "RelatedField"); } }

        public string[] GetSecondaryFieldsNames()
        {
            return BDCSecondaryFieldNamesHelper.Decode(FarmStore.Attr(Definition, "SecondaryFieldBdcNames"));
        }
    }

    /// <summary>The secondary field names of an external data column as its schema stores them: URL-encoded, the
    /// count first, each name after ";#" (e.g. "2%3b%23City%3b%23Phone").</summary>
    public static class BDCSecondaryFieldNamesHelper
    {
        public static string[] Decode(string encodedNames)
        {
            string[] parts = Uri.UnescapeDataString(encodedNames ?? "").Split(new[] { ";#" }, StringSplitOptions.None);
            return parts.Skip(1).Where(p => p != "").ToArray();
        }
    }
}
