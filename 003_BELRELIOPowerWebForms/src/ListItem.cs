/*
 * Holds one SharePoint list item, or one historical version of it, as an ordered store of
 * name/value strings plus creator and modifier details. Names in the store are matched without
 * regard to case. The constructors copy each field through Utils.GetItemValue. Live items also get
 * computed entries prefixed with __: the current user's edit, delete and view rights, and file
 * paths when the item has a file. The accessors read that store, including helpers that split
 * multi-value text joined with ;#. Items convert to and from the web-service ListItem type and
 * sort by one field through ListItemComparer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using System.IO;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Text.RegularExpressions;
using System.Xml.Serialization;
using System.Xml;
using System.Globalization;


namespace BELRELIO.PowerWebForms
{
    public class ListItem
    {
        [XmlAttribute]
        public string VersionNo { get; set; }

        [XmlAttribute]
        public string CreatedBy { get; set; }

        [XmlAttribute]
        public string CreatedDate { get; set; }

        [XmlAttribute]
        public string ModifiedBy { get; set; }

        [XmlAttribute]
        public string ModifiedDate { get; set; }

        /// <summary>
        /// The getter creates the list on first read, so Values is never null to the accessors
        /// below.
        /// </summary>
        List<ListItemValue> _Values;
        public List<ListItemValue> Values
        {
            get
            {
                if (_Values == null) {
                    _Values = new List<ListItemValue>();
                }
                return _Values;
            }
            set { _Values = value; }
        }

        public ListItem()
        {
        }

        /// <summary>
        /// The permission flags start as true. They are checked against the item only when it has a
        /// non-empty PermMask value. Items without one report full rights unless the list's write
        /// security lowers them below.
        /// </summary>
        public ListItem(SPListItem item)
        {
            bool CanEdit = true;
            bool CanDelete = true;
            bool CanView = true;
            bool CanManage = true;
            if (item.Fields.ContainsField("PermMask")) {
                this.SetValue("PermMask", Utils.GetItemValue(item, "PermMask"));
                if (!string.IsNullOrEmpty(this.GetValue("PermMask"))) {
                    CanEdit = item.DoesUserHavePermissions(SPBasePermissions.EditListItems);
                    CanDelete = item.DoesUserHavePermissions(SPBasePermissions.DeleteListItems);
                    CanView = item.DoesUserHavePermissions(SPBasePermissions.ViewListItems);
                    CanManage = item.DoesUserHavePermissions(SPBasePermissions.ManagePermissions);
                }
            }

            // All five metadata properties start as "", so none is null after this constructor,
            // even when a field is missing or its value cannot be cast.
            VersionNo = "";
            CreatedDate = "";
            CreatedBy = "";
            ModifiedDate = "";
            ModifiedBy = "";
            if (item.Fields.ContainsField("Created")) {
                try {
                    // Written as yyyy-MM-dd HH:mm:ss with en-US culture. A value that is not a
                    // DateTime makes the cast throw; the empty catch swallows it and the date
                    // stays empty.
                    CreatedDate = ((DateTime)item["Created"]).ToString("yyyy-MM-dd HH:mm:ss", new CultureInfo("en-US"));
                }
                catch { }
            }
            if (item.Fields.ContainsField("Created By")) {
                CreatedBy = "" + item["Created By"];
            }
            if (item.Fields.ContainsField("Modified")) {
                try {
                    ModifiedDate = ((DateTime)item["Modified"]).ToString("yyyy-MM-dd HH:mm:ss", new CultureInfo("en-US"));
                }
                catch { }
            }
            if (item.Fields.ContainsField("Modified By")) {
                ModifiedBy = "" + item["Modified By"];
            }

            // Each field is copied inside its own try, so a failing field is logged and skipped
            // and the loop goes on. SetValue replaces existing names in place, so the PermMask
            // entry set above keeps its position and takes the loop's value.
            foreach (SPField fld in item.Fields) {
                string FieldInternalName = "";
                string FieldValue = "";
                try {
                    FieldInternalName = fld.InternalName;
                    FieldValue = Utils.GetItemValue(item, fld);
                    this.SetValue(FieldInternalName, FieldValue);
                }
                catch (Exception ex) {
                    Utils.Error("ListItem Contructor: Field=" + FieldInternalName + ", Error=" + ex.Message);
                }
            }
            // These entries are written after the field loop, so they overwrite any field whose
            // name matches without regard to case.
            this.SetValue("__UserCanEdit", (CanEdit ? "1" : "0"));
            this.SetValue("__UserCanDelete", (CanDelete ? "1" : "0"));
            this.SetValue("__UserCanView", (CanView ? "1" : "0"));

            // Alter Permissions to account for OwnRecords
            if ((item.ParentList.WriteSecurity == 2) && (!CanManage)) {
                // Applies when WriteSecurity is 2 and the user lacks ManagePermissions. The ID
                // that Utils.GetIdFromLookupValue takes from the Author value is compared with the
                // SPContext user's ID, and any other user gets "0" for edit and delete. An empty
                // Author leaves the flags unchanged.
                string aut = Utils.GetItemValue(item, "Author");
                string autId = Utils.GetIdFromLookupValue(aut);
                Utils.Debug("ListItem: List WriteSecurity = 2 (OwnRecords). Author = " + aut + " , CurrentUser=" + SPContext.Current.Web.CurrentUser.ID);
                if ((!string.IsNullOrEmpty(aut)) && (Convert.ToInt32(autId) != SPContext.Current.Web.CurrentUser.ID)) {
                    this.SetValue("__UserCanEdit", "0");
                    this.SetValue("__UserCanDelete", "0");
                }
            }
            else if (item.ParentList.WriteSecurity == 4) {
                // WriteSecurity 4 sets edit and delete to "0" for every user, including those with
                // ManagePermissions. __UserCanView is not changed by either write-security branch.
                Utils.Debug("ListItem: List WriteSecurity = 0 (None).");
                this.SetValue("__UserCanEdit", "0");
                this.SetValue("__UserCanDelete", "0");
            }

            // Full Url for Document Library, if needed for downloading attachments...
            if (item.File != null) {
                // Only items with a file get these entries. __FullPath is the web URL and the
                // file's URL joined with a slash.
                this.SetValue("__RelativePath", item.File.Url);
                this.SetValue("__FullPath", item.Web.Url + "/" + item.File.Url);
                this.SetValue("__FileName", item.File.Name);
            }
        }

        /// <summary>
        /// A version gets no PermMask handling and no __ entries. Its metadata comes from Utils
        /// helpers and its values from the version's own fields. A failing field is logged and
        /// skipped.
        /// </summary>
        public ListItem(SPListItemVersion version)
        {
            VersionNo = version.VersionId + "";
            CreatedBy = Utils.GetVersionCreatedBy(version);
            ModifiedBy = Utils.GetVersionModifiedBy(version);
            CreatedDate = Utils.GetVersionCreateDate(version);
            ModifiedDate = Utils.GetVersionModifiedDate(version);
            foreach (SPField fld in version.Fields) {
                string FieldInternalName = "";
                string FieldValue = "";
                try {
                    FieldInternalName = fld.InternalName;
                    FieldValue = Utils.GetItemValue(version, fld);
                    this.SetValue(FieldInternalName, FieldValue);
                }
                catch (Exception ex) {
                    Utils.Error("ListItem Contructor: Field=" + FieldInternalName + ", Error=" + ex.Message);
                }
            }

        }

        /// <summary>
        /// Works like the SPListItem constructor but copies only the named fields, matched by
        /// exact, case-sensitive internal name; a null or empty array copies all fields. VersionNo
        /// and the created and modified properties are not set and stay null. An error while
        /// reading a field is not caught here and reaches the caller.
        /// </summary>
        public ListItem(SPListItem item, string[] FieldNames)
        {
            bool CanEdit = true;
            bool CanDelete = true;
            bool CanView = true;
            bool CanManage = true;
            if (item.Fields.ContainsField("PermMask")) {
                this.SetValue("PermMask", Utils.GetItemValue(item, "PermMask"));
                if (!string.IsNullOrEmpty(this.GetValue("PermMask"))) {
                    CanEdit = item.DoesUserHavePermissions(SPBasePermissions.EditListItems);
                    CanDelete = item.DoesUserHavePermissions(SPBasePermissions.DeleteListItems);
                    CanView = item.DoesUserHavePermissions(SPBasePermissions.ViewListItems);
                    CanManage = item.DoesUserHavePermissions(SPBasePermissions.ManagePermissions);
                }
            }
            foreach (SPField fld in item.Fields) {
                // Checking field ..
                if ((FieldNames == null) || (FieldNames.Length == 0) || (Array.IndexOf<string>(FieldNames, fld.InternalName) >= 0)) {
                    this.SetValue(fld.InternalName, Utils.GetItemValue(item, fld));
                }
            }
            this.SetValue("__UserCanEdit", (CanEdit ? "1" : "0"));
            this.SetValue("__UserCanDelete", (CanDelete ? "1" : "0"));
            this.SetValue("__UserCanView", (CanView ? "1" : "0"));

            // Alter Permissions to account for OwnRecords
            if ((item.ParentList.WriteSecurity == 2) && (!CanManage)) {
                string aut = Utils.GetItemValue(item, "Author");
                string autId = Utils.GetIdFromLookupValue(aut);
                Utils.Debug("ListItem: List WriteSecurity = 2 (OwnRecords). Author = " + aut + " , CurrentUser=" + SPContext.Current.Web.CurrentUser.ID);
                if ((!string.IsNullOrEmpty(aut)) && (Convert.ToInt32(autId) != SPContext.Current.Web.CurrentUser.ID)) {
                    this.SetValue("__UserCanEdit", "0");
                    this.SetValue("__UserCanDelete", "0");
                }
            }
            else if (item.ParentList.WriteSecurity == 4) {
                Utils.Debug("ListItem: List WriteSecurity = 0 (None).");
                this.SetValue("__UserCanEdit", "0");
                this.SetValue("__UserCanDelete", "0");
            }

            // Full Url for Document Library, if needed for downloading attachments...
            if (item.File != null) {
                this.SetValue("__RelativePath", item.File.Url);
                this.SetValue("__FullPath", item.Web.Url + "/" + item.File.Url);
                this.SetValue("__FileName", item.File.Name);
            }
        }

        /// <summary>
        /// Returns the names in storage order, with the casing they were first stored with.
        /// </summary>
        public string[] GetFieldNames()
        {
            List<string> FieldNames = new List<string>();
            foreach (ListItemValue FieldValue in Values) {
                FieldNames.Add(FieldValue.Name);
            }
            return FieldNames.ToArray();
        }

        /// <summary>
        /// Builds the union of names across all items in first-seen order. Contains compares with
        /// case, so Title and title from different items both appear even though GetValue treats
        /// them as the same name.
        /// </summary>
        public static string[] GetFieldNames(List<ListItem> items)
        {
            List<string> FieldNames = new List<string>();
            foreach (ListItem item in items) {
                string[] arr = item.GetFieldNames();
                foreach (string name in arr) {
                    if (!FieldNames.Contains(name)) {
                        FieldNames.Add(name);
                    }
                }
            }
            return FieldNames.ToArray();
        }

        /// <summary>
        /// A linear search that ignores case and returns the first match. A null, empty or absent
        /// name gives "", while a stored null value comes back as null.
        /// </summary>
        public string GetValue(string name)
        {
            if (String.IsNullOrEmpty(name))
                return "";
            for (int i = 0; i < Values.Count; i++) {
                if (Values[i].Name.ToLower(Utils.CI_US) == name.ToLower(Utils.CI_US)) {
                    return Values[i].Value;
                }
            }
            return "";
        }

        /// <summary>
        /// Updates the first entry that matches without regard to case, keeping its position and
        /// original casing; otherwise a new entry is appended. A null or empty name is ignored.
        /// </summary>
        public void SetValue(string name, string value)
        {
            if (string.IsNullOrEmpty(name)) 
                return;
            for (int i = 0; i < Values.Count; i++) {
                if (Values[i].Name.ToLower(Utils.CI_US) == name.ToLower(Utils.CI_US)) {
                    Values[i].Value = value;
                    return;
                }
            }
            Values.Add(new ListItemValue(name, value));
        }

        /// <summary>
        /// Returns the stored object itself, so changing its Value changes this item. Gives null
        /// for an empty or absent name.
        /// </summary>
        public ListItemValue GetListItemValue(string name)
        {
            if (String.IsNullOrEmpty(name))
                return null;
            for (int i = 0; i < Values.Count; i++) {
                if (Values[i].Name.ToLower(Utils.CI_US) == name.ToLower(Utils.CI_US)) {
                    return Values[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the text before the first ;#; for example, "3;#Smith" gives "3". A value with no
        /// ;#, or one that starts with it, is returned whole.
        /// </summary>
        public string GetValueMemberFromLookup(string name)
        {
            string val = GetValue(name);
            if (val == null) {
                return "";
            }
            int p = val.IndexOf(";#");
            if (p > 0) {
                return val.Substring(0, p);
            }
            else
                return val;
        }

        /// <summary>
        /// Returns everything after the first ;#. "3;#Smith" gives "Smith" and "1;#A;#2;#B" gives
        /// "A;#2;#B". Without a separator after position 0 the result is "".
        /// </summary>
        public string GetDisplayMemberFromLookup(string name)
        {
            string val = GetValue(name);
            if (val == null) {
                return "";
            }
            int p = val.IndexOf(";#");
            if (p > 0) {
                return val.Substring(p + 2);
            }
            else
                return "";
        }

        /// <summary>
        /// Counts value/name pairs by halving the number of pieces. "1;#A;#2;#B" splits into 4
        /// pieces and gives 2, while a plain "5" gives 0 because 1/2 rounds down.
        /// </summary>
        public int GetLookupValuesCount(string name)
        {
            string val = GetValue(name);
            if (val == null) {
                return 0;
            }
            return (Regex.Split(val, ";#").Length / 2);
        }

        /// <summary>
        /// Values are the pieces at even positions. For "1;#A;#2;#B", index 0 gives "1" and index 1
        /// gives "2"; a negative index or one past the end gives "".
        /// </summary>
        public string GetValueAtIndex(string name, int index)
        {
            string val = GetValue(name);
            if (val == null) {
                return "";
            }
            String[] arr = Regex.Split(val, ";#");
            int j = 0;
            for (int i = 0; i < arr.Length; i += 2) {
                if (index == j) {
                    return arr[i];
                }
                j++;
            }
            return "";
        }

        /// <summary>
        /// Returns the odd piece after the indexed value; for "1;#A;#2;#B", index 1 gives "B". A
        /// trailing value with no name after it gives "".
        /// </summary>
        public string GetNameAtIndex(string name, int index)
        {
            string val = GetValue(name);
            if (val == null) {
                return "";
            }
            String[] arr = Regex.Split(val, ";#");
            int j = 0;
            for (int i = 0; i < arr.Length; i += 2) {
                if (index == j) {
                    return (i + 1 < arr.Length) ? arr[i + 1] : "";
                }
                j++;
            }
            return "";
        }

        /// <summary>
        /// Joins the odd pieces; "1;#A;#2;#B" with ", " gives "A, B". A null or empty value gives
        /// "".
        /// </summary>
        public string GetNames(string name, string separator)
        {
            string val = GetValue(name);
            if (string.IsNullOrEmpty(val)) {
                return "";
            }
            string[] arr = Regex.Split(val, ";#");
            string res = "";
            for (int i = 1; i < arr.Length; i += 2) {
                if (i > 1)
                    res += separator;
                res += arr[i];
            }
            return res;
        }

        /// <summary>
        /// Joins the even pieces. i starts at 0 and steps by 2, so the separator goes before every
        /// piece after the first. "1;#A;#2;#B" with ", " gives "1, 2".
        /// </summary>
        public string GetValues(string name, string separator)
        {
            string val = GetValue(name);
            if (string.IsNullOrEmpty(val)) {
                return "";
            }
            string[] arr = Regex.Split(val, ";#");
            string res = "";
            for (int i = 0; i < arr.Length; i += 2) {
                if (i > 1)
                    res += separator;
                res += arr[i];
            }
            return res;
        }

        /// <summary>
        /// Builds LIST_ITEM text with one VALUE line per entry, and names and values pass through
        /// Utils.ClearXml. The ID attribute comes from GetValue("ID"), so it is empty when there is
        /// no ID entry.
        /// </summary>
        public string Serialize()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("<LIST_ITEM ID=\"" + this.GetValue("ID") + "\">");
            foreach (ListItemValue v in Values) {
                sb.AppendLine("<VALUE NAME=\"" + Utils.ClearXml(v.Name) + "\">" + Utils.ClearXml(v.Value) + "</VALUE>");
            }
            sb.AppendLine("</LIST_ITEM>");
            return sb.ToString();
        }

        /// <summary>
        /// Copies each name/value pair, in order, into the web-service type.
        /// </summary>
        public PWFWebServices.ListItem ToRemoteListItem()
        {
            PWFWebServices.ListItem uli = new PWFWebServices.ListItem();
            List<PWFWebServices.ListItemValue> newvalues = new List<PWFWebServices.ListItemValue>();
            foreach (ListItemValue val in this.Values) {
                PWFWebServices.ListItemValue nval = new PWFWebServices.ListItemValue();
                nval.Name = val.Name;
                nval.Value = val.Value;
                newvalues.Add(nval);
            }
            uli.Values = newvalues.ToArray();
            return uli;
        }

        /// <summary>
        /// Goes through SetValue, so names that differ only in case collapse into one entry that
        /// holds the last value.
        /// </summary>
        public static ListItem FromRemoteListItem(PWFWebServices.ListItem source)
        {
            ListItem itm = new ListItem();
            foreach (PWFWebServices.ListItemValue val in source.Values) {
                itm.SetValue(val.Name, val.Value);
            }
            return itm;
        }
    }

    #region ListItemComparer

    /// <summary>
    /// Orders items by one field's text with string.CompareTo, which uses culture-sensitive string
    /// order and is not numeric, so "10" sorts before "9". Missing values compare as "".
    /// </summary>
    public class ListItemComparer : IComparer<ListItem>
    {
        private string FieldName = "";
        public ListItemComparer(string fieldName)
        {
            this.FieldName = fieldName;
        }
        public int Compare(ListItem x, ListItem y)
        {
            string val1 = x.GetValue(FieldName);
            if (val1 == null) val1 = "";
            string val2 = y.GetValue(FieldName);
            if (val2 == null) val2 = "";
            return val1.CompareTo(val2);
        }
    }
    #endregion
}
