// Stand-in for SharePoint's list items, versions, attachments, folders and files (SPListItem, SPListItemVersion,
// SPAttachmentCollection, SPFolder, SPFile, ...). A list's Items/Item element (ID, FSObjType, Dir = folder path
// below the list's root) holds Value Field="internal name" elements, Versions/Version snapshots, Attachments and,
// in a library, the File (content in base 64). Values are kept as SharePoint writes them in text and typed on
// reading: numbers, dates, booleans; lookups and people as "id;#text".
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    public enum SPFileSystemObjectType { Invalid = -1, File = 0, Folder = 1, Web = 2 }

    public enum SPModerationStatusType { Approved = 0, Denied = 1, Pending = 2, Draft = 3, Scheduled = 4 }

    public enum SPCheckinType { MinorCheckIn = 0, MajorCheckIn = 1, OverwriteCheckIn = 2 }

    /// <summary>Reading and writing field values in their stored text form.</summary>
    internal static class SPFieldValues
    {
        internal const string DateFormat = "yyyy-MM-ddTHH:mm:ss";
        private static readonly CultureInfo US = new CultureInfo("en-US");

        internal static bool TryDate(string text, out DateTime value)
        {
            return DateTime.TryParseExact(text, new[] { DateFormat, "yyyy-MM-ddTHH:mm:ssZ", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm" }, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, out value)
                || DateTime.TryParse(text, US, DateTimeStyles.AllowWhiteSpaces, out value)
                || DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out value);
        }

        internal static bool TryNumber(string text, out double value)
        {
            return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out value)
                || double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out value);
        }

        /// <summary>The stored text of a value given to a field of that type.</summary>
        internal static string ToStored(SPField field, object value, SPWeb web)
        {
            if (value == null || (value is string && (string)value == ""))
                return null;
            string text = value is DateTime ? null : Convert.ToString(value, CultureInfo.InvariantCulture);
            switch (field.TypeAsString)
            {
                case "DateTime":
                    DateTime date;
                    if (value is DateTime)
                        date = ((DateTime)value).Kind == DateTimeKind.Utc ? ((DateTime)value).ToLocalTime() : (DateTime)value;
                    else if (!TryDate(text, out date))
                        throw new SPException("Invalid date/time value. A date/time field contains invalid data. Please check the value and try again.");
                    return date.ToString(DateFormat, CultureInfo.InvariantCulture);
                case "Number":
                case "Currency":
                    if (!TryNumber(text, out double number))
                        throw new SPException("Invalid number value. A number field contains invalid data. Please check the value and try again.");
                    return number.ToString("R", CultureInfo.InvariantCulture);
                case "Integer":
                case "Counter":
                    return ((int)TryInteger(text)).ToString(CultureInfo.InvariantCulture);
                case "Boolean":
                case "AllDayEvent":
                    string flag = text.Trim().ToLowerInvariant();
                    return flag == "1" || flag == "true" || flag == "yes" || flag == "-1" ? "1" : "0";
                case "Lookup":
                case "LookupMulti":
                case "User":
                case "UserMulti":
                    if (field.InternalName == "FileDirRef" || field.InternalName == "FSObjType")
                        return text;
                    var values = new SPFieldLookupValueCollection(text);
                    foreach (SPFieldLookupValue lookup in values)
                        lookup.LookupValue = LookupText(field, lookup.LookupId, web) ?? lookup.LookupValue;
                    return values.Count == 0 ? null : values.ToString();
                default:
                    return text;
            }
        }

        private static int TryInteger(string text)
        {
            if (!TryNumber(text, out double number))
                throw new SPException("Invalid number value. A number field contains invalid data. Please check the value and try again.");
            return (int)number;
        }

        /// <summary>The text a lookup shows for that id: the user's name, or the show field of the looked-up item.</summary>
        internal static string LookupText(SPField field, int id, SPWeb web)
        {
            try
            {
                if (field is SPFieldUser || field.TypeAsString.StartsWith("User"))
                {
                    XElement principal = FarmStore.Child(web.SiteElement, "Users").Elements("User").Concat(FarmStore.Child(web.SiteElement, "Groups").Elements("Group"))
                        .FirstOrDefault(p => (int)p.Attribute("ID") == id);
                    return principal == null ? null : FarmStore.Attr(principal, "Name", FarmStore.Attr(principal, "LoginName"));
                }
                SPList list = LookupList(field as SPFieldLookup, web);
                if (list == null)
                    return null;
                SPListItem item = list.GetItemById(id);
                return Convert.ToString(item[((SPFieldLookup)field).LookupField], CultureInfo.InvariantCulture);
            }
            catch (ArgumentException)
            {
                return null;
            }
        }

        internal static SPList LookupList(SPFieldLookup field, SPWeb web)
        {
            if (field == null || field.LookupList == "")
                return null;
            if (Guid.TryParse(field.LookupList, out Guid id))
                return web.Lists.Cast<SPList>().FirstOrDefault(l => l.ID == id);
            return web.Lists.TryGetList(field.LookupList);
        }

        /// <summary>The typed value of the stored text, as SharePoint hands it out.</summary>
        internal static object FromStored(SPField field, string text, bool universalTime)
        {
            if (string.IsNullOrEmpty(text))
                return null;
            switch (field.TypeAsString)
            {
                case "DateTime":
                    DateTime date = DateTime.SpecifyKind(DateTime.ParseExact(text, DateFormat, CultureInfo.InvariantCulture), DateTimeKind.Local);
                    return universalTime ? date.ToUniversalTime() : date;
                case "Number":
                case "Currency":
                    return double.Parse(text, CultureInfo.InvariantCulture);
                case "Integer":
                case "Counter":
                case "ModStat":
                    return int.Parse(text, CultureInfo.InvariantCulture);
                case "Boolean":
                case "AllDayEvent":
                case "Attachments":
                    return text == "1";
                default:
                    return text;
            }
        }
    }

    public partial class SPListItem
    {
        private readonly SPList list;
        private FarmRef item;
        private readonly Dictionary<string, string> pending = new Dictionary<string, string>();
        private readonly List<KeyValuePair<string, byte[]>> pendingAttachments = new List<KeyValuePair<string, byte[]>>();
        private readonly string newDir;
        private readonly SPFileSystemObjectType newType;

        internal SPListItem(XElement element, SPList list)
        {
            item = new FarmRef(element);
            this.list = list;
        }

        /// <summary>A new item, written by its first Update.</summary>
        internal SPListItem(SPList list, string dir, SPFileSystemObjectType type)
        {
            this.list = list;
            newDir = dir;
            newType = type;
        }

        internal XElement Element { get { return item == null ? null : item.E; } }

        internal string Dir { get { return item == null ? newDir : FarmStore.Attr(item.E, "Dir"); } }

        public int ID { get { return item == null ? 0 : (int)item.E.Attribute("ID"); } }

        public Guid UniqueId { get { return new Guid(FarmStore.Attr(item.E, "UniqueId", Guid.Empty.ToString())); } }

        public SPFileSystemObjectType FileSystemObjectType
        {
            get { return item == null ? newType : (SPFileSystemObjectType)int.Parse(FarmStore.Attr(item.E, "FSObjType", "0")); }
        }

        public SPList ParentList { get { return list; } }

        public SPWeb Web { get { return list.ParentWeb; } }

        public SPFieldCollection Fields { get { return list.Fields; } }

        public string Name { get { return Raw("FileLeafRef") ?? Raw("Title") ?? ""; } }

        public string Title { get { return Raw("Title") ?? ""; } }

        public string Url { get { return list.RootUrl + "/" + (Dir == "" ? "" : Dir + "/") + (list is SPDocumentLibrary || FileSystemObjectType == SPFileSystemObjectType.Folder ? Name : ID + "_.000"); } }

        public SPContentType ContentType
        {
            get
            {
                string id = Raw("ContentTypeId");
                return list.ContentTypes.Cast<SPContentType>().FirstOrDefault(c => c.Id.ToString() == id);
            }
        }

        /// <summary>The stored text of a field: pending change, computed system value, or the Value element.</summary>
        internal string Raw(string name)
        {
            if (pending.TryGetValue(name, out string changed))
                return changed;
            switch (name)
            {
                case "ID": return item == null ? null : ID.ToString(CultureInfo.InvariantCulture);
                case "FSObjType": return ((int)FileSystemObjectType).ToString(CultureInfo.InvariantCulture);
                case "FileDirRef": return list.RootServerRelativeUrl + (Dir == "" ? "" : "/" + Dir);
                case "LinkTitle": return Raw("Title");
                case "ContentType": return ContentTypeOf(Raw("ContentTypeId"));
                case "ContentTypeId":
                    string stored = Stored(name);
                    if (stored != null)
                        return stored;
                    SPContentTypeCollection types = list.ContentTypes;
                    bool folder = FileSystemObjectType == SPFileSystemObjectType.Folder;
                    return types.Cast<SPContentType>().Select(c => c.Id.ToString()).FirstOrDefault(c => c.StartsWith("0x0120") == folder) ?? types[0].Id.ToString();
                case "PermMask": return item == null ? null : "0x" + ((ulong)SPPermissions.Effective(item.E, Web)).ToString("x16");
                case "Attachments": return item == null ? "0" : (item.E.Elements("Attachments").Elements("Attachment").Any() ? "1" : "0");
                case "owshiddenversion": return Stored(name) ?? (item == null ? null : "1");
                case "_UIVersionString":
                    int version = Versions.Count == 0 ? 512 : Versions[0].VersionId;
                    return (version / 512) + "." + (version % 512);
                case "CheckoutUser":
                    string user = item?.E.Element("File") == null ? "" : FarmStore.Attr(item.E.Element("File"), "CheckedOutTo");
                    return user == "" ? null : user + ";#" + SPFieldValues.LookupText(Fields.GetField("CheckoutUser"), int.Parse(user), Web);
                default: return Stored(name);
            }
        }

        private string ContentTypeOf(string id)
        {
            SPContentType type = list.ContentTypes.Cast<SPContentType>().FirstOrDefault(c => c.Id.ToString() == id);
            return type == null ? null : type.Name;
        }

        private string Stored(string name)
        {
            if (item == null)
                return null;
            XElement value = item.E.Elements("Value").FirstOrDefault(v => FarmStore.Attr(v, "Field") == name);
            return value == null ? null : value.Value;
        }

        public object this[string fieldName]
        {
            get
            {
                SPField field = Fields.Find(fieldName);
                if (field == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return SPFieldValues.FromStored(field, Raw(field.InternalName), false);
            }
            set
            {
                SPField field = Fields.Find(fieldName);
                if (field == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                pending[field.InternalName] = SPFieldValues.ToStored(field, value, Web);
            }
        }

        public object this[Guid fieldId]
        {
            get { return this[Fields[fieldId].InternalName]; }
            set { this[Fields[fieldId].InternalName] = value; }
        }

        public SPListItemVersionCollection Versions
        {
            get
            {
                if (Web.Disposed)
                    throw new InvalidOperationException("The web of this item has been disposed.");
                return new SPListItemVersionCollection(this);
            }
        }

        public SPAttachmentCollection Attachments { get { return new SPAttachmentCollection(this); } }

        /// <summary>The document of a library item; null for list items and folders.</summary>
        public SPFile File
        {
            get { return item != null && list is SPDocumentLibrary && FileSystemObjectType == SPFileSystemObjectType.File ? new SPFile(this) : null; }
        }

        public SPFolder Folder
        {
            get { return FileSystemObjectType == SPFileSystemObjectType.Folder ? new SPFolder(Web, list.RootServerRelativeUrl + "/" + (Dir == "" ? "" : Dir + "/") + Name) : null; }
        }

        /// <summary>Null where the list has no content approval (EnableModeration).</summary>
        public SPModerationInformation ModerationInformation { get { return list.EnableModeration ? new SPModerationInformation(this) : null; } }

        internal void SetPending(string name, string value) { pending[name] = value; }

        internal void AddPendingAttachment(string name, byte[] data) { pendingAttachments.Add(new KeyValuePair<string, byte[]>(name, data)); }

        public bool DoesUserHavePermissions(SPBasePermissions permissionMask)
        {
            return (SPPermissions.Effective(item == null ? list.Element : item.E, Web) & permissionMask) == permissionMask;
        }

        /// <summary>Writes the changes as a new version, stamped with the current user and time.</summary>
        public void Update() { Write(true, true); }

        public void SystemUpdate() { Write(false, false); }

        public void SystemUpdate(bool incrementListItemVersion) { Write(false, incrementListItemVersion); }

        internal void Write(bool stamp, bool newVersion)
        {
            lock (FarmStore.Sync)
            {
                string now = DateTime.Now.ToString(SPFieldValues.DateFormat, CultureInfo.InvariantCulture);
                SPUser user = Web.CurrentUser;
                string userValue = user.ID + ";#" + user.Name;
                bool created = item == null;
                if (created)
                {
                    XElement listElement = list.Element;
                    XElement items = FarmStore.Child(listElement, "Items");
                    int id = Math.Max(FarmStore.NextNumber(items.Elements("Item"), "ID"), (int?)listElement.Attribute("NextID") ?? 1);
                    listElement.SetAttributeValue("NextID", id + 1);
                    var element = new XElement("Item", new XAttribute("ID", id), new XAttribute("UniqueId", Guid.NewGuid()),
                        new XAttribute("FSObjType", (int)newType), new XAttribute("Dir", newDir ?? ""));
                    items.Add(element);
                    item = new FarmRef(element);
                    if (newType == SPFileSystemObjectType.Folder && !pending.ContainsKey("FileLeafRef"))
                        pending["FileLeafRef"] = pending.TryGetValue("Title", out string title) ? title : id.ToString(CultureInfo.InvariantCulture);
                    if (!pending.ContainsKey("ContentTypeId"))
                        pending["ContentTypeId"] = Raw("ContentTypeId");
                    if (list.EnableModeration && !pending.ContainsKey("_ModerationStatus"))
                        pending["_ModerationStatus"] = ((int)SPModerationStatusType.Pending).ToString(CultureInfo.InvariantCulture);
                    pending["Created"] = now;
                    pending["Author"] = userValue;
                    stamp = true;
                    newVersion = true;
                }
                if (stamp)
                {
                    pending["Modified"] = now;
                    pending["Editor"] = userValue;
                }
                XElement current = item.E;
                var changes = new Dictionary<string, string>(pending);
                changes.Remove("owshiddenversion");
                int hiddenVersion = created ? 0 : int.Parse(Stored("owshiddenversion") ?? "1");
                pending.Clear();
                foreach (KeyValuePair<string, string> change in changes)
                    SetValue(current, change.Key, change.Value);
                SetValue(current, "owshiddenversion", (hiddenVersion + 1).ToString(CultureInfo.InvariantCulture));
                foreach (KeyValuePair<string, byte[]> attachment in pendingAttachments)
                    SPAttachmentCollection.Write(current, attachment.Key, attachment.Value);
                pendingAttachments.Clear();
                XElement versions = FarmStore.Child(current, "Versions");
                XElement latest = versions.Elements("Version").LastOrDefault();
                int versionId = latest == null ? 512 : (int)latest.Attribute("VersionId");
                // This stub bumps the major version on every Update and keeps each snapshot, even
                // where the list has versioning switched off (it never reads EnableVersioning) and
                // even where minor versions are enabled. SharePoint differs in both cases. With
                // versioning off, it keeps only the current version. With minor versions on, an
                // Update of a library item adds a minor version rather than a major one.
                if (newVersion && latest != null)
                    versionId = (versionId / 512 + 1) * 512;
                Snapshot(current, versionId, newVersion || latest == null ? null : latest);
                FarmStore.Save();
            }
        }

        /// <summary>Records the item's values as the version of that id (replacing the given one).</summary>
        internal static void Snapshot(XElement current, int versionId, XElement replace)
        {
            var version = new XElement("Version", new XAttribute("VersionId", versionId), current.Elements("Value").Select(v => new XElement(v)));
            if (replace != null)
                replace.ReplaceWith(version);
            else
                FarmStore.Child(current, "Versions").Add(version);
        }

        internal static void SetValue(XElement element, string name, string value)
        {
            XElement stored = element.Elements("Value").FirstOrDefault(v => FarmStore.Attr(v, "Field") == name);
            if (value == null)
                stored?.Remove();
            else if (stored == null)
                element.Add(new XElement("Value", new XAttribute("Field", name), value));
            else
                stored.Value = value;
        }

        public void Delete()
        {
            lock (FarmStore.Sync)
            {
                XElement element = item.E;
                if (FileSystemObjectType == SPFileSystemObjectType.Folder)
                {
                    string path = (Dir == "" ? "" : Dir + "/") + Name;
                    list.ItemElements.Where(i => FarmStore.Attr(i, "Dir") == path || FarmStore.Attr(i, "Dir").StartsWith(path + "/")).Remove();
                }
                element.Remove();
                FarmStore.Save();
            }
        }

        /// <summary>Moves the item to the recycle bin (the web's RecycleBin element) and returns the bin entry's id.</summary>
        public Guid Recycle()
        {
            lock (FarmStore.Sync)
            {
                Guid id = Guid.NewGuid();
                XElement bin = FarmStore.Child(Web.Element, "RecycleBin");
                bin.Add(new XElement("Deleted", new XAttribute("Id", id), new XAttribute("List", list.ID), new XElement(item.E)));
                Delete();
                return id;
            }
        }
    }

    public partial class SPListItemCollection : IEnumerable
    {
        private readonly SPList list;
        private readonly List<SPListItem> items;

        internal SPListItemCollection(SPList list, List<SPListItem> items)
        {
            this.list = list;
            this.items = items;
        }

        public int Count { get { return items.Count; } }

        public SPListItem this[int index] { get { return items[index]; } }

        public SPList List { get { return list; } }

        public SPListItem Add() { return Add("", SPFileSystemObjectType.File); }

        /// <summary>A new item in that folder (server-relative URL, or a path below the list's root).</summary>
        public SPListItem Add(string folderUrl, SPFileSystemObjectType underlyingObjectType)
        {
            string dir = (folderUrl ?? "").Trim('/');
            string root = list.RootServerRelativeUrl.Trim('/');
            if (dir.Equals(root, StringComparison.OrdinalIgnoreCase))
                dir = "";
            else if (dir.StartsWith(root + "/", StringComparison.OrdinalIgnoreCase))
                dir = dir.Substring(root.Length + 1);
            var item = new SPListItem(list, dir, underlyingObjectType);
            items.Add(item);
            return item;
        }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public partial class SPListItemVersion
    {
        private readonly XElement version;
        private readonly SPListItem item;

        internal SPListItemVersion(XElement version, SPListItem item)
        {
            this.version = version;
            this.item = item;
        }

        public int VersionId { get { return (int)version.Attribute("VersionId"); } }

        public string VersionLabel { get { return (VersionId / 512) + "." + (VersionId % 512); } }

        public SPFieldCollection Fields { get { return item.Fields; } }

        public SPListItem ListItem { get { return item; } }

        /// <summary>The value the field had in this version; dates come in universal time, as SharePoint's do.</summary>
        public object this[string fieldName]
        {
            get
            {
                SPField field = Fields.Find(fieldName);
                if (field == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                string text;
                if (field.InternalName == "ID")
                    text = item.ID.ToString(CultureInfo.InvariantCulture);
                else if (field.InternalName == "_UIVersionString")
                    text = VersionLabel;
                else if (field.InternalName == "owshiddenversion" || field.Type == SPFieldType.Computed || field.InternalName.StartsWith("File") || field.InternalName == "FSObjType")
                    text = item.Raw(field.InternalName);
                else
                    text = version.Elements("Value").Where(v => FarmStore.Attr(v, "Field") == field.InternalName).Select(v => v.Value).FirstOrDefault();
                return SPFieldValues.FromStored(field, text, true);
            }
        }
    }

    public partial class SPListItemVersionCollection : IEnumerable
    {
        private readonly List<SPListItemVersion> versions;

        /// <summary>The item's versions, newest first; an item the farm file gives without versions has its values as version 1.0.</summary>
        internal SPListItemVersionCollection(SPListItem item)
        {
            XElement element = item.Element;
            List<XElement> stored = element == null ? new List<XElement>() : element.Elements("Versions").Elements("Version").Reverse().ToList();
            if (stored.Count == 0 && element != null)
                stored.Add(new XElement("Version", new XAttribute("VersionId", 512), element.Elements("Value").Select(v => new XElement(v))));
            versions = stored.Select(v => new SPListItemVersion(v, item)).ToList();
        }

        public int Count { get { return versions.Count; } }

        public SPListItemVersion this[int index] { get { return versions[index]; } }

        public SPListItemVersion GetVersionFromID(int versionId)
        {
            return versions.FirstOrDefault(v => v.VersionId == versionId);
        }

        public IEnumerator GetEnumerator() { return versions.GetEnumerator(); }
    }

    /// <summary>The attachments of a list item: its Attachments/Attachment Name elements (content in base 64).</summary>
    public partial class SPAttachmentCollection : IEnumerable
    {
        private readonly SPListItem item;

        internal SPAttachmentCollection(SPListItem item) { this.item = item; }

        private List<string> Names
        {
            get { return item.Element == null ? new List<string>() : item.Element.Elements("Attachments").Elements("Attachment").Select(a => FarmStore.Attr(a, "Name")).ToList(); }
        }

        public int Count { get { return Names.Count; } }

        public string this[int index] { get { return Names[index]; } }

        public string UrlPrefix
        {
            get { return item.Web.Url + "/" + item.ParentList.RootUrl + "/Attachments/" + item.ID + "/"; }
        }

        internal static void Write(XElement element, string name, byte[] data)
        {
            XElement attachments = FarmStore.Child(element, "Attachments");
            if (attachments.Elements("Attachment").Any(a => string.Equals(FarmStore.Attr(a, "Name"), name, StringComparison.OrdinalIgnoreCase)))
                throw new SPException("Failed to add an attachment: a file with the name " + name + " already exists.");
            attachments.Add(new XElement("Attachment", new XAttribute("Name", name), Convert.ToBase64String(data)));
        }

        public void Add(string leafName, byte[] data)
        {
            if (!item.ParentList.EnableAttachments)
                throw new SPException("Attachments are disabled for this list.");
            if (item.Element == null)
            {
                item.AddPendingAttachment(leafName, data);
                return;
            }
            lock (FarmStore.Sync)
            {
                Write(item.Element, leafName, data);
                FarmStore.Save();
            }
        }

        public void Delete(string leafName)
        {
            lock (FarmStore.Sync)
            {
                XElement attachment = item.Element.Elements("Attachments").Elements("Attachment").FirstOrDefault(a => string.Equals(FarmStore.Attr(a, "Name"), leafName, StringComparison.OrdinalIgnoreCase));
                if (attachment == null)
                    throw new ArgumentException("The file " + leafName + " does not exist.");
                attachment.Remove();
                FarmStore.Save();
            }
        }

        public void Recycle(string leafName)
        {
            lock (FarmStore.Sync)
            {
                XElement attachment = item.Element.Elements("Attachments").Elements("Attachment").FirstOrDefault(a => string.Equals(FarmStore.Attr(a, "Name"), leafName, StringComparison.OrdinalIgnoreCase));
                if (attachment == null)
                    throw new ArgumentException("The file " + leafName + " does not exist.");
                FarmStore.Child(item.Web.Element, "RecycleBin").Add(new XElement("Deleted", new XAttribute("Id", Guid.NewGuid()), new XAttribute("List", item.ParentList.ID),
                    new XAttribute("Item", item.ID), new XElement(attachment)));
                attachment.Remove();
                FarmStore.Save();
            }
        }

        public IEnumerator GetEnumerator() { return Names.GetEnumerator(); }
    }

    public partial class SPModerationInformation
    {
        private readonly SPListItem item;

        internal SPModerationInformation(SPListItem item) { this.item = item; }

        public SPModerationStatusType Status
        {
            get { return (SPModerationStatusType)int.Parse(item.Raw("_ModerationStatus") ?? "0"); }
            set { item.SetPending("_ModerationStatus", ((int)value).ToString(CultureInfo.InvariantCulture)); }
        }

        public string Comment
        {
            get { return item.Raw("_ModerationComments") ?? ""; }
            set { item.SetPending("_ModerationComments", value); }
        }
    }

    /// <summary>A folder: a list's root folder, a folder item below it, or the Attachments folders of a list.</summary>
    public partial class SPFolder
    {
        private readonly SPWeb web;
        private readonly string serverRelativeUrl;

        internal SPFolder(SPWeb web, string serverRelativeUrl)
        {
            this.web = web;
            this.serverRelativeUrl = serverRelativeUrl.TrimEnd('/');
        }

        /// <summary>The list holding the folder and the folder's path below the list's root.</summary>
        internal SPList Locate(out string path)
        {
            path = null;
            foreach (SPList list in web.Lists)
                if (SPAddress.Under(serverRelativeUrl, list.RootServerRelativeUrl))
                {
                    path = serverRelativeUrl.Length > list.RootServerRelativeUrl.Length ? serverRelativeUrl.Substring(list.RootServerRelativeUrl.Length + 1) : "";
                    return list;
                }
            return null;
        }

        public bool Exists
        {
            get
            {
                SPList list = Locate(out string path);
                return list != null && (path == "" || IsAttachmentsPath(list, path) || list.ItemElements.Any(i => FarmStore.Attr(i, "FSObjType") == "1" && ItemPath(list, i) == path));
            }
        }

        private static bool IsAttachmentsPath(SPList list, string path)
        {
            return !(list is SPDocumentLibrary) && (path == "Attachments" || path.StartsWith("Attachments/"));
        }

        internal static string ItemPath(SPList list, XElement item)
        {
            string dir = FarmStore.Attr(item, "Dir");
            return (dir == "" ? "" : dir + "/") + new SPListItem(item, list).Name;
        }

        public string Name { get { return serverRelativeUrl.Substring(serverRelativeUrl.LastIndexOf('/') + 1); } }

        public string ServerRelativeUrl { get { return serverRelativeUrl; } }

        public string Url
        {
            get
            {
                string webUrl = web.ServerRelativeUrl.TrimEnd('/');
                return serverRelativeUrl.Length > webUrl.Length ? serverRelativeUrl.Substring(webUrl.Length + 1) : "";
            }
        }

        public Guid ParentListId
        {
            get
            {
                SPList list = Locate(out string path);
                return list == null ? Guid.Empty : list.ID;
            }
        }

        internal SPListItem FolderItem
        {
            get
            {
                SPList list = Locate(out string path);
                XElement item = list?.ItemElements.FirstOrDefault(i => FarmStore.Attr(i, "FSObjType") == "1" && ItemPath(list, i) == path);
                return item == null ? null : new SPListItem(item, list);
            }
        }

        public SPListItem Item { get { return FolderItem; } }

        public SPFileCollection Files { get { return new SPFileCollection(this, web); } }

        public SPFolderCollection SubFolders
        {
            get
            {
                SPList list = Locate(out string path);
                var folders = new List<SPFolder>();
                if (list != null && IsAttachmentsPath(list, path))
                {
                    if (path == "Attachments")
                        folders.AddRange(list.ItemElements.Where(i => i.Elements("Attachments").Elements("Attachment").Any())
                            .Select(i => new SPFolder(web, serverRelativeUrl + "/" + (int)i.Attribute("ID"))));
                }
                else if (list != null)
                {
                    if (path == "" && !(list is SPDocumentLibrary))
                        folders.Add(new SPFolder(web, serverRelativeUrl + "/Attachments"));
                    folders.AddRange(list.ItemElements.Where(i => FarmStore.Attr(i, "FSObjType") == "1" && FarmStore.Attr(i, "Dir") == path)
                        .Select(i => new SPFolder(web, list.RootServerRelativeUrl + "/" + ItemPath(list, i))));
                }
                return new SPFolderCollection(folders);
            }
        }

        internal SPWeb Web { get { return web; } }
    }

    public partial class SPFolderCollection : IEnumerable
    {
        private readonly List<SPFolder> folders;

        internal SPFolderCollection(List<SPFolder> folders) { this.folders = folders; }

        public int Count { get { return folders.Count; } }

        public SPFolder this[string urlOfFolder]
        {
            get
            {
                SPFolder folder = folders.FirstOrDefault(f => string.Equals(f.Name, urlOfFolder, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(f.ServerRelativeUrl, urlOfFolder.TrimEnd('/'), StringComparison.OrdinalIgnoreCase) || string.Equals(f.Url, urlOfFolder.Trim('/'), StringComparison.OrdinalIgnoreCase));
                if (folder == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return folder;
            }
        }

        public SPFolder this[int index] { get { return folders[index]; } }

        public IEnumerator GetEnumerator() { return folders.GetEnumerator(); }
    }

    /// <summary>A document (the File element of a library item) or an attachment of a list item.</summary>
    public partial class SPFile
    {
        private readonly SPListItem item;
        private readonly SPListItem owner;
        private readonly string attachmentName;
        private readonly SPWeb web;
        private readonly string missingUrl;

        internal SPFile(SPListItem item)
        {
            this.item = item;
            web = item.Web;
        }

        private SPFile(SPListItem owner, string attachmentName)
        {
            this.owner = owner;
            this.attachmentName = attachmentName;
            web = owner.Web;
        }

        /// <summary>A file that does not exist (Exists is false).</summary>
        internal SPFile(SPWeb web, string serverRelativeUrl)
        {
            this.web = web;
            missingUrl = serverRelativeUrl;
        }

        internal static SPFile Find(SPWeb web, string serverRelativeUrl)
        {
            int slash = serverRelativeUrl.LastIndexOf('/');
            var folder = new SPFolder(web, serverRelativeUrl.Substring(0, Math.Max(slash, 0)));
            return folder.Files.Find(serverRelativeUrl.Substring(slash + 1));
        }

        internal static SPFile Attachment(SPListItem owner, string name) { return new SPFile(owner, name); }

        public bool Exists { get { return missingUrl == null; } }

        private XElement Content
        {
            get
            {
                if (missingUrl != null)
                    throw new System.IO.FileNotFoundException("File Not Found.", missingUrl);
                if (item != null)
                    return FarmStore.Child(item.Element, "File");
                return owner.Element.Elements("Attachments").Elements("Attachment").First(a => string.Equals(FarmStore.Attr(a, "Name"), attachmentName, StringComparison.OrdinalIgnoreCase));
            }
        }

        public string Name { get { return missingUrl != null ? missingUrl.Substring(missingUrl.LastIndexOf('/') + 1) : item != null ? item.Name : attachmentName; } }

        /// <summary>The URL relative to the web.</summary>
        public string Url
        {
            get
            {
                if (missingUrl != null)
                    return new SPFolder(web, missingUrl).Url;
                if (item != null)
                    return item.Url;
                return owner.ParentList.RootUrl + "/Attachments/" + owner.ID + "/" + attachmentName;
            }
        }

        public string ServerRelativeUrl { get { return web.ServerRelativeUrl.TrimEnd('/') + "/" + Url; } }

        public long Length { get { return Convert.FromBase64String(Content.Value).LongLength; } }

        public byte[] OpenBinary() { return Convert.FromBase64String(Content.Value); }

        public SPListItem Item { get { return item; } }

        public Guid UniqueId
        {
            get
            {
                XElement content = Content;
                if (content.Attribute("UniqueId") == null)
                    content.SetAttributeValue("UniqueId", Guid.NewGuid());
                return new Guid(FarmStore.Attr(content, "UniqueId"));
            }
        }

        public SPUser CheckedOutByUser
        {
            get
            {
                string id = FarmStore.Attr(Content, "CheckedOutTo");
                return id == "" ? null : web.AllUsers.GetByID(int.Parse(id));
            }
        }

        public void CheckOut()
        {
            lock (FarmStore.Sync)
            {
                SPUser holder = CheckedOutByUser;
                if (holder != null)
                    throw new SPException("The file \"" + Url + "\" is checked out for editing by " + holder.Name + ".");
                Content.SetAttributeValue("CheckedOutTo", web.CurrentUser.ID);
                FarmStore.Save();
            }
        }

        /// <summary>Checks the file in as a new minor or major version.</summary>
        public void CheckIn(string comment, SPCheckinType checkinType)
        {
            lock (FarmStore.Sync)
            {
                if (CheckedOutByUser == null)
                    throw new SPException("The file \"" + Url + "\" is not checked out. You must first check out this document before making changes.");
                XElement content = Content;
                content.SetAttributeValue("CheckedOutTo", null);
                content.SetAttributeValue("CheckInComment", comment);
                XElement element = item.Element;
                XElement latest = FarmStore.Child(element, "Versions").Elements("Version").LastOrDefault();
                int versionId = latest == null ? 0 : (int)latest.Attribute("VersionId");
                versionId = checkinType == SPCheckinType.MinorCheckIn ? versionId + 1 : (versionId / 512 + 1) * 512;
                SPListItem.Snapshot(element, versionId, checkinType == SPCheckinType.OverwriteCheckIn ? latest : null);
                FarmStore.Save();
            }
        }

        public void Approve(string comment) { Moderate(SPModerationStatusType.Approved, comment); }

        public void Deny(string comment) { Moderate(SPModerationStatusType.Denied, comment); }

        private void Moderate(SPModerationStatusType status, string comment)
        {
            if (!item.ParentList.EnableModeration)
                throw new SPException("Content approval is not enabled for the list.");
            item.ModerationInformation.Status = status;
            item.ModerationInformation.Comment = comment;
            item.SystemUpdate(false);
        }
    }

    public partial class SPFileCollection : IEnumerable
    {
        private readonly SPFolder folder;
        private readonly SPWeb web;

        internal SPFileCollection(SPFolder folder, SPWeb web)
        {
            this.folder = folder;
            this.web = web;
        }

        private List<SPFile> Files
        {
            get
            {
                SPList list = folder.Locate(out string path);
                if (list == null)
                    return new List<SPFile>();
                if (!(list is SPDocumentLibrary) && path.StartsWith("Attachments/"))
                {
                    XElement owner = list.ItemElements.FirstOrDefault(i => ((string)i.Attribute("ID")) == path.Substring("Attachments/".Length));
                    return owner == null ? new List<SPFile>() : owner.Elements("Attachments").Elements("Attachment")
                        .Select(a => SPFile.Attachment(new SPListItem(owner, list), FarmStore.Attr(a, "Name"))).ToList();
                }
                return list.ItemElements.Where(i => FarmStore.Attr(i, "FSObjType", "0") == "0" && FarmStore.Attr(i, "Dir") == path && i.Element("File") != null)
                    .Select(i => new SPListItem(i, list).File).Where(f => f != null).ToList();
            }
        }

        internal SPFile Find(string name)
        {
            return Files.FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public int Count { get { return Files.Count; } }

        public SPFile this[string urlOfFile]
        {
            get
            {
                SPFile file = Find(urlOfFile.Substring(urlOfFile.LastIndexOf('/') + 1));
                if (file == null)
                    throw new ArgumentException("Value does not fall within the expected range.");
                return file;
            }
        }

        public SPFile this[int index] { get { return Files[index]; } }

        /// <summary>Adds the document to the library folder (replacing one of that name when overwrite is set).</summary>
        public SPFile Add(string urlOfFile, byte[] file, bool overwrite)
        {
            string name = urlOfFile.Substring(urlOfFile.LastIndexOf('/') + 1);
            SPList list = folder.Locate(out string path);
            if (!(list is SPDocumentLibrary))
                throw new SPException("Files can only be added to a document library.");
            lock (FarmStore.Sync)
            {
                SPFile existing = Find(name);
                if (existing != null && !overwrite)
                    throw new SPException("A file with the name " + existing.Url + " already exists.");
                SPListItem item = existing != null ? existing.Item : list.Items.Add(path, SPFileSystemObjectType.File);
                if (existing == null)
                {
                    item["FileLeafRef"] = name;
                    item.Write(true, true);
                }
                XElement content = FarmStore.Child(item.Element, "File");
                content.Value = Convert.ToBase64String(file);
                if (content.Attribute("UniqueId") == null)
                    content.SetAttributeValue("UniqueId", Guid.NewGuid());
                if (existing != null)
                    item.Write(true, true);
                else
                    FarmStore.Save();
                return item.File;
            }
        }

        public IEnumerator GetEnumerator() { return Files.GetEnumerator(); }
    }
}
