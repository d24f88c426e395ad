/*
 * Provides static helpers that read SharePoint lists, items and version history as culture-fixed
 * strings, build CAML Where and OrderBy fragments, parse ';#'-delimited lookup and person values,
 * send mail, read property-bag tokens and write log lines. The shared state is the en-US culture
 * used for number and date text, the application version stamped into each log line, and a lock
 * that serializes writes to the daily log file. Field reading funnels through the two GetItemValue
 * overloads, which the history methods call for each version. Query building runs from SearchSpec
 * arrays through GenerateQuery and GetSortForQuery. GetJoinedSearchSpec first queries another list
 * and turns the IDs it finds into an 'In' spec. Many readers catch failures, log them through
 * Error and hand back '', null or false, while the email methods log and rethrow.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;
using System.IO;
using System.Net;
using System.Security.Permissions;
using Microsoft.SharePoint.Administration;
using System.Reflection;
using Microsoft.SharePoint.WebControls;
using System.Web;
using System.Linq;
using System.Data;
using System.Collections;
using System.Xml.Linq;
using System.Threading;
using System.Web.UI;
using System.Globalization;
using BELRELIO.PowerWebForms.ExpressionEvaluator;
using Microsoft.SharePoint.Taxonomy;
using System.Text.RegularExpressions;
using Microsoft.SharePoint.WebPartPages;
using System.Configuration;
using System.Xml;
using System.Xml.Xsl;
using System.Xml.XPath;
using BELRELIO.Licencing;
using Microsoft.SharePoint.Administration.Health;
using MSP = Microsoft.SharePoint;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Holds only static members, so the static fields below are shared by every request running in
    /// the process.
    /// </summary>
    public class Utils
    {
        #region Constants

        internal static string KEY = "PowerWebFormsStoredCreds";
        static Version _ApplicationVersion = new Version("2.84.0.0");        
        public static Version ApplicationVersion
        {
            get { return _ApplicationVersion; }
        }
        public static bool DEBUG = false;
        /// <summary>
        /// Fixed culture behind every number and date string this class produces, so 1234.5 renders
        /// as '1234.5' whatever the thread or user culture is.
        /// </summary>
        public static CultureInfo CI_US = new CultureInfo("en-US"); 

        #endregion       
        
        #region SharePointVersion
        
        #endregion
        
        #region BaseMethods

        /// <summary>
        /// Accepts either a list GUID or a list title. The Guid constructor throws on text that is
        /// not a GUID; the empty catch turns that into the fallback, leaving g empty so that the
        /// title indexer is used. Either indexer throws when no list matches.
        /// </summary>
        public static SPList GetList(SPWeb web, string listIdOrName)
        {
            Guid g = Guid.Empty;
            try
            {
                g = new Guid(listIdOrName);
            }
            catch
            {
            }
            if (g.Equals(Guid.Empty))
            {
                return web.Lists[listIdOrName];
            }
            else
            {
                return web.Lists[g];
            }
        }

        /// <summary>
        /// Lock shared by Error and Debug, so that concurrent calls in this process append to the
        /// day's log file one at a time.
        /// </summary>
        static object locker = new object();
        /// <summary>
        /// Resolves the locale ID in a fixed fallback order: the thread UI culture when there is no
        /// SharePoint context or web, then the current user's regional settings, then the web's
        /// language. Any exception, such as a null CurrentUser on an anonymous request, is logged
        /// and answered with the thread UI culture, so callers get a value instead of an exception.
        /// </summary>
        internal static int GetLCID()
        {
            try
            {
                if (SPContext.Current == null)
                {
                    Debug("Utils.GetLCID SPContext.Current is null");
                    int lc = Thread.CurrentThread.CurrentUICulture.LCID;
                    Debug("Utils.GetLCID LCID = " + lc.ToString());
                    return lc;
                }
                if (SPContext.Current.Web == null)
                {
                    Debug("Utils.GetLCID SPContext.Current.Web is null");
                    int lc = Thread.CurrentThread.CurrentUICulture.LCID;
                    Debug("Utils.GetLCID LCID = " + lc.ToString());
                    return lc;
                }
                else
                {
                    if (SPContext.Current.Web.CurrentUser.RegionalSettings != null)
                    {
                        int lc = (int)SPContext.Current.Web.CurrentUser.RegionalSettings.LocaleId;
                        Debug("Utils.GetLCID LCID = " + lc.ToString());
                        return lc;
                    }
                    else
                    {
                        Debug("Microsoft.SharePoint.SPContext.Current.Web.CurrentUser.RegionalSettings is null. Returning LCID for the site");
                        int lc = (int)SPContext.Current.Web.Language;
                        Debug("Utils.GetLCID LCID = " + lc.ToString());
                        return lc;
                    }
                }
            }
            catch (Exception ex)
            {
                Error("Utils.GetLCID ERROR : " + ex.Message);
                return Thread.CurrentThread.CurrentUICulture.LCID;
            }
        }

        /// <summary>
        /// Below major build version 14 the property does not exist, so the reflection call is
        /// skipped. Reading the property by name through InvokeMember means the code does not
        /// depend on it at compile time. A missing member or any other failure is logged and read
        /// as false.
        /// </summary>
        public static bool HasExternalDataSource(SPList list)
        {
            // return false if not needed, no need for reflection
            if (SPFarm.Local.BuildVersion.Major < 14)
                return false;

            // Return the value of the HasExternalDataSource property
            // Use reflection to allow compile for 2007
            try
            {
                return (bool)list.GetType().InvokeMember("HasExternalDataSource", BindingFlags.GetProperty, null, list, null);
            }
            catch (Exception Error)
            {
                Utils.Error("Utils.HasExternalDataSource " + Error.Message);
                return false;
            }
        }
        
        /// <summary>
        /// Uses the same GUID-or-name resolution as GetList, applied to the list's views, and
        /// throws the same way when no view matches.
        /// </summary>
        public static SPView GetView(SPList list, string viewIdOrName)
        {
            Guid g = Guid.Empty;
            try
            {
                g = new Guid(viewIdOrName);
            }
            catch
            {
            }
            if (g.Equals(Guid.Empty))
            {
                return list.Views[viewIdOrName];
            }
            else
            {
                return list.Views[g];
            }
        }

        public static SPListItem GetListItem(SPList list, int id)
        {
            return list.GetItemById(id);
        }

        /// <summary>
        /// The item's site and web stay open for as long as the item is used: the caller disposes item.Web.Site.
        /// </summary>
        public static SPListItem GetListItem(string listUrl, string listDisplayName, int id)
        {
            // Only the failure path disposes the site, before rethrowing, so a lookup that fails
            // leaves nothing open. OpenWeb opens the web at the location the URL points to.
            SPSite site = new SPSite(listUrl);
            try
            {
                return GetList(site.OpenWeb(), listDisplayName).GetItemById(id);
            }
            catch
            {
                site.Dispose();
                throw;
            }
        }

        public static SPListItem GetExternalListItem(SPList list, string id)
        {
            // Finds an external-list item by its BdcIdentity text, using a one-condition CAML
            // query instead of an integer ID.
            SPQuery q = new SPQuery();

            SearchSpec spec = new SearchSpec() { FieldName = "BdcIdentity", FieldValue = id, Operator = "Equals", Type = "Text" };
            // With one spec and an empty sort field, GenerateQuery returns only the
            // '<Where>…</Where>' element.
            q.Query = GenerateQuery(new SearchSpec[] {spec}, string.Empty, true);

            Debug("GetExternalListItem query: " + q.Query);
            // RecursiveAll scope makes the query search inside folders as well. The first match
            // wins, and null means nothing matched.
            q.ViewAttributes = "Scope=\"RecursiveAll\"";
            SPListItemCollection items = list.GetItems(q);
            Debug("Utils.GetExternalListItem:  Items Count : " + items.Count.ToString());
            if (items.Count > 0)
                return items[0];
            else
                return null;
        }

        /// <summary>
        /// The item's site and web stay open for as long as the item is used: the caller disposes item.Web.Site.
        /// </summary>
        public static SPListItem GetExternalListItem(string listUrl, string listDisplayName, string id)
        {
            SPSite site = new SPSite(listUrl);
            try
            {
                SPListItem item = GetExternalListItem(GetList(site.OpenWeb(), listDisplayName), id);
                // A null result disposes the site at once, so the caller owns the site only when
                // an item comes back.
                if (item == null)
                    site.Dispose();
                return item;
            }
            catch
            {
                site.Dispose();
                throw;
            }
        }

        /// <summary>
        /// The caller owns web; nothing is opened or disposed here.
        /// </summary>
        public static SPListItem GetListItem(SPWeb web, string listDisplayName, int id)
        {
            return GetList(web, listDisplayName).GetItemById(id);
        }

        /// <summary>
        /// Both string-name overloads resolve the field by internal name and delegate to the
        /// matching SPField overload, so the formatting rules for each source type live in one
        /// place.
        /// </summary>
        public static string GetItemValue(SPListItem item, string fieldInternalName)
        {
            SPField fld = item.Fields.GetField(fieldInternalName);
            return GetItemValue(item, fld);
        }

        public static string GetItemValue(SPListItemVersion version, string fieldInternalName)
        {
            SPField fld = version.Fields.GetField(fieldInternalName);
            return GetItemValue(version, fld);
        }

        /// <summary>
        /// Returns one history entry per change in a field's value, newest first when
        /// dateDescending is true, each with the version's modified date, editor and value text.
        /// </summary>
        public static List<ListItemValueHistory> GetFieldValueVersions(SPListItem item, string fieldInternalName, int count, bool dateDescending)
        {
            // A count of 0 means no limit. A negative count never passes the versions.Count <
            // count check, so it yields an empty list.
            if (count == 0)
                count = int.MaxValue;

            // Seeded with a fresh GUID so that the first version's value cannot match it.
            // Afterwards it holds the previous version's value, and a version equal to its
            // predecessor is skipped. For values A, A, B, A in walking order, the result is A, B,
            // A.
            string justInCase = Guid.NewGuid().ToString();
            List<ListItemValueHistory> versions = new List<ListItemValueHistory>();
            List<SPListItemVersion> sortedVersions = new List<SPListItemVersion>();
            // item.Versions is indexed newest first, so descending order keeps the collection
            // order, while ascending walks it from the last index down to 0.
            if (dateDescending)
            {
                for (int i = 0; i < item.Versions.Count; i++)
                {
                    sortedVersions.Add(item.Versions[i]);
                }
            }
            else
            {
                for (int i = item.Versions.Count - 1; i >= 0; i--)
                {
                    sortedVersions.Add(item.Versions[i]);
                }
            }

            foreach (SPListItemVersion version in sortedVersions)
            {
                if (versions.Count < count)
                {
                    SPField fld = version.Fields.GetField(fieldInternalName);
                    bool appendOnly = false;
                    if (fld is SPFieldMultiLineText && ((SPFieldMultiLineText)fld).AppendOnly)
                    {
                        appendOnly = true;
                    } 

                    string ver_value = GetItemValue(version, fld);
                    bool accept = true;
                    // An empty value in an append-only multi-line field is dropped instead of
                    // being listed as a blank entry.
                    if (appendOnly && string.IsNullOrEmpty(ver_value))
                    {
                        accept = false;
                    }
                    if (ver_value == justInCase)
                    {
                        accept = false;
                    }
                    if (accept)
                    {
                        ListItemValueHistory h = new ListItemValueHistory() { Date = GetVersionModifiedDate(version), User = Utils.GetVersionModifiedBy(version), Value = ver_value };
                        versions.Add(h);
                    }
                    // Updated even for rejected versions, so an empty append-only value still
                    // becomes the value that the next version is compared with.
                    justInCase = ver_value;
                }
                else
                {
                    return versions;
                }
            }
            return versions;
        }

        /// <summary>
        /// Builds one ListItem snapshot per version with the chosen fields, using the same order
        /// and count rules as GetFieldValueVersions but without skipping unchanged versions. A null
        /// or empty fields array means every field, taken from the current item's field collection
        /// rather than the version's.
        /// </summary>
        public static List<ListItem> GetRecordVersions(SPListItem item, string[] fields, int count, bool dateDescending)
        {
            if (count == 0)
                count = int.MaxValue;

            List<string> fieldList = new List<string>();
            // first prepare fields
            if (fields == null || fields.Length == 0)
            {
                // no fields specified, so we take them all
                foreach (SPField fld in item.Fields)
                {
                    fieldList.Add(fld.InternalName);
                }
            }
            else
            {
                fieldList.AddRange(fields);
            }
      
            string justInCase = Guid.NewGuid().ToString();
            List<ListItem> versions = new List<ListItem>();
            List<SPListItemVersion> sortedVersions = new List<SPListItemVersion>();
            if (dateDescending)
            {
                for (int i = 0; i < item.Versions.Count; i++)
                {
                    sortedVersions.Add(item.Versions[i]);
                }
            }
            else
            {
                for (int i = item.Versions.Count - 1; i >= 0; i--)
                {
                    sortedVersions.Add(item.Versions[i]);
                }
            }

            foreach (SPListItemVersion version in sortedVersions)
            {
                if (versions.Count < count)
                {
                    ListItem li = new ListItem();
                    // Each row's ID is the item ID followed by the VersionId in parentheses, so
                    // every row of one item gets a distinct ID.
                    li.SetValue("ID", item.ID.ToString() + " (" + version.VersionId.ToString() + ")");
                    li.SetValue("__ModifiedDate", GetVersionModifiedDate(version)); // to differentiate this version from the real one
                    li.SetValue("__ModifiedBy", GetVersionModifiedBy(version)); // to differentiate this version from the real one
                    foreach (string fldName in fieldList)
                    {
                        // Every name in fields must exist on the version: GetField throws for an
                        // unknown name, and that exception leaves this method.
                        SPField fld = version.Fields.GetField(fldName);
                        bool appendOnly = false;
                        if (fld is SPFieldMultiLineText && ((SPFieldMultiLineText)fld).AppendOnly)
                        {
                            appendOnly = true;
                        }                        
                        string value = GetItemValue(version, fld);
                        li.SetValue(fldName, value);
                    }
                    versions.Add(li);
                }
                else
                {
                    return versions;
                }
            }
            return versions;
        }

        /// <summary>
        /// The date readers return '' when the field is absent or its value cannot be cast to
        /// DateTime, for example when it is null. Otherwise they return the en-US 'yyyy-MM-dd
        /// HH:mm:ss' form.
        /// </summary>
        public static string GetVersionCreateDate(SPListItemVersion version)
        {
            string s = "";
            if (version.Fields.ContainsField("Created"))
            {
                try
                {
                    DateTime dt = (DateTime)version["Created"];
                    // Version values pass through ToLocalTime, which treats an Unspecified kind as
                    // UTC. GetItemModifiedDate below formats the item value as stored, without
                    // this step.
                    dt = dt.ToLocalTime();
                    s = dt.ToString("yyyy-MM-dd HH:mm:ss", Utils.CI_US);
                }
                catch
                {
                }
            }
            return s;
        }

        public static string GetVersionModifiedDate(SPListItemVersion version)
        {
            string s = "";
            if (version.Fields.ContainsField("Modified"))
            {
                try
                {
                    DateTime dt = (DateTime)version["Modified"];
                    dt = dt.ToLocalTime();
                    s = dt.ToString("yyyy-MM-dd HH:mm:ss", Utils.CI_US);
                }
                catch
                {
                }
            }
            return s;
        }

        public static string GetItemModifiedDate(SPListItem item)
        {
            string s = "";
            if (item.Fields.ContainsField("Modified"))
            {
                try
                {
                    s = ((DateTime)item["Modified"]).ToString("yyyy-MM-dd HH:mm:ss", Utils.CI_US);
                }
                catch
                {
                }
            }
            return s;
        }

        /// <summary>
        /// Returns the Author value whole, without the ',#' trimming that GetVersionModifiedBy
        /// applies.
        /// </summary>
        public static string GetVersionCreatedBy(SPListItemVersion version)
        {          
            if (version.Fields.ContainsField("Author"))
            {
                return ""+version["Author"];
            }
            return "";
        }

        public static string GetVersionModifiedBy(SPListItemVersion version)
        {
            string modifiedBy = "";
            if (version.Fields.ContainsField("Editor"))
            {
                modifiedBy = "" + version["Editor"];
            }
            // Keeps only the text before the first ',#', and only when that pair occurs after the
            // first character; 'X,#Y' gives 'X', and a value without the pair comes back whole.
            if (!string.IsNullOrEmpty(modifiedBy) && modifiedBy.IndexOf(",#") > 0)
            {
                modifiedBy = modifiedBy.Substring(0, modifiedBy.IndexOf(",#"));
            }
            return modifiedBy;
        }

        /// <summary>
        /// Applies the same ',#' trimming as GetVersionModifiedBy, but to the current item instead
        /// of a version.
        /// </summary>
        public static string GetItemModifiedBy(SPListItem item)
        {
            string modifiedBy = "";
            if (item.Fields.ContainsField("Editor"))
            {
                modifiedBy = "" + item["Editor"];
            }
            if (!string.IsNullOrEmpty(modifiedBy) && modifiedBy.IndexOf(",#") > 0)
            {
                modifiedBy = modifiedBy.Substring(0, modifiedBy.IndexOf(",#"));
            }
            return modifiedBy;
        }
       
        /// <summary>
        /// Turns a field value into a culture-fixed string: null becomes '', decimals and floating
        /// values use en-US digits, dates become 'yyyy-MM-dd HH:mm:ss' as stored, booleans become
        /// '1' or '0', and anything else uses its ToString. Any exception is logged and also
        /// answered with '', so the caller cannot tell an error from an empty value.
        /// </summary>
        public static string GetItemValue(SPListItem item, SPField field)
        {
            try
            {
                object value = item[field.InternalName];
                if (value == null)
                    return "";

                string valueString = "";
                if (value is decimal)
                    valueString = ((decimal)value).ToString(CI_US);
                else if (value is double || value is float)
                    valueString = Convert.ToDouble(value).ToString(CI_US);
                else if (value is DateTime)
                    valueString = ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss", CI_US);
                else if (value is bool)
                    valueString = (bool)value ? "1" : "0";
                else
                    valueString = value.ToString();

                // Calculated values carry a type prefix, such as 'string;#Hello'.
                // GetNameFromLookupValue keeps the text starting two characters past the first
                // ';', which here is 'Hello'.
                if (field.Type == SPFieldType.Calculated && !string.IsNullOrEmpty(valueString) && valueString.IndexOf(";#") >= 0)
                {
                    // must be type lookup
                    valueString = GetNameFromLookupValue(valueString);
                }

                return valueString;
            }
            catch (Exception ex)
            {
                Error("Utils.GetItemValue: ERROR Field " + field.InternalName + " : " + ex.Message);
                return "";
            }
        }

        /// <summary>
        /// Works like the item overload, with two differences. Dates pass through ToLocalTime
        /// before formatting, and the Debug line below calls GetNameFromLookupValue on every
        /// calculated value, whether or not it has a prefix.
        /// </summary>
        public static string GetItemValue(SPListItemVersion version, SPField field)
        {
            try
            {
                object value = version[field.InternalName];
                if (value == null)
                    return "";
                                
                string valueString = "";
                if (value is decimal)
                    valueString = ((decimal)value).ToString(CI_US);
                else if (value is double || value is float)
                    valueString = Convert.ToDouble(value).ToString(CI_US);
                else if (value is DateTime)
                {
                    DateTime dt = (DateTime)value;
                    dt = dt.ToLocalTime();
                    valueString = dt.ToString("yyyy-MM-dd HH:mm:ss", CI_US);
                }
                else if (value is bool)
                    valueString = (bool)value ? "1" : "0";
                else
                    valueString = value.ToString();

                if (field.Type == SPFieldType.Calculated)
                {
                    // note: this field is readonly and never shows in main form
                    // but in a view its value is already calculated and we only need the display name

                    Debug("Calculated Field. Getting Value from " + valueString + " = " + GetNameFromLookupValue(valueString));

                    if (!string.IsNullOrEmpty(valueString) && valueString.IndexOf(";#") >= 0)
                    {
                        valueString = GetNameFromLookupValue(valueString);
                    }
                }

                return valueString;
            }
            catch (Exception ex)
            {
                Error("Utils.GetItemValue: ERROR Field " + field.InternalName + " : " + ex.Message);
                return "";
            }
        }        

        /// <summary>
        /// Builds a CAML fragment: a &lt;Where&gt; element followed by an optional &lt;OrderBy&gt;,
        /// with no enclosing &lt;Query&gt;. A single spec is rendered directly, in its In form when
        /// the operator is 'In'. Two or more specs are combined by the query tree built from them.
        /// With no specs, the result is the sort clause alone, or '' when there is no sort field.
        /// </summary>
        public static string GenerateQuery(SearchSpec[] specs, string sortField, bool sortAscending = true)
        {
            string query = "";
            if (specs == null || specs.Length == 0)
            {
                if (!string.IsNullOrEmpty(sortField))
                {
                    query += GetSortForQuery(sortField, sortAscending);
                }
                return query;
            }
            if (specs.Length == 1)
            {
                string innerQuery = "";
                if (specs[0].Operator == "In")
                {                    
                    innerQuery = specs[0].GetInQuery();
                }
                else
                {
                    innerQuery = specs[0].GetFieldXmlSpec();
                }
                query = "<Where>" + innerQuery + "</Where>";
                
            }
            else if (specs.Length > 1) // total search fields
            {
                IQueryTree tree = QueryTreeFactory.CreateQueryTree(specs.ToList());
                query = "<Where>" + tree.GetQuery() + "</Where>";               
            }

            if (!string.IsNullOrEmpty(sortField))
            {
                query += GetSortForQuery(sortField, sortAscending);
            }

            Debug(query);
            return query;
        }

        /// <summary>
        /// sortField may list several fields separated by ';'. A lone field is used exactly as
        /// written, and sortAscending decides its direction. When there are several fields, each
        /// may end in '+' or '-' to force its own direction, and that suffix is removed.
        /// 'Title;Created-' with sortAscending true gives Title Ascending='True' and Created
        /// Ascending='False'.
        /// </summary>
        public static string GetSortForQuery(string sortField, bool sortAscending)
        {
            if (string.IsNullOrEmpty(sortField))
                return "";

            string query = @"";
            string[] sortFields = sortField.Split(";".ToCharArray());
            if (sortFields.Length == 1)
            {
                query += @"<OrderBy><FieldRef Name='" + sortField + @"' Ascending='" + (sortAscending ? "True" : "False") + @"' /></OrderBy>";
            }
            else
            {
                query += @"<OrderBy>";                
                foreach (string sf in sortFields)
                {
                    bool sa = sortAscending;
                    string f = sf;
                    // An empty segment, as in a trailing ';', has length 0 and makes Substring
                    // throw, so every segment must be non-empty.
                    if (f.Substring(f.Length - 1, 1) == "+") // override
                    {
                        sa = true;
                        f = f.Substring(0, f.Length - 1);
                    }
                    else if (f.Substring(f.Length - 1, 1) == "-") // override
                    {
                        sa = false;
                        f = f.Substring(0, f.Length - 1);
                    }

                    query += @"<FieldRef Name='" + f + @"' Ascending='" + (sa ? "True" : "False") + @"' />";                  
                }
                query += @"</OrderBy>";
            }
            return query; 
        }

        /// <summary>
        /// Replaces '&amp;' first, so the '&amp;' inside the entities added afterwards is not
        /// escaped again; 'a&lt;b' becomes 'a&amp;lt;b'. Null or empty input gives ''.
        /// </summary>
        public static string ClearXml(string s)
        {
            if (string.IsNullOrEmpty(s))
                return "";

            return s.Replace("&", "&amp;").Replace("\"", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;");
        }

        /// <summary>
        /// Returns the text before the first ';', so '3;#Item' gives '3'. Text without ';' is
        /// returned unchanged, and null comes back as null.
        /// </summary>
        public static string GetIdFromLookupValue(string value)
        {
            string id = "";
            if (!string.IsNullOrEmpty(value) && value.IndexOf(';') >= 0)
            {
                id = value.Substring(0, value.IndexOf(';'));
            }
            else
            {
                id = value;
            }
            return id;
        }

        /// <summary>
        /// Skips past the ';#' pair: for '3;#Item', ';' is at index 1, so the name starts at index
        /// 3 and the result is 'Item'. Null or empty input gives ''.
        /// </summary>
        public static string GetNameFromLookupValue(string value)
        {
            string name = "";
            if (!string.IsNullOrEmpty(value))
            {
                name = value.Substring(value.IndexOf(';') + 2);
            }
            return name;
        }

        /// <summary>
        /// Splitting '1;#A;#2;#B' on ';#' gives [1, A, 2, B]. Odd positions hold the names (A, B),
        /// and even positions hold the IDs (1, 2), which GetValuesArrayFromMultiLookup below
        /// collects.
        /// </summary>
        public static string[] GetNamesArrayFromMultiLookup(string value)
        {
            List<string> output = new List<string>();
            if (string.IsNullOrEmpty(value))
            {
                return output.ToArray();
            }
            string[] split = Regex.Split(value, @";#");
            for (int i = 1; i < split.Length; i += 2)
            {
                output.Add(split[i]);
            }
            return output.ToArray();
        }

        public static string[] GetValuesArrayFromMultiLookup(string value)
        {
            List<string> output = new List<string>();
            if (string.IsNullOrEmpty(value))
            {
                return output.ToArray();
            }
            string[] split = Regex.Split(value, @";#");
            for (int i = 0; i < split.Length; i += 2)
            {
                output.Add(split[i]);
            }
            return output.ToArray();
        }

        /// <summary>
        /// Pairs each ID with the name that follows it. With an odd number of parts, as in
        /// '1;#A;#2', the last ID gets an empty name.
        /// </summary>
        public static ListItemValue[] GetListItemValuesFromMultiLookup(string value)
        {
            List<ListItemValue> output = new List<ListItemValue>();
            if (string.IsNullOrEmpty(value))
            {
                return output.ToArray();
            }
            string[] vals = GetValuesArrayFromMultiLookup(value);
            string[] names = GetNamesArrayFromMultiLookup(value);
            for (int i = 0; i < vals.Length; i++)
            {
                ListItemValue li = new ListItemValue();
                li.Value = vals[i];
                li.Name = "";
                if (i < names.Length)
                {
                    li.Name = names[i];
                }
                output.Add(li);
            }
            return output.ToArray();
        }

        /// <summary>
        /// Each call builds a new evaluator with the EvalHelper functions added, so no evaluator
        /// state carries over from one formula to the next.
        /// </summary>
        public static object Evaluate(string formula)
        {
            ExpEvaluator evaluator = new ExpEvaluator();
            evaluator.AddExtraFunctions(new EvalHelper());
            return evaluator.Eval(formula);
        }

        /// <summary>
        /// Writes only when the BELRELIO_PF_ERROR app setting is exactly '1'. The target is
        /// Log\Log_&lt;yyyy_MM_dd&gt;.log under the current request's directory, so one file per
        /// day is shared by all requests. Without an HttpContext, or when the folder cannot be
        /// written, the exception is swallowed and nothing is logged.
        /// </summary>
        public static void Error(string message)
        {
            if (ConfigurationSettings.AppSettings["BELRELIO_PF_ERROR"] != "1")
                return;

            lock (locker)
            {
                try
                {
                    // The file is opened in append mode and closed after a single line, so each
                    // call holds it only while the lock is held.
                    StreamWriter sw = new StreamWriter(HttpContext.Current.Server.MapPath(".") + "\\Log\\Log_" + DateTime.Today.ToString("yyyy_MM_dd") + ".log", true);
                    sw.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss:fff") 
                        + "\t" + "ERROR" + " (v" + ApplicationVersion.ToString() +")\t" 
                        + message);
                    sw.Close();
                }
                catch
                {
                    // no log :-(
                }
            }
        }

        /// <summary>
        /// Uses the same file and format as Error but is gated by BELRELIO_PF_DEBUG instead, so
        /// error and debug lines interleave in one daily log.
        /// </summary>
        public static void Debug(string message)
        {
            if (ConfigurationSettings.AppSettings["BELRELIO_PF_DEBUG"] != "1")
                return;

            lock (locker)
            {
                try
                {
                    StreamWriter sw = new StreamWriter(HttpContext.Current.Server.MapPath(".") + "\\Log\\Log_" + DateTime.Today.ToString("yyyy_MM_dd") + ".log", true);
                    sw.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss:fff") 
                        + "\t" + "DEBUG" + " (v" + ApplicationVersion.ToString() + ")\t"
                        + message);
                    sw.Close();
                }
                catch
                {
                    // no log :-(
                }
            }
        }

        /// <summary>
        /// Content type IDs extend their parent's ID, so this prefix test also matches content
        /// types derived from the one with this ID.
        /// </summary>
        public static bool IsFolderContentType(SPContentType ct)
        {
            return ct.Id.ToString().StartsWith("0x0120");
        }

        #endregion

        #region Emails

        /// <summary>
        /// Sends through SPUtility.SendEmail with the HTML tag appended and the body not
        /// HTML-encoded, so body is passed on as HTML exactly as given.
        /// </summary>
        public static bool SendEmail(SPWeb web, string to, string subject, string body)
        {
            Debug("Utils.SendEmail: To=" + to + ", Subject=" + subject + ", Body=" + body);
            HttpContext bk = HttpContext.Current;
            try
            {
                // this is to prevent integration into the page with added headers
                // which prevent us from getting a 'good' return statement
                HttpContext.Current = null;
                
                bool b = SPUtility.SendEmail(web, true, false, to, subject, body);                
                // If this call returns no errors, then SendEmail completed successfully.
                HttpContext.Current = bk;
                return b;
            }
            catch (Exception ex)
            {
                // The context is restored before Error runs, because logging needs HttpContext to
                // locate the log folder. The exception is then rethrown to the caller.
                HttpContext.Current = bk;
                Error("Utils.SendEmail: " + ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Looks up the user among all users of the web. An unknown ID throws from GetByID, which
        /// is logged here and rethrown. A failure inside SendEmail is logged both there and here.
        /// </summary>
        public static bool SendEmailToUser(SPWeb web, int UserID, string subject, string body)
        {
            Debug("Utils.SendEmailToUser: UserID=" + UserID + ", Subject=" + subject + ", Body=" + body);
            try
            {
                SPUser u = web.AllUsers.GetByID(UserID);
                return SendEmail(web, u.Email, subject, body);
            }
            catch (Exception ex)
            {
                Error("Utils.SendEmailToUser: " + ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Joins the members' addresses with ';' into a single To value, so two members give
        /// 'first;second'. A member without an address adds an empty segment. An unknown group name
        /// throws from the SiteGroups indexer and is logged and rethrown.
        /// </summary>
        public static bool SendEmailToGroup(SPWeb web, string GroupName, string subject, string body)
        {
            Debug("Utils.SendEmailToGroup: Group=" + GroupName + ", Subject=" + subject + ", Body=" + body);
            try
            {
                SPGroup g = web.SiteGroups[GroupName];
                string emails = "";
                int cnt = 0;
                foreach (SPUser u in g.Users)
                {
                    if (cnt > 0)
                        emails += ";";
                    emails += u.Email;
                    cnt++;
                }
                Debug("Utils.SendEmailToGroup: Group=" + GroupName + ", Emails: " + emails);
                return SendEmail(web, emails, subject, body);
            }
            catch (Exception ex)
            {
                Error("Utils.SendEmailToGroup: " + ex.Message);
                throw;
            }
        }

        #endregion

        #region Server

        /// <summary>
        /// Uses the calendar's type name without its namespace, for example 'GregorianCalendar'. A
        /// GregorianCalendar also gets its CalendarType in parentheses, for example
        /// 'GregorianCalendar (Localized)'.
        /// </summary>
        public static string GetCalendarName(Calendar cal)
        {
            string calName = cal.ToString().Replace("System.Globalization.", "");
            if (cal is GregorianCalendar)
                calName += " (" + ((GregorianCalendar)cal).CalendarType.ToString() + ")";
            return calName;
        }

        /// <summary>
        /// 0 and any ID without its own case map to the same localized Gregorian name as the
        /// Gregorian case.
        /// </summary>
        public static string GetCalendarNameById(int calId)
        {
            switch (calId)
            {
                case 0:
                    return "GregorianCalendar (Localized)"; // server mode
                case (int)CalendarType.Gregorian:
                    return "GregorianCalendar (Localized)";
                case (int)CalendarType.Gregorian_Arabic:
                    return "GregorianCalendar (Arabic)";
                case (int)CalendarType.Gregorian_MiddleEastFrench:
                    return "GregorianCalendar (MiddleEastFrench)";
                case (int)CalendarType.Gregorian_TransliteratedEnglish:
                    return "GregorianCalendar (TransliteratedEnglish)";
                case (int)CalendarType.Gregorian_TransliteratedFrench:
                    return "GregorianCalendar (TransliteratedFrench)";
                case (int)CalendarType.Hebrew:
                    return "HebrewCalendar";
                case (int)CalendarType.Hijri:
                    return "HijriCalendar";
                case (int)CalendarType.Japanese:
                    return "JapaneseCalendar";
                case (int)CalendarType.Korean:
                    return "KoreanCalendar";
                case (int)CalendarType.ThaiBuddhist:
                    return "ThaiBuddhistCalendar";
                default:
                    return "GregorianCalendar (Localized)";
               
            }
        }
        #endregion

        #region View/Data Methods

        /// <summary>
        /// Reads the first grouping field, or failing that the first ordering field, from a view's
        /// CAML, along with the first node under its Where. Returns false when the view has no
        /// query, parsing fails, or no FieldRef is found. In that last case whereSection may
        /// already have been filled.
        /// </summary>
        public static bool GetSortFieldFromView(SPView view, out string sortField, out bool sortAscending, out string whereSection)
        {
            sortField = "";
            sortAscending = true;
            whereSection = "";
            if (string.IsNullOrEmpty(view.Query))
                return false;

            // view.Query holds sibling elements such as Where and OrderBy without a single root,
            // so they are wrapped in one element in order to parse. The searches below look only
            // at that wrapper's children.
            string viewQuery = "<Where>" + view.Query + "</Where>";
            
            try
            {
                XElement xml = XElement.Parse(viewQuery);
                // find OrderBy section
                XElement FieldRef = null;
                IEnumerable<XElement> FieldRefs = null;

                XElement groupBy = null;
                XElement orderBy = null;

                IEnumerable<XElement> aa = xml.Elements("GroupBy");
                if (aa != null)
                {
                    groupBy = aa.FirstOrDefault();
                }

                // GroupBy takes precedence: when a view both groups and orders, the grouping field
                // is reported as the sort field.
                if (groupBy != null)
                {
                    // extract field ref
                    FieldRefs = groupBy.Elements("FieldRef");
                }
                else
                {
                    aa = xml.Elements("OrderBy");
                    if (aa != null)
                    {
                        orderBy = aa.FirstOrDefault();
                    }

                    if (orderBy != null)
                    {
                        // extract field ref
                        FieldRefs = orderBy.Elements("FieldRef");
                    }
                }

                // where clause too, our search control requires it
                XElement whereTemp = xml.Elements("Where").FirstOrDefault();
                // Only the first node inside Where is kept. That is the whole condition when the
                // Where holds a single And, Or or comparison element.
                if (whereTemp != null && whereTemp.FirstNode != null)
                {
                    whereSection = whereTemp.FirstNode.ToString();
                }
                
                if (FieldRefs == null)
                    return false;
                
                FieldRef = FieldRefs.FirstOrDefault();
                if (FieldRef == null)
                    return false;

                // A FieldRef without a Name attribute throws here, and the catch below turns that
                // into false.
                sortField = FieldRef.Attribute("Name").Value;
                // Only an Ascending value of 'FALSE', in any letter case, switches to descending.
                // A missing or different value keeps the order ascending.
                if (FieldRef.Attribute("Ascending") != null && FieldRef.Attribute("Ascending").Value.ToUpper(CI_US) == "FALSE")
                {
                    sortAscending = false;
                }
            }
            catch (Exception ex)
            {
                Error("GetSortFieldFromView: " + ex.Message);
                return false;
            }
            return true;
        }

        #endregion

        #region License

        /// <summary>
        /// Wraps farm-wide license validation in a LicenseInfo instead of an exception. Success
        /// gives an empty ValidationError; failure gives the exception message and IsTrial false.
        /// expires is read before validation, so a failed check still reports the licence's expiry
        /// date. If the licence object cannot even be created, the date stays DateTime.MaxValue.
        /// </summary>
        internal static LicenseInfo ValidateLicense(string appName, string versionNo, SPWeb web, string listName)
        {
            DateTime expires = DateTime.MaxValue;
            try
            {
                SharepointLicence sharepointLicence = new SharepointLicence(appName);
                expires = sharepointLicence.Expires;
                sharepointLicence.ValidateForAllServers(versionNo);
                Debug("ValidateLicense: Validation OK");
                return new LicenseInfo { IsTrial = sharepointLicence.IsTrial, ValidationError = "", ExpirationDate = expires };
            }
            catch (Exception farmException)
            {
                Debug("ValidateLicense: Farm Validation Failed " + farmException.Message);
                return new LicenseInfo { IsTrial = false, ValidationError = farmException.Message, ExpirationDate = expires };
            }   
        }
        #endregion

        #region PropertyBag

        /// <summary>
        /// Resolves a property-bag token: '{PB_SITE:&lt;url&gt;;&lt;key&gt;}' reads key from the
        /// web at url, and '{PB_FARM:&lt;key&gt;}' reads a farm property. The prefix is matched in
        /// any letter case. The inner text runs from after the prefix to just before the last
        /// character, whatever that character is. Text starting with neither prefix yields ''.
        /// </summary>
        public static string ExtractPropertyBagItem(string entry)
        {
            if (string.IsNullOrEmpty(entry))
                return "";

            Debug("Utils.ExtractPropertyBagItem:" + entry);
            string result = entry;
            try
            {
                string entryUpper = entry.ToUpper(CI_US);
                if (entryUpper.StartsWith("{PB_SITE:"))
                {
                    string start = "{PB_SITE:";
                    string[] parts = entry.Substring(start.Length, entry.Length - start.Length - 1).Split(";".ToCharArray());
                    // A PB_SITE token that does not split into exactly two parts leaves result set
                    // to the original entry, so the token text itself is returned.
                    if (parts.Length == 2)
                    {
                        string siteUrl = parts[0];
                        string property = parts[1];
                        // The site and web are opened only for this one read and disposed at once,
                        // since only a string leaves the block.
                        using (SPSite site = new SPSite(siteUrl))
                        {
                            using (SPWeb web = site.OpenWeb())
                            {
                                // A missing key yields null here, and the final return turns that
                                // into ''.
                                result = web.Properties[property];
                            }
                        }
                    }
                }
                else if (entryUpper.StartsWith("{PB_FARM:"))
                {
                    string start = "{PB_FARM:";
                    string property = entry.Substring(start.Length, entry.Length - start.Length - 1);
                    // Farm properties can hold any object; a value is turned into text with
                    // ToString, and a missing key gives ''.
                    object value = SPFarm.Local.Properties[property];
                    if (value == null)
                    {
                        result = "";
                    }
                    else
                    {
                        result = value.ToString();
                    }
                }
                else
                {
                    result = "";
                }
            }
            catch (Exception ex)
            {
                Error("Utils.ExtractPropertyBagItem: " + ex.Message);
                result = "";
            }
            Debug("Utils.ExtractPropertyBagItem: Result=" + result);
            return (result == null ? "" : result);
        }

        #endregion

        #region MISC

        /// <summary>
        /// Returns defaultValue for null or empty input and passes any other text through
        /// unchanged.
        /// </summary>
        public static string ParseSearchOperator(string s, string defaultValue)
        {
            if (string.IsNullOrEmpty(s))
                return defaultValue;
            return s;
        }

        /// <summary>
        /// Null, empty or unparsable text all give defValue, so callers need no exception handling.
        /// </summary>
        public static Guid ParseGuid(string s, Guid defValue)
        {
            if (string.IsNullOrEmpty(s))
                return defValue;
            try
            {
                return new Guid(s);
            }
            catch
            {
                return defValue;
            }
        }

        /// <summary>
        /// Joins the entries with ';' without escaping, so an entry that itself contains ';' comes
        /// back as two entries when read with BuildStringList.
        /// </summary>
        public static string BuildStringFromList(IEnumerable<string> list)
        {
            StringBuilder sb = new StringBuilder();
            int cnt = 0;
            foreach (string s in list)
            {
                if (cnt > 0)
                    sb.Append(";");
                sb.Append(s);
                cnt++;
            }
            return sb.ToString();
        }

        /// <summary>
        /// Splits on ';', trims each entry and drops blank ones, so ' a; ;b ' gives ['a', 'b'].
        /// Null or empty input gives an empty list.
        /// </summary>
        public static List<string> BuildStringList(string str)
        {
            List<string> s = new List<string>();
            if (!string.IsNullOrEmpty(str))
            {
                string[] arr = str.Split(";".ToCharArray());
                foreach (string a in arr)
                {
                    if (a.Trim() != "")
                    {
                        s.Add(a.Trim());
                    }
                }
            }
            return s;
        }

        #endregion

        /// <summary>
        /// Returns the built-in English text for each UI key as a new list on every call, so
        /// callers can change it freely. Placeholders such as {GridName} and {FieldTitle} are kept
        /// literally; nothing here fills them in.
        /// </summary>
        public static List<ListItemValue> GetDefaultTranslations()
        {
            List<ListItemValue> list = new List<ListItemValue>();
            list.Add(new ListItemValue("Form_NewRecord", "New Record"));
            list.Add(new ListItemValue("Form_SaveRecord", "Save Record"));
            list.Add(new ListItemValue("Form_SaveAndExitRecord", "Save and Exit"));
            list.Add(new ListItemValue("Form_EditRecord", "Edit Record"));
            list.Add(new ListItemValue("Form_DeleteRecord", "Delete Record"));
            list.Add(new ListItemValue("Form_DesignForm", "Design Form"));
            list.Add(new ListItemValue("Form_Cancel", "Cancel"));
            list.Add(new ListItemValue("Form_Print", "Print"));
            list.Add(new ListItemValue("Form_Help", "Help"));
            list.Add(new ListItemValue("Form_AlertMe", "Alert Me"));
            list.Add(new ListItemValue("Form_FlatMode", "Flat Mode"));
            list.Add(new ListItemValue("Form_NormalMode", "Normal Mode"));
            list.Add(new ListItemValue("Form_ValidationErrorMessage", "Error occurred during validation"));
            list.Add(new ListItemValue("Form_ValidationErrorCaption", "Validation Error"));
            list.Add(new ListItemValue("Form_RequiredFieldsMissing", "Values must be provided for every required field"));
            list.Add(new ListItemValue("Form_DeleteConfirmationMessage", "Are you sure you want to delete this item?"));
            list.Add(new ListItemValue("Form_NoRecordsToDelete", "No valid record to delete"));
            list.Add(new ListItemValue("Choice_FillIn", "Specify your own value"));
            list.Add(new ListItemValue("Attachments_TabHeader", "Attachments"));
            list.Add(new ListItemValue("Attachments_Filename", "Filename"));
            list.Add(new ListItemValue("Attachments_Browse", "Browse..."));
            list.Add(new ListItemValue("Attachments_OpenSelected", "Open"));
            list.Add(new ListItemValue("Attachments_Upload", "Upload"));
            list.Add(new ListItemValue("Attachments_Delete", "Remove"));
            list.Add(new ListItemValue("Attachments_DeleteConfirmationMessage", "Are you sure you want to delete the selected file?"));
            list.Add(new ListItemValue("Attachments_DeleteConfirmationCaption", "Delete Confirmation"));
            list.Add(new ListItemValue("Generic_OK", "OK"));
            list.Add(new ListItemValue("Generic_Cancel", "Cancel"));
            list.Add(new ListItemValue("Generic_Clear", "Clear"));
            list.Add(new ListItemValue("Generic_Error", "Error"));
            list.Add(new ListItemValue("Generic_Refresh", "Refresh"));
            list.Add(new ListItemValue("Generic_Loading", "Please wait while the form is loading..."));
            list.Add(new ListItemValue("Lookup_Title", "Select"));
            list.Add(new ListItemValue("Lookup_BrowseButtonTooltip", "Browse..."));
            list.Add(new ListItemValue("Lookup_SearchLabel", "Filter"));
            list.Add(new ListItemValue("Lookup_SearchButton", "Search"));
            list.Add(new ListItemValue("Lookup_SelectedValue", "Selected Value"));
            list.Add(new ListItemValue("Lookup_SelectAll", "Select All"));
            list.Add(new ListItemValue("Lookup_AddValue", "Add"));
            list.Add(new ListItemValue("People_Name", "Name"));
            list.Add(new ListItemValue("People_LoginName", "Login Name"));
            list.Add(new ListItemValue("People_Email", "Email"));
            list.Add(new ListItemValue("People_Type", "Type"));
            list.Add(new ListItemValue("People_ID", "ID"));
            list.Add(new ListItemValue("HyperlinkTextbox_Description", "Description"));
            list.Add(new ListItemValue("BusyIndicator_PleaseWait", "Please wait..."));
            list.Add(new ListItemValue("RadioButton_TrueLabel", "Yes"));
            list.Add(new ListItemValue("RadioButton_FalseLabel", "No"));
            list.Add(new ListItemValue("RadioButtons_NoValue", "[No Value]"));
            list.Add(new ListItemValue("Grid_GroupHeader", "Drag a column header and drop it here to group by that column"));
            list.Add(new ListItemValue("Grid_NextPage", "Go to the next page"));
            list.Add(new ListItemValue("Grid_PreviousPage", "Go to the previous page"));
            list.Add(new ListItemValue("Grid_LastPage", "Go to the last page"));
            list.Add(new ListItemValue("Grid_FirstPage", "Go to the first page"));
            list.Add(new ListItemValue("Grid_Items", "Items"));
            list.Add(new ListItemValue("Grid_NoItems", "No items to display"));
            list.Add(new ListItemValue("Grid_RequiredFields", "{GridName}: Field {FieldTitle} is required"));
            return list;
        }


        /// <summary>
        /// Renders xml through the stylesheet at the xsl path or URL and returns the output as a
        /// string. The XML document has no resolver, so external references in it are not fetched.
        /// The stylesheet is loaded through an XmlUrlResolver carrying the current security
        /// context's credentials. XsltSettings.Default leaves document() and embedded script
        /// disabled, and no arguments are passed to the transform.
        /// </summary>
        public static string Print(string xml, string xsl)
        {
            try
            {
                XmlDocument d = new XmlDocument();
                d.XmlResolver = null;
                d.LoadXml(xml);

                StringWriter stringWriter = new StringWriter();
                HtmlTextWriter htmlWriter = new HtmlTextWriter(stringWriter);

                XmlUrlResolver nullResolver = new XmlUrlResolver();
                nullResolver.Credentials = CredentialCache.DefaultCredentials;
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.XmlResolver = nullResolver;
                XmlReader reader = XmlReader.Create(xsl, settings);

                XslCompiledTransform objtransform = new XslCompiledTransform();

                // Load the style sheet from the URL.
                objtransform.Load(reader, XsltSettings.Default, nullResolver);

                // Create the arguments list if needed
                XsltArgumentList arglist = new XsltArgumentList();
                
                objtransform.Transform(d, arglist, htmlWriter);
                return stringWriter.ToString();
            }
            catch(Exception ex)
            {
                Error("Print Error = " + ex.Message);
                // On any failure, the message is logged and returned inside a small HTML page. The
                // incoming xml is placed in an HTML comment so it can be read from the page source
                // without being rendered.
                return "<html><title>Print Error</title><body>Error: " + ex.Message + "<br /><br />View page source to see the xml details " + Environment.NewLine + "<!--XML SENT: START XML " + Environment.NewLine + xml + Environment.NewLine + Environment.NewLine + "XML SENT: END XML --></body></html>";
            } 
        }

        /// <summary>
        /// field must be a multi-line text field: for any other type the as-cast yields null and
        /// reading RichText throws. Plain-text values pass through unchanged, while rich-text
        /// values lose their outer div wrappers.
        /// </summary>
        public static string HandleRichTextField(SPField field, string value)
        {
            string result = value;
            SPFieldMultiLineText mlfield = field as SPFieldMultiLineText;
            if (mlfield.RichText)
            {
                result = Utils.ClearDivFromHtml(value);
            }
            return result;
        }

        /// <summary>
        /// Turns a person value in 'id;#name;#id;#name' form into the string form of
        /// SPFieldLookupValueCollection. An ID of -1 treats the name as a login and resolves it
        /// with EnsureUser, which can add the user to the site; a failed resolution is logged and
        /// that entry is dropped. Any other ID must parse as an integer, since int.Parse throws
        /// otherwise. '7;#Name;#-1;#login' keeps user 7 and appends the ID that EnsureUser returns
        /// for login.
        /// </summary>
        public static string HandlePersonField(SPWeb web, string value)
        {
            if (string.IsNullOrEmpty(value))
                return value;
            Debug("Utils.HandlePersonField: Handling user field");
            ListItemValue[] userValues = GetListItemValuesFromMultiLookup(value);
            SPFieldLookupValueCollection users = new SPFieldLookupValueCollection();
            Debug("Utils.HandlePersonField: checking " + userValues.Length + " user records");
            foreach(ListItemValue userValue in userValues)
            {
                if(userValue.Value == "-1")
                {
                    // we need to resolve the user, if possible
                    string login = userValue.Name;
                    Debug("Utils.HandlePersonField: Attempting to retrieve NEW user (" + login +")");
                    try
                    {
                        SPUser user = web.EnsureUser(login);
                        if(user == null)
                        {
                            Debug("Utils.HandlePersonField: User not found");
                        }
                        else
                        {
                            Debug("Utils.HandlePersonField: User " + user.Name + " Retrieved");
                            users.Add(new SPFieldLookupValue(user.ID, user.LoginName));
                        }
                    }
                    catch (Exception ex)
                    {
                        Debug("Utils.HandlePersonField: Failed to retrieve user. Error: " + ex.Message);
                    }
                }
                else
                {
                    // The entry is formatted and parsed back through SPFieldLookupValue, so it
                    // enters the collection in the same form as the users resolved above.
                    string userValueString = new SPFieldLookupValue(int.Parse(userValue.Value), userValue.Name).ToString();
                    Debug("Utils.HandlePersonField: Existing user (" + userValueString +")");
                    users.Add(new SPFieldLookupValue(userValueString));
                }
            }
            Debug("Final Person/Group value: " + users.ToString());
            return users.ToString();
        }

        /// <summary>
        /// Strips outer div wrappers one layer at a time while the text both starts with '&lt;div'
        /// and ends with '&lt;/div&gt;'. '&lt;div
        /// class="x"&gt;&lt;div&gt;a&lt;/div&gt;&lt;/div&gt;' becomes '&lt;div&gt;a&lt;/div&gt;'
        /// and then 'a'. Each pass cuts after the first '&gt;' and removes the last six characters.
        /// Any exception returns the value as stripped so far.
        /// </summary>
        public static string ClearDivFromHtml(string value)
        {
            try
            {
                if (string.IsNullOrEmpty(value))
                    return "";

                while (value.StartsWith("<div") && value.EndsWith("</div>"))
                {
                    // x is at least 4 here, since the text starts with '<div' and contains a '>',
                    // so every pass shortens the text and the loop ends.
                    int x = value.IndexOf(">");
                    if (x > 0)
                    {
                        value = value.Substring(x + 1, value.Length - x - "</div>".Length - 1);
                    }
                }
                return value;
            }
            catch (Exception)
            {
                return value;
            }
        }


        /// <summary>
        /// Builds a User from the request's user, with ID, login, name, email, site-admin flag and
        /// groups. The site and web opened from url are disposed before returning, so only plain
        /// values leave the method. The SharePoint context's user is preferred; otherwise the
        /// current user of the web opened here is used. Any failure is logged and answered with
        /// null, which is also returned when no user is found.
        /// </summary>
        internal static User GetCurrentUser(string url, string listName)
        {
            SPList list = null;
            User u = null;            
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        list = Utils.GetList(web, listName);

                        SPUser user = null;

                        if (SPContext.Current != null && SPContext.Current.Web.CurrentUser != null)
                        {
                            user = SPContext.Current.Web.CurrentUser;
                        }
                        else
                        {
                            user = list.ParentWeb.CurrentUser; // note: we may have a permissions issue
                        }
                        if (user != null)
                        {
                            u = new User { ID = user.ID.ToString(), LoginName = user.LoginName, FullName = user.Name, Email = user.Email, IsSiteAdmin = user.IsSiteAdmin };

                            foreach (SPGroup g in user.Groups)
                            {
                                Group group = new Group { ID = g.ID.ToString(), Name = g.Name };
                                u.Groups.Add(group);
                            }                    
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                Error("Utils.GetCurrentUser Error = " + ex.Message);
            }
            return u;
        }

        /// <summary>
        /// Turns a condition on another list into an 'In' condition on a lookup field of this list.
        /// It first queries the joined list, then returns a spec whose value is the comma-separated
        /// IDs found there. Returns null when FieldName has the wrong shape, or when the value is
        /// blank and IgnoreBlank is set.
        /// </summary>
        public static SearchSpec GetJoinedSearchSpec(SPWeb web, SPList list, SearchSpec spec, string[] joinedFields)
        {
            SearchSpec result = new SearchSpec();

            // FieldName must split on any of '=', '.' and ':' into exactly four parts: this list's
            // field, the joined list's name, the joined list's field holding the IDs, and the
            // field to search there. 'Customer=Customers.ID:Country' gives Customer, Customers,
            // ID, Country. A name containing one of these characters changes the part count, so
            // null is returned.
            string[] parts = spec.FieldName.Split("=.:".ToCharArray());
            if (parts.Length != 4)
                return null;

            string thisField = parts[0];
            string joinedListName = parts[1];
            string joinedListIdField = parts[2];
            string joinedField = parts[3];

            if (spec.IgnoreBlank && string.IsNullOrEmpty(spec.FieldValue))
                return null;

            SPList joinedList = web.Lists[joinedListName];
            DataServices ds = new DataServices();

            List<SearchSpec> joinedSpecs = new List<SearchSpec>();
            // The main condition keeps the caller's value, operator, type and In limit but is
            // aimed at the joined list's field.
            SearchSpec ss = new SearchSpec() { FieldName = joinedField, FieldValue = spec.FieldValue, Operator = spec.Operator, Type = spec.Type, MaxCountForInOperator = spec.MaxCountForInOperator };
            joinedSpecs.Add(ss);

            for (int i = 0; i < spec.SecondarySpecs.Count; i++)
            {
                SearchSpec secSpec = spec.SecondarySpecs[i];

                // Each secondary spec's FieldName needs at least one separator, and its second
                // part names the joined-list field that the condition filters.
                string[] secparts = secSpec.FieldName.Split("=.:".ToCharArray());
                string secField = secparts[0];
                string secFieldJoined = secparts[1];

                ss = new SearchSpec() { FieldName = secFieldJoined, FieldValue = secSpec.FieldValue, Operator = secSpec.Operator, Type = secSpec.Type, MaxCountForInOperator = secSpec.MaxCountForInOperator };
                joinedSpecs.Add(ss);
            }

            List<string> joinedFieldList = new List<string>();
            // The ID field is always requested first, followed by any extra joined fields.
            joinedFieldList.Add(joinedListIdField);
            if (joinedFields != null)
                joinedFieldList.AddRange(joinedFields);

            ListItemCollectionResult lr = ds.IntLoad(web.Url, joinedListName, joinedSpecs.ToArray(), joinedFieldList.ToArray(), "", "", true, 0, false);
            // return a specification that returns no results
            // if there are no items in the result
            if (lr.ListItems.Length == 0)
            {
                // A value of '-1' keeps the returned condition from matching anything. Unlike the
                // final return, both '-1' specs carry no MaxCountForInOperator and no JoinedData.
                return new SearchSpec()
                {
                    FieldName = thisField,
                    FieldValue = "-1",
                    Operator = "In",
                    Clause = spec.Clause,
                    Type = "Lookup",
                    IgnoreBlank = spec.IgnoreBlank,
                    LeftParenthesis = spec.LeftParenthesis,
                    RightParenthesis = spec.RightParenthesis,
                    List = spec.List
                };
            }

            // in any case, list values are comma separated
            string fieldValue = "";
            for (int i = 0; i < lr.ListItems.Length; i++)
            {
                // Items with an empty ID are skipped, and the rest are joined with commas, so
                // items with IDs 3 and 7 give '3,7'.
                string val = lr.ListItems[i].GetValueMemberFromLookup(joinedListIdField);
                if(!string.IsNullOrEmpty(val))
                {
                    if (fieldValue != "")
                        fieldValue += ",";

                    fieldValue += val;

                    // also add additional fields if provided
                    if (joinedFields != null)
                    {
                        foreach (string joinedField1 in joinedFields)
                        {
                            // Extra field values are recorded against each item's ID value, so
                            // they travel back with the spec in JoinedData.
                            result.AddJoinedData(lr.ListItems[i].GetValue(joinedListIdField), joinedField1, lr.ListItems[i].GetValue(joinedField1));    
                        }
                        
                    }
                }
            }
            // Reached when items came back but every ID was empty. The same '-1' spec as for an
            // empty result is returned.
            if (fieldValue == "")
            {
                return new SearchSpec()
                {
                    FieldName = thisField,
                    FieldValue = "-1",
                    Operator = "In",
                    Clause = spec.Clause,
                    Type = "Lookup",
                    IgnoreBlank = spec.IgnoreBlank,
                    LeftParenthesis = spec.LeftParenthesis,
                    RightParenthesis = spec.RightParenthesis,
                    List = spec.List
                };
            }
            return new SearchSpec()
            {
                FieldName = thisField,
                FieldValue = fieldValue,
                Operator = "In",
                Clause = spec.Clause,
                Type = "Lookup",
                IgnoreBlank = spec.IgnoreBlank,
                LeftParenthesis = spec.LeftParenthesis,
                RightParenthesis = spec.RightParenthesis,
                List = spec.List,
                MaxCountForInOperator = spec.MaxCountForInOperator,
                JoinedData = result.JoinedData
            };
        }

        /// <summary>
        /// Makes a file name usable in a URL while keeping its extension as given. Each '..'
        /// becomes '__', a trailing '.' before the extension becomes '_', and characters that
        /// SPEncode rejects in URLs are removed. 'report..v1..pdf' has extension '.pdf' and base
        /// 'report..v1.', which becomes 'report__v1.' and then 'report__v1_', giving
        /// 'report__v1_.pdf'.
        /// </summary>
        public static string CleanFileName(string fileName)
        {
            string extension = Path.GetExtension(fileName);
            string fileWithoutExt = Path.GetFileNameWithoutExtension(fileName);

            // Replace works on non-overlapping pairs, and the loop repeats it until no '..'
            // remains.
            while (fileWithoutExt.Contains(".."))
            {
                fileWithoutExt = fileWithoutExt.Replace("..", "__");
            }

            if (fileWithoutExt.EndsWith("."))
            {
                fileWithoutExt = fileWithoutExt.Substring(0, fileWithoutExt.Length - 1) + "_";
            }

            char[] illegalChars = fileWithoutExt.ToCharArray();
            foreach (char ic in illegalChars)
            {
                // Each rejected character is removed everywhere on the first pass over it, so
                // later copies in the array find nothing left to replace.
                if (!SPEncode.IsLegalCharInUrl(ic))
                {
                    fileWithoutExt = fileWithoutExt.Replace(ic.ToString(), "");
                }
            }

            return string.Format("{0}{1}", fileWithoutExt, extension);
        }
    }
}
