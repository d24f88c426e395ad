/*
 * Serves SharePoint list data and form designs to form clients through ASMX web methods. It reads
 * single items, versions, attachments, and filtered, joined or aggregated collections. It also
 * writes, deletes and batches records, uploads and copies documents, handles approval and
 * check-in, and pushes items to a site in another farm through a DataServices proxy. Methods that
 * touch lists open their own SPSite and SPWeb in using blocks for each call, so no SharePoint
 * object outlives a request. IntLoad is the shared query path behind Load, LoadAll, the
 * aggregation methods, DeleteRecords and GetDashboardDesign, while LoadRecord and UpdateRecord are
 * reused by lookup resolution, uploads, cross-farm copies and design saving. Most methods catch
 * exceptions and return them in an ErrorMessage field, often preferring the inner exception's
 * message, so callers must check that field rather than expect a SOAP fault.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.Services;
using System.Xml.Linq;
using BELRELIO.PowerWebForms.ExpressionEvaluator;
using Microsoft.BusinessData.Runtime;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Taxonomy;
using System.Net;
using Microsoft.SharePoint.Utilities;
using System.Web.Script.Services;
using System.Data;
using System.Data.SqlClient;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// The attributes publish the class as an ASMX service bound to WS-I Basic Profile 1.1.
    /// ScriptService also lets script callers invoke its web methods, and ToolboxItem(false) keeps
    /// the class out of the designer toolbox.
    /// </summary>
    [WebService(Namespace = "http://forms-services.example/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.ComponentModel.ToolboxItem(false)]
    [ScriptService]
    public class DataServices : System.Web.Services.WebService
    {
        #region Load

        /// <summary>
        /// Returns one item, either current or a stored version, wrapped in ListItemResult. ID
        /// stays a string because lists that Utils.HasExternalDataSource flags get the raw text
        /// through Utils.GetExternalListItem, while other lists convert it with Convert.ToInt32. A
        /// missing item or version yields ListItem null with no ErrorMessage; only exceptions fill
        /// ErrorMessage, so callers test ListItem for null as well as the message.
        /// </summary>
        [WebMethod]
        [ScriptMethod(ResponseFormat = ResponseFormat.Json)]
        public ListItemResult LoadRecord(string ListUrl, string ListIdOrName, string ID, int versionNo)
        {
            try
            {
                // requestStart only feeds the elapsed-time debug line after the lookup and has no
                // effect on the result.
                DateTime requestStart = DateTime.Now;
                Utils.Debug("DataServices.LoadRecord ListUrl=" + ListUrl + ", ListName=" + ListIdOrName + ", ID=" + ID.ToString() + ", version=" + versionNo);
                ListItem returnedItem = null;
                SPListItem currentItem = null;
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        // Any failure while locating the item is replaced by a fixed not-found
                        // message, including the FormatException Convert.ToInt32 raises when an
                        // ordinary list gets an ID such as "abc". Because the new exception has no
                        // inner exception, the outer catch reports exactly that text.
                        try
                        {
                            if (!Utils.HasExternalDataSource(curList))
                            {
                                currentItem = Utils.GetListItem(curList, Convert.ToInt32(ID));
                            }
                            else
                            {
                                currentItem = Utils.GetExternalListItem(curList, ID);
                            }
                        }
                        catch (Exception)
                        {
                            throw new Exception("List item (ID:" + ID + ") was not found");
                        }

                        // Reaching here with currentItem null leaves returnedItem null, and the
                        // method still returns a result with no ErrorMessage.
                        if (currentItem != null)
                        {
                            // Zero and negative values select the live item. Any positive
                            // versionNo is passed unchanged to Versions.GetVersionFromID, so it
                            // must be a version ID that the item's version collection knows, not a
                            // position in the history.
                            if (versionNo <= 0)
                            {
                                Utils.Debug("DataServices.LoadRecord No Version Selected. Retrieving Current Record");
                                returnedItem = new ListItem(currentItem);
                            }
                            else
                            {
                                Utils.Debug("DataServices.LoadRecord Version Selected. Retrieving Version " + versionNo.ToString());
                                SPListItemVersion currentVersion = currentItem.Versions.GetVersionFromID(versionNo);
                                // An unknown version leaves returnedItem null, which again
                                // surfaces as a result with neither item nor error.
                                if (currentVersion != null)
                                {
                                    returnedItem = new ListItem(currentVersion);
                                }
                            }
                        }

                        TimeSpan elapsed = DateTime.Now - requestStart;
                        Utils.Debug("TIME_SPAN for LoadRecord " + elapsed.ToString());
                    }
                }
                return new ListItemResult()
                {
                    ListItem = returnedItem
                };
            }
            catch (Exception loadErr)
            {
                // The inner exception's message replaces the outer one when present, so a wrapped
                // cause is reported rather than its wrapper; the same preference repeats in most
                // catch blocks below.
                string errMessage = loadErr.Message;
                if (loadErr.InnerException != null)
                {
                    errMessage = loadErr.InnerException.Message;
                }
                Utils.Error("DataServices.LoadRecord ERROR : " + errMessage);
                return new ListItemResult()
                {
                    ListItem = null,
                    ErrorMessage = errMessage
                };
            }
        }

        /// <summary>
        /// Lists the item's attachments as Attachment records carrying file name, full URL and byte
        /// size. Unlike LoadRecord there is no inner try, so a non-numeric ID on an ordinary list
        /// reaches the outer catch with the FormatException's own message.
        /// </summary>
        [WebMethod]
        public AttachmentsResult LoadRecordAttachments(string ListUrl, string ListIdOrName, string ID)
        {
            try
            {
                DateTime requestStart = DateTime.Now;
                AttachmentsResult returnRes = new AttachmentsResult();
                Utils.Debug("DataServices.LoadRecordAttachments ListUrl=" + ListUrl + ", ListName=" + ListIdOrName + ", ID=" + ID.ToString());
                SPListItem currentItem = null;
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        if (!Utils.HasExternalDataSource(curList))
                        {
                            currentItem = Utils.GetListItem(curList, Convert.ToInt32(ID));
                        }
                        else
                        {
                            currentItem = Utils.GetExternalListItem(curList, ID);
                        }
                        // For a null item nothing is added and no error is set, so the caller sees
                        // the same result as for an item without attachments.
                        if (currentItem != null)
                        {
                            foreach (string attachment in currentItem.Attachments)
                            {
                                Attachment thisAttach = new Attachment();
                                thisAttach.Filename = attachment;
                                // The URL is built from the collection's UrlPrefix, adding a slash
                                // only when missing. A prefix ending in "/Attachments/5/" plus
                                // "a.pdf" gives ".../Attachments/5/a.pdf", and a prefix ending in
                                // "/5" gets "/5/a.pdf". A null prefix becomes "", which yields
                                // "/a.pdf".
                                thisAttach.FullPath = currentItem.Attachments.UrlPrefix ?? "";
                                if (!thisAttach.FullPath.EndsWith("/"))
                                {
                                    thisAttach.FullPath += "/";
                                }
                                thisAttach.FullPath += attachment;
                                // Sizing sits in its own try so that one unreadable file only
                                // loses its size. The entry is still added below, with whatever
                                // Size the Attachment constructor left.
                                try
                                {
                                    SPFile att = thisWeb.GetFile(thisAttach.FullPath);
                                    thisAttach.Size = att.Length;
                                }
                                catch (Exception exx)
                                {
                                    Utils.Error("DataServices.LoadRecordAttachments ERROR : Could not get attachment file size for " + thisAttach.FullPath + ". Details: " + exx.Message);
                                }
                                returnRes.Attachments.Add(thisAttach);
                            }
                        }
                    }
                }

                TimeSpan elapsed = DateTime.Now - requestStart;
                Utils.Debug("TIME_SPAN for LoadAttachments " + elapsed.ToString());
                return returnRes;
            }
            catch (Exception loadErr)
            {
                string errMessage = loadErr.Message;
                if (loadErr.InnerException != null)
                {
                    errMessage = loadErr.InnerException.Message;
                }
                Utils.Error("DataServices.LoadRecordAttachments ERROR : " + errMessage);
                return new AttachmentsResult()
                {
                    ErrorMessage = errMessage
                };
            }
        }

        /// <summary>
        /// Adds one attachment to an item from raw bytes. A null item returns an empty VoidResult,
        /// the same as success, and nothing is stored.
        /// </summary>
        [WebMethod]
        public VoidResult AddRecordAttachment(string ListUrl, string ListIdOrName, string ID, byte[] data, string filename)
        {
            try
            {
                DateTime requestStart = DateTime.Now;
                VoidResult returnRes = new VoidResult();
                Utils.Debug("DataServices.AddRecordAttachment ListUrl=" + ListUrl + ", ListName=" + ListIdOrName + ", ID=" + ID.ToString() + ", Filename=" + filename);
                SPListItem currentItem = null;
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        if (!Utils.HasExternalDataSource(curList))
                        {
                            currentItem = Utils.GetListItem(curList, Convert.ToInt32(ID));
                        }
                        else
                        {
                            currentItem = Utils.GetExternalListItem(curList, ID);
                        }
                        if (currentItem != null)
                        {
                            // Attachments.Add stages the file, and SystemUpdate(false) commits it
                            // without incrementing the item's version and without changing the
                            // Modified and Editor values.
                            currentItem.Attachments.Add(filename, data);
                            currentItem.SystemUpdate(false);
                        }
                    }
                }

                TimeSpan elapsed = DateTime.Now - requestStart;
                Utils.Debug("TIME_SPAN for AddRecordAttachment " + elapsed.ToString());
                return returnRes;
            }
            catch (Exception addErr)
            {
                string errMessage = addErr.Message;
                if (addErr.InnerException != null)
                {
                    errMessage = addErr.InnerException.Message;
                }
                Utils.Error("DataServices.AddRecordAttachment ERROR : " + errMessage);
                return new VoidResult()
                {
                    ErrorMessage = errMessage
                };
            }
        }

        /// <summary>
        /// Returns the history of one field's values across the item's versions through
        /// Utils.GetFieldValueVersions, with count and dateDescending passed straight through. Any
        /// failure is only written to the debug log and yields the same empty array as an empty ID,
        /// so callers see no difference between an error and an empty history.
        /// </summary>
        [WebMethod]
        public ListItemValueHistory[] GetFieldValueHistory(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending)
        {
            List<ListItemValueHistory> items = new List<ListItemValueHistory>();
            if (string.IsNullOrEmpty(ID))
            {
                return items.ToArray();
            }
            try
            {
                DateTime requestStart = DateTime.Now;
                // This overload of Utils.GetListItem takes the URL and list directly and receives
                // an integer made by Convert.ToInt32, so only numeric IDs can be addressed here.
                SPListItem item = Utils.GetListItem(ListUrl, ListIdOrName, System.Convert.ToInt32(ID));
                // The using disposes item.Web.Site once the versions are read, so the item must
                // not be used after this block.
                using (item.Web.Site)
                {
                    var valueVersions = Utils.GetFieldValueVersions(item, fieldName, count, dateDescending);
                    TimeSpan elapsed = DateTime.Now - requestStart;
                    Utils.Debug("TIME_SPAN for GetFieldValueHistory " + elapsed.ToString());
                    return valueVersions.ToArray();
                }
            }
            catch (Exception getErr)
            {
                Utils.Debug("GetFieldValueHistory ERROR " + getErr.Message);
                return items.ToArray();
            }
        }

        /// <summary>
        /// Returns whole records as they were in past versions, for the requested fieldNames,
        /// through Utils.GetRecordVersions. An empty ID gives an empty array with no error. A
        /// failure sets ErrorMessage and replaces ListItems with null, so callers must check the
        /// message before reading the array.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadRecordHistory(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending)
        {
            ListItemCollectionResult res = new ListItemCollectionResult();
            res.ListItems = new ListItem[0];
            if (string.IsNullOrEmpty(ID))
            {
                return res;
            }
            try
            {
                DateTime requestStart = DateTime.Now;
                SPListItem item = Utils.GetListItem(ListUrl, ListIdOrName, System.Convert.ToInt32(ID));
                using (item.Web.Site)
                {
                    var versions = Utils.GetRecordVersions(item, fieldNames, count, dateDescending);
                    res.ListItems = versions.ToArray();
                    TimeSpan elapsed = DateTime.Now - requestStart;
                    Utils.Debug("TIME_SPAN for LoadRecordHistory " + elapsed.ToString());
                    return res;
                }
            }
            catch (Exception loadErr)
            {
                Utils.Debug("LoadRecordHistory ERROR " + loadErr.Message);
                res.ErrorMessage = loadErr.Message;
                res.ListItems = null;
                return res;
            }
        }

        /// <summary>
        /// Loads all items of a list, optionally through a view.
        /// </summary>
        [WebMethod]
        [ScriptMethod(ResponseFormat = ResponseFormat.Json)]
        public ListItemCollectionResult LoadAll(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending)
        {
            // A plain load with no specs, null field names, rowLimit 0 and no compression,
            // optionally shaped by a view and a sort. IntLoad does the actual work.
            return IntLoad(ListUrl, ListIdOrName, null, null, viewIdOrName, sortField, sortAscending, 0, false);
        }

        /// <summary>
        /// Reads one value from item, optionally reformatting it. A field spec of the form
        /// "{format:field}" names the field after the colon and a format before it, while plain
        /// names are read unchanged. internalFieldName always returns the bare field name so
        /// callers can store the result under the real column. Example: "{yyyy-MM:Created}" reads
        /// Created and, if it parses as a date, returns it as year-month.
        /// </summary>
        private string GetFormattedValue(ListItem item, string fieldName, out string internalFieldName)
        {
            internalFieldName = fieldName;
            string retVal = "";
            int curlyColon = fieldName.IndexOf(':');
            // The spec form needs a leading brace, a trailing brace and a colon after the first
            // character. "{Created}" has no colon, so it is treated as a plain field name, braces
            // included.
            if (fieldName.StartsWith("{") && fieldName.EndsWith("}") && curlyColon > 0)
            {
                // For "{yyyy-MM:Created}" the colon is at index 8 and the length is 17, so the
                // field is Substring(9, 7) = "Created" and the format is Substring(1, 7) =
                // "yyyy-MM".
                internalFieldName = fieldName.Substring(curlyColon + 1, fieldName.Length - curlyColon - 2);
                string format = fieldName.Substring(1, curlyColon - 1);

                string value = item.GetValue(internalFieldName);
                // An empty or null value yields "" whatever the format.
                if (!string.IsNullOrEmpty(value))
                {
                    // Only formats containing "yyyy" or "MM" are treated as dates: "dd/MM"
                    // qualifies, but "N2" leaves the value as read. DateTime.TryParse uses the
                    // thread's current culture, and an unparsable value is returned raw.
                    if (format.Contains("yyyy") || format.Contains("MM"))
                    {
                        DateTime dt = DateTime.Today;
                        if (DateTime.TryParse(value, out dt))
                        {
                            retVal = dt.ToString(format);
                        }
                        else
                        {
                            retVal = value;
                        }
                    }
                    else
                    {
                        retVal = value;
                    }
                }
            }
            else
            {
                retVal = item.GetValue(fieldName);
            }

            return retVal;
        }

        /// <summary>
        /// Groups the rows of an IntLoad result into one output row per group. The group key is the
        /// formatted value of each GroupByFields entry joined with ";". Each SummaryFields entry is
        /// summed as a double, and "__Count" holds the number of rows in the group. Output rows
        /// carry only the group fields, the summed fields and "__Count".
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadAggregated(
            string ListUrl, string ListIdOrName,
            SearchSpec[] Specs,
            string[] GroupByFields,
            string[] SummaryFields,
            string viewIdOrName, string sortField, bool sortAscending)
        {
            Utils.Debug("############################ LOAD AGGREGATED ############################");
            // Summary values are parsed and written in en-US, so sums round-trip with a dot
            // decimal separator whatever the server culture; under NumberStyles.Any, "1,234.5"
            // parses as 1234.5.
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            // The load passes FieldNames null, so the shape of each row is decided by IntLoad and
            // the view. An ErrorMessage from the load is returned as is.
            ListItemCollectionResult resCol = IntLoad(ListUrl, ListIdOrName, Specs, null, viewIdOrName, sortField, sortAscending, 0, false);
            if (!string.IsNullOrEmpty(resCol.ErrorMessage))
            {
                return resCol;
            }

            Dictionary<string, ListItem> items = new Dictionary<string, ListItem>();
            string key = "";
            foreach (var item in resCol.ListItems)
            {
                // Example: grouping by Region and "{yyyy:Created}" gives a row in North the key
                // "North;" followed by its formatted year.
                key = "";
                foreach (var groupByField in GroupByFields)
                {
                    if (key != "")
                    {
                        key += ";";
                    }
                    string internalFieldName = groupByField;
                    key += GetFormattedValue(item, groupByField, out internalFieldName);
                }
                // A row whose key is already present adds into that group's existing output row
                // rather than creating a new one.
                if (items.ContainsKey(key))
                {
                    var existing = items[key];
                    foreach (string summaryField in SummaryFields)
                    {
                        // "__Count" is skipped in the summing loop because it is maintained
                        // separately below, so listing it among SummaryFields does not double it.
                        if (summaryField != "__Count")
                        {
                            double v1 = 0.0;
                            // Both sides are parsed with TryParse, which leaves 0 on failure, so a
                            // blank or non-numeric value adds nothing. An existing "10.5" plus "4"
                            // is stored back as "14.5", while "10.5" plus "n/a" stays "10.5".
                            double.TryParse(existing.GetValue(summaryField), System.Globalization.NumberStyles.Any, ci, out v1);
                            double v2 = 0.0;
                            double.TryParse(item.GetValue(summaryField), System.Globalization.NumberStyles.Any, ci, out v2);
                            v1 += v2;
                            existing.SetValue(summaryField, v1.ToString(ci));
                        }
                    }

                    // The running count is read back from the row, incremented and written again,
                    // so "1" becomes "2" on the second row of a group.
                    int count = 0;
                    string normalCount = existing.GetValue("__Count");
                    if (!string.IsNullOrEmpty(normalCount))
                    {
                        int.TryParse(normalCount, System.Globalization.NumberStyles.Any, Utils.CI_US, out count);
                    }
                    count++;
                    existing.SetValue("__Count", count.ToString());
                }
                else
                {
                    // For the first row of a group, the output row starts with "__Count" = "1". It
                    // is registered in the dictionary before its values are filled; this works
                    // because the dictionary holds the same object.
                    ListItem newItem = new ListItem();
                    newItem.SetValue("__Count", "1");
                    items.Add(key, newItem);
                    foreach (var groupByField in GroupByFields)
                    {
                        string internalFieldName = groupByField;
                        string val = GetFormattedValue(item, groupByField, out internalFieldName);
                        // The value is stored under the bare field name, so "{yyyy:Created}" lands
                        // in Created holding the formatted year rather than the full date.
                        newItem.SetValue(internalFieldName, val);
                    }
                    foreach (string summaryField in SummaryFields)
                    {
                        if (summaryField != "__Count")
                        {
                            double v1 = 0.0;
                            // The initial value goes through the same parse, so a non-numeric
                            // first value is stored as "0" and later rows add onto it.
                            double.TryParse(item.GetValue(summaryField), System.Globalization.NumberStyles.Any, ci, out v1);
                            newItem.SetValue(summaryField, v1.ToString(ci));
                        }
                    }
                }
            }

            // Output order follows the dictionary's enumeration, not sortField; IntLoad's sort
            // only decides the order in which rows are visited.
            List<ListItem> resultItems = new List<ListItem>();
            foreach (KeyValuePair<string, ListItem> pair in items)
            {
                resultItems.Add(pair.Value);
            }

            return new ListItemCollectionResult()
            {
                ListItems = resultItems.ToArray(),
                ErrorMessage = ""
            };
        }

        /// <summary>
        /// Counts rows per column and value. For each GroupByFields entry and each distinct value
        /// seen in any of the group fields, it emits one row with Column, Value and Count. Values
        /// are pooled across all group fields, so every field gets a row for every value, including
        /// zero counts. Example: Status values Open and Closed plus Priority value High give six
        /// rows, such as Status/High/0 and Priority/Open/0.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadCountByFieldNameAndValue(
            string ListUrl, string ListIdOrName,
            SearchSpec[] Specs,
            string[] GroupByFields,
            string viewIdOrName, string sortField, bool sortAscending)
        {
            Utils.Debug("############################ LOAD AGGREGATED INVERTED ############################");
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            ListItemCollectionResult resCol = IntLoad(ListUrl, ListIdOrName, Specs, null, viewIdOrName, sortField, sortAscending, 0, false);
            if (!string.IsNullOrEmpty(resCol.ErrorMessage))
            {
                return resCol;
            }

            // Without group fields, the loaded rows are returned unchanged instead of count rows.
            if (GroupByFields == null || GroupByFields.Length == 0)
            {
                return resCol;
            }

            List<ListItem> returnItems = new List<ListItem>();
            // globalValues keeps first-seen order, so output rows follow the order in which values
            // first appear. If GetValue returns null, that null is pooled like any other value.
            List<string> globalValues = new List<string>();
            foreach (var item in resCol.ListItems)
            {
                foreach (var groupByField in GroupByFields)
                {
                    string groupVal = item.GetValue(groupByField);
                    if (!globalValues.Contains(groupVal))
                    {
                        globalValues.Add(groupVal);
                    }
                }
            }

            // Counting scans all rows for each column/value pair, so the work grows with fields ×
            // distinct values × rows.
            foreach (var groupByField in GroupByFields)
            {
                foreach (string globalValue in globalValues)
                {
                    var newItem = new ListItem();
                    newItem.SetValue("Column", groupByField);
                    newItem.SetValue("Value", globalValue);

                    // actual aggregation (generate count)
                    int counter = 0;
                    foreach (var item in resCol.ListItems)
                    {
                        var groupValue = item.GetValue(groupByField);
                        // Comparison is exact string equality, so "open" and "Open" are counted as
                        // different values.
                        if (groupValue == globalValue)
                        {
                            counter++;
                        }
                    }

                    newItem.SetValue("Count", counter.ToString());
                    returnItems.Add(newItem);
                }
            }
            return new ListItemCollectionResult()
            {
                ListItems = returnItems.ToArray(),
                ErrorMessage = ""
            };
        }

        /// <summary>
        /// Returns the bytes and name of the document behind one library item. It has no WebMethod
        /// attribute, so it can only be called from code. The whole file is read into memory with
        /// OpenBinary, and failures are returned with File null.
        /// </summary>
        public SharepointFileResult LoadDocumentLibraryFile(string ListUrl, string ListIdOrName, int ItemID)
        {
            try
            {
                Utils.Debug("############################ LOADDOCUMENTLIBRARYFILE ############################");
                SharepointFile file = null;
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList thisList = Utils.GetList(thisWeb, ListIdOrName);
                        // GetItemById throws for an unknown ID. For an item that is not a
                        // document, .File is null and the next line throws. Both cases end in the
                        // catch.
                        SPFile spFile = thisList.GetItemById(ItemID).File;
                        string filename = spFile.Name;
                        file = new SharepointFile();
                        file.FileName = filename;
                        file.ListItemID = ItemID;
                        file.Contents = spFile.OpenBinary();
                    }
                }
                return new SharepointFileResult()
                {
                    File = file
                };
            }
            catch (Exception loadErr)
            {
                string errMessage = loadErr.Message;
                if (loadErr.InnerException != null)
                {
                    errMessage = loadErr.InnerException.Message;
                }
                Utils.Error("DataServices.Load ERROR : " + errMessage);
                return new SharepointFileResult()
                {
                    File = null,
                    ErrorMessage = errMessage
                };
            }
        }

        /// <summary>
        /// Returns every attachment of one item, with contents loaded into memory; like
        /// LoadDocumentLibraryFile, it is not a web method. Any failing attachment aborts the whole
        /// call, and the catch returns an empty array with the message.
        /// </summary>
        public SharepointFilesResult LoadListItemAttachments(string ListUrl, string ListIdOrName, int ItemID)
        {
            try
            {
                Utils.Debug("############################ LOADLISTITEMATTACHMENTS ############################");
                List<SharepointFile> files = new List<SharepointFile>();
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList thisList = Utils.GetList(thisWeb, ListIdOrName);
                        SPListItem spItem = thisList.GetItemById(ItemID);
                        foreach (string attachmentName in spItem.Attachments)
                        {
                            SPFile spFile = thisWeb.GetFile(spItem.Attachments.UrlPrefix + attachmentName);
                            string filename = spFile.Name;
                            SharepointFile file = new SharepointFile();
                            file.FileName = filename;
                            file.ListItemID = ItemID;
                            file.Contents = spFile.OpenBinary();
                            files.Add(file);
                        }
                    }
                }
                return new SharepointFilesResult()
                {
                    Files = files.ToArray()
                };
            }
            catch (Exception loadErr)
            {
                string errMessage = loadErr.Message;
                if (loadErr.InnerException != null)
                {
                    errMessage = loadErr.InnerException.Message;
                }
                Utils.Error("DataServices.Load ERROR : " + errMessage);
                return new SharepointFilesResult()
                {
                    Files = new SharepointFile[0],
                    ErrorMessage = errMessage
                };
            }
        }

        [WebMethod]
        public ListItemCollectionResult LoadUserProfiles(string SiteUrl, SearchSpec[] Specs, string[] FieldNames)
        {
            // Passes the site URL, filters and field names unchanged to UserProfileHelper.
            return UserProfileHelper.LoadUserProfiles(SiteUrl, Specs, FieldNames);
        }

        /// <summary>
        /// Loads one user profile by site user ID or by account name. UserID wins when both are
        /// given. Either one becomes a single Equals filter on "__SiteUserID" or "AccountName",
        /// with field names left null. With neither, an empty result with an empty ErrorMessage is
        /// returned without calling the helper.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadUserProfile(string SiteUrl, string AccountName, string UserID)
        {
            if (!string.IsNullOrEmpty(UserID))
            {
                return UserProfileHelper.LoadUserProfiles(SiteUrl, new SearchSpec[] { 
                    new SearchSpec() { FieldName = "__SiteUserID", FieldValue = UserID, Operator = "Equals" } }, null);
            }
            else if (!string.IsNullOrEmpty(AccountName))
            {
                return UserProfileHelper.LoadUserProfiles(SiteUrl, new SearchSpec[] { 
                    new SearchSpec() { FieldName = "AccountName", FieldValue = AccountName, Operator = "Equals" } }, null);
            }
            else
            {
                ListItemCollectionResult res = new ListItemCollectionResult();
                res.ErrorMessage = "";
                res.ListItems = new ListItem[0];
                return res;
            }
        }

        /// <summary>
        /// Creates a document from a template file. The template's bytes are read from this web and
        /// uploaded under fileName through UploadInDocumentLibrary, which also applies attributes
        /// and overwrite. The new item is then read back to report its name and full URL. Every
        /// failure, including an empty templateURL, is returned in ErrorMessage.
        /// </summary>
        [WebMethod]
        public AttachmentResult CreateFile(string siteUrl, string listIdOrName, string folderName,
            string templateURL, string fileName, ListItem attributes,
            bool overwrite)
        {
            AttachmentResult res = new AttachmentResult();
            try
            {
                Utils.Debug("############################ CreateFile ############################");
                if (string.IsNullOrEmpty(templateURL))
                {
                    throw new Exception("TemplateURL is empty!");
                }

                using (SPSite thisSite = new SPSite(siteUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        Utils.Debug("Getting template " + templateURL);
                        // GetFile resolves templateURL against this web, and OpenBinary loads the
                        // whole template into memory.
                        byte[] contents = thisWeb.GetFile(templateURL).OpenBinary();
                        Utils.Debug("Uploading file");
                        // int.Parse needs the upload to have returned an item whose "ID" value is
                        // numeric; any exception on this path is handled by the catch below.
                        int id = int.Parse(UploadInDocumentLibrary(siteUrl, listIdOrName, folderName, fileName, contents, attributes, overwrite).ListItem.GetValue("ID"));
                        // The item is fetched again through this web by the uploaded ID, so the
                        // reported name and file URL are the ones the library stored.
                        SPListItem item = Utils.GetListItem(Utils.GetList(thisWeb, listIdOrName), id);
                        res.Attachment = new Attachment();
                        res.Attachment.Filename = item.Name;
                        // FullPath joins the web URL, a slash and the file's web-relative URL, for
                        // example the web URL followed by "/Docs/report.docx".
                        res.Attachment.FullPath = item.Web.Url + "/" + item.File.Url;
                    }
                }
            }
            catch (Exception loadErr)
            {
                string errMessage = loadErr.Message;
                if (loadErr.InnerException != null)
                {
                    errMessage = loadErr.InnerException.Message;
                }
                Utils.Error("DataServices.CreateFile ERROR : " + errMessage);
                res.ErrorMessage = errMessage;
            }
            return res;
        }

        /// <summary>
        /// Copies one document between libraries reachable from this farm. The source file is read
        /// into memory, renamed if targetFileName is given, and written by UploadInDocumentLibrary,
        /// which handles folder, overwrite and attributes and returns the new item. Any exception
        /// is reported with only its top-level message.
        /// </summary>
        [WebMethod]
        public ListItemResult CopyFile(string sourceUrl, string sourceList, string docID,
            string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite)
        {
            try
            {
                using (SPSite thisSite = new SPSite(sourceUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        // GetItemById throws for an unknown docID. A non-document item has a null
                        // File, which makes OpenBinary on the next line fail.
                        SPFile curFile = Utils.GetList(thisWeb, sourceList).GetItemById(Convert.ToInt32(docID)).File;
                        byte[] bytes = curFile.OpenBinary();

                        string trgFilename = "";
                        // An empty or null targetFileName keeps the source name, so "a.docx" is
                        // uploaded as "a.docx".
                        if (string.IsNullOrEmpty(targetFileName))
                        {
                            trgFilename = curFile.Name;
                        }
                        else
                        {
                            trgFilename = targetFileName;
                        }
                        return UploadInDocumentLibrary(targetUrl, targetList, targetFolder, trgFilename, bytes, attributes, overwrite);
                    }
                }
            }
            catch (Exception cfErr)
            {
                return new ListItemResult()
                {
                    ErrorMessage = cfErr.Message
                };
            }
        }

        /// <summary>
        /// Pushes a list item and its attachments to a list on a remote site through the
        /// DataServices proxy. The remote item gets the source Title plus the attributes. When
        /// matchingFieldName is given, the first remote item whose field equals matchingFieldValue
        /// is updated instead of a new one being inserted, and its attachments are deleted first.
        /// The source attachments are then uploaded one by one, and the remote item is reloaded and
        /// converted back to a local ListItem. A thrown error ends the operation with its message,
        /// even if some remote changes were already made.
        /// </summary>
        [WebMethod]
        public ListItemResult CopyListItemWithAttachmentsToAnotherFarmSite(string sourceUrl, string sourceList, string itemID,
            string targetUrl, string targetList, ListItem attributes,
            string matchingFieldName, string matchingFieldValue, string credentialsName
            )
        {
            try
            {
                string str = "*****************CopyListItemWithAttachmentsToAnotherFarmSite************";
                Utils.Debug(str);
                str = "CopyListItemWithAttachmentsToAnotherFarmSite: Copying list item from " + sourceUrl + " list " + sourceList + " to " + targetUrl + " list " + targetList + " (itemID: " + itemID + ")";
                Utils.Debug(str);
                // LoadRecord reports a missing item as ListItem null, so that case is turned into
                // an exception here. Any ErrorMessage from LoadRecord is not carried into the
                // thrown text.
                ListItemResult srcItemRes = LoadRecord(sourceUrl, sourceList, itemID, 0);
                if (srcItemRes.ListItem == null)
                {
                    throw new Exception("List Item not found");
                }

                ListItem srcItem = srcItemRes.ListItem;

                // The proxy is pointed at a fixed service path below targetUrl, so the remote site
                // must answer at that path.
                BELRELIO.PowerWebForms.PWFWebServices.DataServices ds = new BELRELIO.PowerWebForms.PWFWebServices.DataServices();
                ds.Url = targetUrl + "/_layouts/BELRELIO/PowerWebForms/PWFDataServices.asmx";
                // Credentials are read only when a name is given. Without a name, or when nothing
                // comes back for it, the calls run as CredentialCache.DefaultCredentials, the
                // security context of the running process or impersonated user.
                string credsStr = "";
                if (!string.IsNullOrEmpty(credentialsName))
                {
                    credsStr = Encryption.GetCredentials(sourceUrl, credentialsName);
                }
                if (string.IsNullOrEmpty(credsStr))
                {
                    ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                }
                else
                {
                    // The stored string is split on ";" with empty parts dropped. "user1;pass1"
                    // gives a NetworkCredential with no domain, "user1;pass1;DOM" adds domain DOM,
                    // and a single part falls back to default credentials.
                    string[] userParams = credsStr.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    if (userParams.Length >= 2)
                    {
                        string username = userParams[0];
                        string pwd = userParams[1];
                        string domainName = "";
                        if (userParams.Length > 2)
                        {
                            domainName = userParams[2];
                        }
                        ds.Credentials = new System.Net.NetworkCredential(username, pwd, domainName);
                    }
                    else
                    {
                        ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                    }
                }

                // Only Title is taken from the source item; every other remote value comes from
                // attributes, which are applied after Title.
                ListItem newItem = new ListItem();
                newItem.SetValue("Title", srcItem.GetValue("Title"));
                string targetFolder = "";
                if (attributes != null)
                {
                    for (int x = 0; x < attributes.Values.Count; x++)
                    {
                        // An attribute named "__Folder" is not sent as a field; its value becomes
                        // the folder for a newly inserted remote item.
                        if (attributes.Values[x].Name == "__Folder")
                        {
                            targetFolder = attributes.Values[x].Value;
                        }
                        else
                        {
                            newItem.SetValue(attributes.Values[x].Name, attributes.Values[x].Value);
                        }
                    }
                }

                BELRELIO.PowerWebForms.PWFWebServices.ListItem existingItem = null;
                // Matching uses a single text Equals filter and asks only for the ID column, with
                // no view and no row limit. With an empty matchingFieldName the search is skipped
                // and a new item is always inserted.
                if (!string.IsNullOrEmpty(matchingFieldName))
                {
                    List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec> specs = new List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec>();
                    specs.Add(new BELRELIO.PowerWebForms.PWFWebServices.SearchSpec()
                    {
                        FieldName = matchingFieldName,
                        FieldValue = matchingFieldValue,
                        Operator = "Equals",
                        Type = "Text",
                        MaxCountForInOperator = 0,
                        Clause = "AND"
                    });
                    // A remote load error aborts the copy before anything is written remotely.
                    BELRELIO.PowerWebForms.PWFWebServices.ListItemCollectionResult listItemsRes = ds.Load(targetUrl, targetList, specs.ToArray(), new string[] { "ID" }, null, null, true, 0);
                    if (!string.IsNullOrEmpty(listItemsRes.ErrorMessage))
                    {
                        throw new Exception("Error while reading from remote farm: " + listItemsRes.ErrorMessage);
                    }
                    // When several remote items match, only the first one returned is updated; the
                    // others are left untouched.
                    if (listItemsRes.ListItems != null && listItemsRes.ListItems.Count() > 0)
                    {
                        existingItem = listItemsRes.ListItems[0];
                    }
                }

                string itemId = "";
                // The remote attachments are deleted before the update so that the upload loop
                // below replaces them rather than adding to them. The BoolResult of each delete is
                // not inspected.
                if (existingItem != null)
                {
                    Utils.Debug("CopyListItemWithAttachmentsToAnotherFarmSite: Updating existing item on target site");
                    itemId = ListItem.FromRemoteListItem(existingItem).GetValue("ID");
                    BELRELIO.PowerWebForms.PWFWebServices.AttachmentsResult attachments = ds.LoadRecordAttachments(targetUrl, targetList, itemId);
                    if (attachments.Attachments != null)
                    {
                        foreach (BELRELIO.PowerWebForms.PWFWebServices.Attachment attach in attachments.Attachments)
                        {
                            ds.DeleteAttachment(targetUrl, targetList, itemId, attach.Filename);
                        }
                    }
                    // Setting ID lets the remote UpdateRecord locate the matched item.
                    newItem.SetValue("ID", itemId);
                    BELRELIO.PowerWebForms.PWFWebServices.ListItemResult updateRes = ds.UpdateRecord(targetUrl, targetList, newItem.ToRemoteListItem());
                    if (!string.IsNullOrEmpty(updateRes.ErrorMessage))
                    {
                        throw new Exception("Error updating record in remote farm: " + updateRes.ErrorMessage);
                    }
                }
                else
                {
                    Utils.Debug("CopyListItemWithAttachmentsToAnotherFarmSite: Creating new item on target site. (Target Folder: " + targetFolder + ")");
                    // A new item goes into targetFolder. That is "" unless "__Folder" was
                    // supplied, and InsertRecord in this class treats "" as the list root. The
                    // empty object type asks for an ordinary item rather than a folder.
                    BELRELIO.PowerWebForms.PWFWebServices.ListItemResult insertRes = ds.InsertRecord(targetUrl, targetList, newItem.ToRemoteListItem(), targetFolder, "");
                    if (!string.IsNullOrEmpty(insertRes.ErrorMessage))
                    {
                        throw new Exception("Error inserting record in remote farm: " + insertRes.ErrorMessage);
                    }
                    itemId = ListItem.FromRemoteListItem(insertRes.ListItem).GetValue("ID");
                }

                Utils.Debug("CopyListItemWithAttachmentsToAnotherFarmSite: Uploading attachments (if any)");
                // The source site is opened again because LoadRecord disposed its own site. Here
                // itemID is the source item's ID, while itemId holds the remote one.
                using (SPSite thisSite = new SPSite(sourceUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList srcList = Utils.GetList(thisWeb, sourceList);
                        SPListItem spItem = srcList.GetItemById(Convert.ToInt32(itemID));
                        for (int x = 0; x < spItem.Attachments.Count; x++)
                        {
                            // Each attachment is read from the list's Attachments folder, in the
                            // subfolder named after the item ID, using the file name stored in the
                            // Attachments collection.
                            var folder = srcList.RootFolder.SubFolders["Attachments"].SubFolders;
                            SPFile file = folder[spItem.ID.ToString()].Files[spItem.Attachments[x]];
                            Utils.Debug("CopyListItemWithAttachmentsToAnotherFarmSite: file name: " + file.Name);
                            byte[] bytes = file.OpenBinary();
                            // Each file is loaded fully into memory and sent in one call. The
                            // AddRecordAttachment result is not checked, so a failed upload does
                            // not stop the loop.
                            ds.AddRecordAttachment(targetUrl, targetList, itemId, bytes, spItem.Attachments[x]);
                        }
                    }
                }

                // The remote item is reloaded so the caller sees the values the remote list
                // stored, such as its ID. The reload's ErrorMessage is not inspected before
                // conversion.
                BELRELIO.PowerWebForms.PWFWebServices.ListItemResult newItemRes = ds.LoadRecord(targetUrl, targetList, itemId, 0);
                return new ListItemResult()
                {
                    ListItem = ListItem.FromRemoteListItem(newItemRes.ListItem)
                };
            }
            catch (Exception err)
            {
                // Only err.Message is returned here, without the inner-exception preference used
                // elsewhere.
                return new ListItemResult()
                {
                    ErrorMessage = err.Message
                };
            }
        }

        /// <summary>
        /// Same remote-copy flow as the method above, but without uploading attachments. Title plus
        /// attributes are sent; a match by matchingFieldName is updated, otherwise a new item is
        /// inserted. Every attribute is sent as a field, with no special handling of "__Folder". On
        /// a match the remote item's attachments are still deleted before the update, and none are
        /// uploaded afterwards.
        /// </summary>
        [WebMethod]
        public ListItemResult CopyListItemWithoutAttachmentsToAnotherFarmSite(string sourceUrl, string sourceList, string itemID,
            string targetUrl, string targetList, ListItem attributes,
            string matchingFieldName, string matchingFieldValue, string credentialsName
            )
        {
            try
            {
                string str = "*****************CopyListItemWithoutAttachmentsToAnotherFarmSite************";
                Utils.Debug(str);
                str = "CopyListItemWithoutAttachmentsToAnotherFarmSite: Copying list item from " + sourceUrl + " list " + sourceList + " to " + targetUrl
                    + " list " + targetList + " (itemID: " + itemID + ")";
                Utils.Debug(str);
                ListItemResult srcItemRes = LoadRecord(sourceUrl, sourceList, itemID, 0);
                if (srcItemRes.ListItem == null)
                {
                    throw new Exception("List Item not found");
                }

                ListItem srcItem = srcItemRes.ListItem;

                BELRELIO.PowerWebForms.PWFWebServices.DataServices ds = new BELRELIO.PowerWebForms.PWFWebServices.DataServices();
                ds.Url = targetUrl + "/_layouts/BELRELIO/PowerWebForms/PWFDataServices.asmx";
                string credsStr = "";
                if (!string.IsNullOrEmpty(credentialsName))
                {
                    credsStr = Encryption.GetCredentials(sourceUrl, credentialsName);
                }
                if (string.IsNullOrEmpty(credsStr))
                {
                    ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                }
                else
                {
                    string[] userParams = credsStr.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    if (userParams.Length >= 2)
                    {
                        string username = userParams[0];
                        string pwd = userParams[1];
                        string domainName = "";
                        if (userParams.Length > 2)
                        {
                            domainName = userParams[2];
                        }
                        ds.Credentials = new System.Net.NetworkCredential(username, pwd, domainName);
                    }
                    else
                    {
                        ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                    }
                }

                ListItem newItem = new ListItem();
                newItem.SetValue("Title", srcItem.GetValue("Title"));
                if (attributes != null)
                {
                    for (int x = 0; x < attributes.Values.Count; x++)
                    {
                        newItem.SetValue(attributes.Values[x].Name, attributes.Values[x].Value);
                    }
                }

                BELRELIO.PowerWebForms.PWFWebServices.ListItem existingItem = null;
                if (!string.IsNullOrEmpty(matchingFieldName))
                {
                    List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec> specs = new List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec>();
                    specs.Add(new BELRELIO.PowerWebForms.PWFWebServices.SearchSpec()
                    {
                        FieldName = matchingFieldName,
                        FieldValue = matchingFieldValue,
                        Operator = "Equals",
                        Type = "Text",
                        MaxCountForInOperator = 0,
                        Clause = "AND"
                    });
                    BELRELIO.PowerWebForms.PWFWebServices.ListItemCollectionResult listItemsRes = ds.Load(targetUrl, targetList, specs.ToArray(), new string[] { "ID" }, null, null, true, 0);
                    if (!string.IsNullOrEmpty(listItemsRes.ErrorMessage))
                    {
                        throw new Exception("Error while reading from remote farm: " + listItemsRes.ErrorMessage);
                    }
                    if (listItemsRes.ListItems != null && listItemsRes.ListItems.Count() > 0)
                    {
                        existingItem = listItemsRes.ListItems[0];
                    }
                }

                string itemId = "";
                if (existingItem != null)
                {
                    itemId = ListItem.FromRemoteListItem(existingItem).GetValue("ID");
                    BELRELIO.PowerWebForms.PWFWebServices.AttachmentsResult attachments = ds.LoadRecordAttachments(targetUrl, targetList, itemId);
                    if (attachments.Attachments != null)
                    {
                        foreach (BELRELIO.PowerWebForms.PWFWebServices.Attachment attach in attachments.Attachments)
                        {
                            ds.DeleteAttachment(targetUrl, targetList, itemId, attach.Filename);
                        }
                    }
                    newItem.SetValue("ID", itemId);
                    BELRELIO.PowerWebForms.PWFWebServices.ListItemResult updateRes = ds.UpdateRecord(targetUrl, targetList, newItem.ToRemoteListItem());
                    if (!string.IsNullOrEmpty(updateRes.ErrorMessage))
                    {
                        throw new Exception("Error updating record in remote farm: " + updateRes.ErrorMessage);
                    }
                }
                else
                {
                    // The new remote item goes to the list root with an ordinary object type,
                    // since no folder is taken from attributes.
                    BELRELIO.PowerWebForms.PWFWebServices.ListItemResult insertRes = ds.InsertRecord(targetUrl, targetList, newItem.ToRemoteListItem(), "", "");
                    if (!string.IsNullOrEmpty(insertRes.ErrorMessage))
                    {
                        throw new Exception("Error inserting record in remote farm: " + insertRes.ErrorMessage);
                    }
                    itemId = ListItem.FromRemoteListItem(insertRes.ListItem).GetValue("ID");
                }

                BELRELIO.PowerWebForms.PWFWebServices.ListItemResult newItemRes = ds.LoadRecord(targetUrl, targetList, itemId, 0);
                return new ListItemResult()
                {
                    ListItem = ListItem.FromRemoteListItem(newItemRes.ListItem)
                };
            }
            catch (Exception err)
            {
                return new ListItemResult()
                {
                    ErrorMessage = err.Message
                };
            }
        }

        /// <summary>
        /// Sends one attachment of an item to the recycle bin and commits with SystemUpdate(false),
        /// which keeps the version number and the Modified and Editor values. Success is true only
        /// when no exception occurred; otherwise Success is false and the message is set.
        /// </summary>
        [WebMethod]
        public BoolResult DeleteAttachment(string sourceUrl, string sourceList, string itemID, string filename)
        {
            BoolResult result = new BoolResult();
            try
            {
                using (SPSite thisSite = new SPSite(sourceUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPList srcList = Utils.GetList(thisWeb, sourceList);
                        SPListItem spItem = srcList.GetItemById(Convert.ToInt32(itemID));
                        spItem.Attachments.Recycle(filename);
                        spItem.SystemUpdate(false);
                    }
                }
            }
            catch (Exception err)
            {
                result.ErrorMessage = err.Message;
                result.Success = false;
                return result;
            }
            result.Success = true;
            return result;
        }
        /// <summary>
        /// Update a record residing in a remote farm site. If matching record is not found, no record is updated and the operation ends gracefully.
        /// </summary>
        /// <param name="sourceUrl">Current farm site url</param>
        /// <param name="sourceList">Source Site List Name</param>
        /// <param name="itemID">Source Site List Item ID</param>
        /// <param name="targetUrl">Url of the remote farm site</param>
        /// <param name="targetList">List Name in remote farm site in which the record will be updated</param>
        /// <param name="attributes">List Item Attributes</param>
        /// <param name="matchingFieldName">Name of field in remote farm site list, to search for existing records.</param>
        /// <param name="matchingFieldValue">Value of field in remote farm site list, to search for existing records.</param>
        /// <param name="credentialsName">Name of the stored credentials used to call the remote farm site</param>
        /// <returns></returns>
        [WebMethod]
        public ListItemResult UpdateRecordInAnotherFarmSite(string sourceUrl, string sourceList, string itemID,
            string targetUrl, string targetList, ListItem attributes,
            string matchingFieldName, string matchingFieldValue, string credentialsName
            )
        {
            // The source item is only loaded to confirm that it exists; none of its values are
            // sent, only attributes. Without a match, including when matchingFieldName is empty,
            // nothing is written and the outcome is reported through ErrorMessage as "No Record To
            // Update".
            try
            {
                using (SPSite thisSite = new SPSite(sourceUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        ListItemResult srcItemRes = LoadRecord(sourceUrl, sourceList, itemID, 0);
                        if (srcItemRes.ListItem == null)
                        {
                            throw new Exception("List Item not found");
                        }

                        ListItem srcItem = srcItemRes.ListItem;

                        BELRELIO.PowerWebForms.PWFWebServices.DataServices ds = new BELRELIO.PowerWebForms.PWFWebServices.DataServices();
                        ds.Url = targetUrl + "/_layouts/BELRELIO/PowerWebForms/PWFDataServices.asmx";
                        string credsStr = "";
                        if (!string.IsNullOrEmpty(credentialsName))
                        {
                            credsStr = Encryption.GetCredentials(sourceUrl, credentialsName);
                        }
                        if (string.IsNullOrEmpty(credsStr))
                        {
                            ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        }
                        else
                        {
                            string[] userParams = credsStr.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                            if (userParams.Length >= 2)
                            {
                                string username = userParams[0];
                                string pwd = userParams[1];
                                string domainName = "";
                                if (userParams.Length > 2)
                                {
                                    domainName = userParams[2];
                                }
                                ds.Credentials = new System.Net.NetworkCredential(username, pwd, domainName);
                            }
                            else
                            {
                                ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                            }
                        }

                        // ID is added only after a match, so the outgoing item carries exactly the
                        // attributes plus the matched ID.
                        ListItem newItem = new ListItem();
                        if (attributes != null)
                        {
                            for (int x = 0; x < attributes.Values.Count; x++)
                            {
                                newItem.SetValue(attributes.Values[x].Name, attributes.Values[x].Value);
                            }
                        }

                        BELRELIO.PowerWebForms.PWFWebServices.ListItem existingItem = null;
                        if (!string.IsNullOrEmpty(matchingFieldName))
                        {
                            List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec> specs = new List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec>();
                            specs.Add(new BELRELIO.PowerWebForms.PWFWebServices.SearchSpec()
                            {
                                FieldName = matchingFieldName,
                                FieldValue = matchingFieldValue,
                                Operator = "Equals",
                                Type = "Text",
                                MaxCountForInOperator = 0,
                                Clause = "AND"
                            });
                            BELRELIO.PowerWebForms.PWFWebServices.ListItemCollectionResult listItemsRes = ds.Load(targetUrl, targetList, specs.ToArray(), new string[] { "ID" }, null, null, true, 0);
                            if (!string.IsNullOrEmpty(listItemsRes.ErrorMessage))
                            {
                                throw new Exception("Error while reading from remote farm: " + listItemsRes.ErrorMessage);
                            }
                            if (listItemsRes.ListItems != null && listItemsRes.ListItems.Count() > 0)
                            {
                                existingItem = listItemsRes.ListItems[0];
                            }
                        }

                        string itemId = "";
                        if (existingItem != null)
                        {
                            itemId = ListItem.FromRemoteListItem(existingItem).GetValue("ID");
                            newItem.SetValue("ID", itemId);
                            BELRELIO.PowerWebForms.PWFWebServices.ListItemResult updateRes = ds.UpdateRecord(targetUrl, targetList, newItem.ToRemoteListItem());
                            if (!string.IsNullOrEmpty(updateRes.ErrorMessage))
                            {
                                throw new Exception("Error updating record in remote farm: " + updateRes.ErrorMessage);
                            }

                            // Reloading returns the remote item's full stored state, not just the
                            // attribute values that were sent.
                            BELRELIO.PowerWebForms.PWFWebServices.ListItemResult newItemRes = ds.LoadRecord(targetUrl, targetList, itemId, 0);
                            return new ListItemResult()
                            {
                                ListItem = ListItem.FromRemoteListItem(newItemRes.ListItem)
                            };
                        }
                        else
                        {
                            return new ListItemResult()
                            {
                                ErrorMessage = "No Record To Update"
                            };
                        }
                    }
                }
            }
            catch (Exception err)
            {
                return new ListItemResult()
                {
                    ErrorMessage = err.Message
                };
            }
        }

        /// <summary>
        /// Copies a document to a library on a remote site through the DataServices proxy. The file
        /// is read into memory here, and attributes are rebuilt field by field as the proxy's own
        /// ListItem type. The remote UploadInDocumentLibrary stores the file, and its result is
        /// converted back into a local ListItemResult. Credentials are chosen as in the other
        /// cross-farm methods.
        /// </summary>
        [WebMethod]
        public ListItemResult CopyFileToAnotherFarmSite(string sourceUrl, string sourceList, string docID,
            string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite,
            string credentialsName)
        {
            try
            {
                using (SPSite thisSite = new SPSite(sourceUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        SPFile curFile = Utils.GetList(thisWeb, sourceList).GetItemById(Convert.ToInt32(docID)).File;
                        byte[] bytes = curFile.OpenBinary();

                        string trgFilename = "";
                        if (string.IsNullOrEmpty(targetFileName))
                        {
                            trgFilename = curFile.Name;
                        }
                        else
                        {
                            trgFilename = targetFileName;
                        }

                        BELRELIO.PowerWebForms.PWFWebServices.DataServices ds = new BELRELIO.PowerWebForms.PWFWebServices.DataServices();
                        ds.Url = targetUrl + "/_layouts/BELRELIO/PowerWebForms/PWFDataServices.asmx";
                        string credsStr = "";
                        if (!string.IsNullOrEmpty(credentialsName))
                        {
                            credsStr = Encryption.GetCredentials(sourceUrl, credentialsName);
                        }
                        if (string.IsNullOrEmpty(credsStr))
                        {
                            ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        }
                        else
                        {
                            string[] userParams = credsStr.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                            if (userParams.Length >= 2)
                            {
                                string username = userParams[0];
                                string pwd = userParams[1];
                                string domainName = "";
                                if (userParams.Length > 2)
                                {
                                    domainName = userParams[2];
                                }
                                ds.Credentials = new System.Net.NetworkCredential(username, pwd, domainName);
                            }
                            else
                            {
                                ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                            }
                        }

                        BELRELIO.PowerWebForms.PWFWebServices.ListItem newItem = null;
                        // Null attributes are sent as null. Otherwise the metadata and every
                        // name/value pair are copied one by one, because the local ListItem and
                        // the proxy ListItem are distinct types.
                        if (attributes != null)
                        {
                            newItem = new BELRELIO.PowerWebForms.PWFWebServices.ListItem();
                            newItem.CreatedBy = attributes.CreatedBy;
                            newItem.CreatedDate = attributes.CreatedDate;
                            newItem.ModifiedBy = attributes.ModifiedBy;
                            newItem.ModifiedDate = attributes.ModifiedDate;
                            newItem.VersionNo = attributes.VersionNo;
                            List<BELRELIO.PowerWebForms.PWFWebServices.ListItemValue> values = new List<BELRELIO.PowerWebForms.PWFWebServices.ListItemValue>();
                            for (int x = 0; x < attributes.Values.Count; x++)
                            {
                                ListItemValue src = attributes.Values[x];
                                BELRELIO.PowerWebForms.PWFWebServices.ListItemValue lvi = new BELRELIO.PowerWebForms.PWFWebServices.ListItemValue();
                                lvi.Name = src.Name;
                                lvi.Value = src.Value;
                                values.Add(lvi);
                            }
                            newItem.Values = values.ToArray();
                        }

                        // The remote ErrorMessage is copied as is, and the returned item's
                        // metadata and values are then copied back field by field into a local
                        // ListItem.
                        BELRELIO.PowerWebForms.PWFWebServices.ListItemResult res1 = ds.UploadInDocumentLibrary(targetUrl, targetList, targetFolder, trgFilename, bytes, newItem, overwrite);
                        ListItemResult res = new ListItemResult();
                        res.ErrorMessage = res1.ErrorMessage;
                        res.ListItem = new ListItem();
                        res.ListItem.CreatedBy = res1.ListItem.CreatedBy;
                        res.ListItem.CreatedDate = res1.ListItem.CreatedDate;
                        res.ListItem.ModifiedBy = res1.ListItem.ModifiedBy;
                        res.ListItem.ModifiedDate = res1.ListItem.ModifiedDate;
                        res.ListItem.VersionNo = res1.ListItem.VersionNo;
                        // Values are rebuilt only when the remote item returned some; otherwise
                        // Values stays as the local ListItem constructor set it.
                        if (res1.ListItem.Values != null)
                        {
                            res.ListItem.Values = new List<ListItemValue>();
                            foreach (BELRELIO.PowerWebForms.PWFWebServices.ListItemValue src in res1.ListItem.Values)
                            {
                                res.ListItem.Values.Add(new ListItemValue(
                                    src.Name, src.Value));
                            }
                        }
                        return res;
                    }
                }
            }
            catch (Exception cfErr)
            {
                return new ListItemResult()
                {
                    ErrorMessage = cfErr.Message
                };
            }
        }

        /// <summary>
        /// Loads items from specified folders
        /// </summary>
        /// <param name="ListUrl">The target SPSite URL</param>
        /// <param name="ListIdOrName">The Internal name or ID of the target list</param>
        /// <param name="FieldNames">The list of field names to be loaded. Leave NULL to load all fields</param>
        /// <param name="folderIDs">The target ListItem ID of the folder</param>
        /// <returns>ListItemCollectionResult</returns>
        [WebMethod]
        public ListItemCollectionResult LoadFolderItems(string ListUrl, string ListIdOrName, string[] FieldNames, string folderIDs)
        {
            // Returns the items directly inside each listed folder, in the order the IDs are
            // given. Each folder item's Folder is set on an SPQuery, and the query's default scope
            // returns only that folder's own contents, not items in its subfolders. An ID listed
            // twice yields its children twice, and any bad ID fails the whole call with
            // ErrorMessage only.
            try
            {
                List<ListItem> returnItems = new List<ListItem>();
                // Commas and semicolons both separate IDs, so "3,7;9" gives three folders. A
                // trailing separator leaves an empty entry, which Convert.ToInt32 rejects.
                string[] arrFolderIDs = folderIDs.Split(",;".ToCharArray());

                using (SPSite site = new SPSite(ListUrl))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        SPList spList = Utils.GetList(web, ListIdOrName);
                        foreach (string strFolderID in arrFolderIDs)
                        {
                            SPListItem curItem = spList.GetItemById(Convert.ToInt32(strFolderID));

                            SPQuery query = new SPQuery();
                            query.Folder = curItem.Folder;

                            foreach (SPListItem childItem in spList.GetItems(query))
                            {
                                ListItem listItem = new ListItem(childItem, FieldNames);
                                returnItems.Add(listItem);
                            }
                        }

                    }
                }

                return new ListItemCollectionResult()
                {
                    ListItems = returnItems.ToArray()
                };
            }
            catch (Exception lfErr)
            {
                return new ListItemCollectionResult()
                {
                    ErrorMessage = lfErr.Message
                };
            }
        }

        /// <summary>
        /// The web method entry point for filtered loads; it only adds the choice of compression. A
        /// request header "pfcompress" equal to "1" makes IntLoad return the rows in Compressed
        /// instead of ListItems, so clients that send it must read that field.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult Load(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit)
        {
            bool useGZipCompression = (HttpContext.Current.Request.Headers["pfcompress"] == "1");
            return IntLoad(ListUrl, ListIdOrName, Specs, FieldNames, viewIdOrName, sortField, sortAscending, rowLimit, useGZipCompression);
        }

        /// <summary>
        /// The central query routine. It resolves the list, splits Specs into plain and join
        /// filters, resolves joins against their lookup lists, and builds CAML from the specs alone
        /// or merged with a view's filter and sort. It then runs the query across all folders,
        /// converts rows to ListItem objects limited to the requested fields, fills joined and "$"
        /// lookup values, and returns the rows plain or compressed. The SearchSpec objects passed
        /// in are modified in place.
        /// </summary>
        public ListItemCollectionResult IntLoad(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit, bool compress)
        {
            try
            {
                string listNameForPerf = ListIdOrName;
                DateTime requestStart = DateTime.Now;
                Utils.Debug("############################ LOAD ############################");
                Utils.Debug("Load Url = " + ListUrl + ", List = " + ListIdOrName + ", View = " + viewIdOrName + ", SortField = " + sortField + ", Asc = " + sortAscending);
                List<ListItem> returnItems = new List<ListItem>();
                using (SPSite site = new SPSite(ListUrl))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        SPList spList = Utils.GetList(web, ListIdOrName);
                        // The list's Title replaces the given identifier only for the timing log
                        // line at the end.
                        listNameForPerf = spList.Title;

                        // allSpecs holds the join masters, and specsForQuery holds the filters
                        // that go into the CAML, both plain ones and masters. masterSpecs, filled
                        // later, keeps the joined data used to enrich rows.
                        List<SearchSpec> allSpecs = new List<SearchSpec>();
                        List<SearchSpec> specsForQuery = new List<SearchSpec>();
                        List<SearchSpec> masterSpecs = new List<SearchSpec>();
                        if (Specs != null)
                        {
                            SearchSpec curMasterSpec = null;
                            foreach (var spec in Specs)
                            {
                                // Each caller-supplied spec object is given the resolved SPList.
                                spec.List = spList;
                                // FieldName is split on "=", "." and ":" to classify the spec.
                                // Four parts, as in "A=B.C:D", mark a join master. Any other count
                                // above one, as in "B.Title", marks a secondary filter for the
                                // latest master. A single part is an ordinary field.
                                string[] specSplit = spec.FieldName.Split("=.:".ToCharArray());
                                if (specSplit.Length == 4)
                                {
                                    allSpecs.Add(spec);
                                    specsForQuery.Add(spec);
                                    curMasterSpec = spec;
                                }
                                else
                                {
                                    // A secondary spec that comes before any master, or right
                                    // after a plain spec, has no master to attach to and is
                                    // dropped.
                                    if (specSplit.Length > 1)
                                    {
                                        if (curMasterSpec != null)
                                        {
                                            // Secondary specs are attached to their master only,
                                            // so they never reach specsForQuery directly.
                                            curMasterSpec.SecondarySpecs.Add(spec);
                                        }
                                    }
                                    else
                                    {
                                        specsForQuery.Add(spec);
                                        curMasterSpec = null;
                                    }
                                }
                            }
                        }
                        // Each master is resolved through Utils.GetJoinedSearchSpec. The same
                        // object also sits in specsForQuery, so overwriting allSpecs[y] below
                        // changes the filter the CAML is built from.
                        for (int y = 0; y < allSpecs.Count; y++)
                        {
                            SearchSpec currentSpec = allSpecs[y];
                            // Part 1 of the split names the lookup list field; for "A=B.C:D" it is
                            // "B".
                            string lookupListFieldName = currentSpec.FieldName.Split("=.:".ToCharArray())[1];
                            List<string> secondaryFieldNames = new List<string>();
                            if (FieldNames != null)
                            {
                                foreach (string f in FieldNames)
                                {
                                    // Requested fields that start with "B." or "B$" belong to the
                                    // joined list. The prefix and separator are cut off, so
                                    // "B$City" asks the join helper for City.
                                    string secFieldPreDot = lookupListFieldName + ".";
                                    string secFieldPreDol = lookupListFieldName + "$";
                                    if (f.StartsWith(secFieldPreDot) || f.StartsWith(secFieldPreDol))
                                    {
                                        secondaryFieldNames.Add(f.Substring(lookupListFieldName.Length + 1));
                                    }
                                }
                            }
                            // With a null result the master is dropped from the CAML filters, so
                            // the query runs without that filter instead of failing.
                            SearchSpec outerSpec = Utils.GetJoinedSearchSpec(web, spList, currentSpec, secondaryFieldNames.ToArray());
                            if (outerSpec == null)
                            {
                                // JOIN FILTER FIELD NOT FOUND
                                specsForQuery.Remove(allSpecs[y]);
                                continue;
                            }
                            else
                            {
                                // A copy that keeps the original four-part FieldName is stored
                                // with the joined rows before FieldName is overwritten, because
                                // row enrichment later needs the lookup field and list field names
                                // from it.
                                masterSpecs.Add(new SearchSpec()
                                {
                                    FieldName = currentSpec.FieldName,
                                    JoinedData = outerSpec.JoinedData
                                });

                                // The master takes over the outer spec's filter values, while its
                                // SecondarySpecs and List stay as they were.
                                allSpecs[y].FieldName = outerSpec.FieldName;
                                allSpecs[y].FieldValue = outerSpec.FieldValue;
                                allSpecs[y].Operator = outerSpec.Operator;
                                allSpecs[y].Clause = outerSpec.Clause;
                                allSpecs[y].IgnoreBlank = outerSpec.IgnoreBlank;
                                allSpecs[y].LeftParenthesis = outerSpec.LeftParenthesis;
                                allSpecs[y].RightParenthesis = outerSpec.RightParenthesis;
                                allSpecs[y].Type = outerSpec.Type;
                            }
                        }

                        SPView view = null;
                        if (!string.IsNullOrEmpty(viewIdOrName))
                        {
                            view = Utils.GetView(spList, viewIdOrName);
                        }

                        SPQuery query;
                        if (view == null)
                        {
                            // Without a view, the CAML comes from the specs and the caller's sort
                            // alone.
                            query = new SPQuery();
                            query.Query = Utils.GenerateQuery(specsForQuery.ToArray(), sortField, sortAscending);
                            // rowLimit is cast to uint, so a negative value wraps: -1 becomes
                            // 4294967295.
                            query.RowLimit = (uint)rowLimit;
                        }
                        else
                        {
                            // With a view, SPQuery(view) starts from the view's definition, and
                            // the row limit is then replaced. A sort field found in the view
                            // overrides the caller's sortField and direction.
                            query = new SPQuery(view);
                            query.RowLimit = (uint)rowLimit;
                            string viewSort = "";
                            if (!string.IsNullOrEmpty(view.Query))
                            {
                                string viewSortField = "";
                                bool viewAscending = true;
                                // Besides the sort, GetSortFieldFromView returns viewSort, which
                                // is used below as the content of the view's Where clause.
                                if (Utils.GetSortFieldFromView(view, out viewSortField, out viewAscending, out viewSort))
                                {
                                    if (!string.IsNullOrEmpty(viewSortField))
                                    {
                                        sortField = viewSortField;
                                        sortAscending = viewAscending;
                                    }
                                }
                            }

                            // The specs and the sort, possibly taken from the view, become one
                            // CAML string. It is parsed below as sibling elements, one of which
                            // may be Where.
                            string querySort = Utils.GenerateQuery(specsForQuery.ToArray(), sortField, sortAscending);
                            Utils.Debug("SpecsCaml: " + querySort);
                            Utils.Debug("ViewCaml: " + view.Query);
                            // When viewSort is empty, the specs query replaces the view's query
                            // entirely, and the view contributes only its fields and its sort
                            // choice.
                            if (string.IsNullOrEmpty(viewSort))
                            {
                                query.Query = querySort;
                                Utils.Debug("View Where is null. Using specs Where");
                            }
                            else
                            {
                                string whereClause = "";
                                string whereContent = "";
                                // A CAML fragment can have several top-level elements, so it is
                                // wrapped in a Root element to parse as one XElement.
                                XElement thisElm = XElement.Parse("<Root>" + querySort + "</Root>");
                                XElement whereEl = thisElm.Elements("Where").FirstOrDefault();
                                if (whereEl != null)
                                {
                                    if (whereEl.FirstNode != null)
                                    {
                                        // Only the first child node of Where is kept; from
                                        // "<Where><Eq>…</Eq></Where>" it takes "<Eq>…</Eq>".
                                        whereContent = whereEl.FirstNode.ToString();
                                    }
                                }
                                if (!string.IsNullOrEmpty(whereContent))
                                {
                                    Utils.Debug("Combining View & Specs Where");
                                    // Example: view filter V and spec filter S become
                                    // "<And>VS</And>", so rows must satisfy both.
                                    whereClause = string.Format("<And>{0}{1}</And>", viewSort, whereContent);
                                }
                                else
                                {
                                    Utils.Debug("Specs Where is null. Using view Where");
                                    // With no spec filter, an empty Where element is added;
                                    // SetElementValue creates it at the end when it is missing.
                                    // Without it, the rebuild loop below, which only rewrites
                                    // existing children, would not emit the view's filter.
                                    thisElm.SetElementValue("Where", "");
                                    whereClause = viewSort;
                                }
                                string newQuery = "";
                                // Every child is copied back as is except Where, which is
                                // rewritten with the combined clause; element order is kept.
                                foreach (XElement ch in thisElm.Elements())
                                {
                                    if (ch.Name == "Where")
                                    {
                                        newQuery += string.Format("<Where>{0}</Where>", whereClause);
                                    }
                                    else
                                    {
                                        newQuery += ch.ToString();
                                    }
                                }
                                query.Query = newQuery;
                            }


                        }

                        Utils.Debug("DataServices.Load: Query = " + query.Query);

                        // RecursiveAll makes the query return items and folders from every
                        // subfolder, replacing any scope the view set.
                        query.ViewAttributes = "Scope=\"RecursiveAll\"";
                        SPListItemCollection spItems = spList.GetItems(query);
                        Utils.Debug("Load: " + ListUrl + ", " + ListIdOrName + ", RecordsFound=" + spItems.Count);
                        // Without a view, the fields are exactly FieldNames, or none. With a view
                        // and no FieldNames, all view fields are used. With both, only requested
                        // names that the view also shows are kept, and "Title" also matches the
                        // view's "LinkTitle". Example: FieldNames Title, Amount, Client$City over
                        // view fields LinkTitle and Amount gives LinkTitle and Amount.
                        List<string> reqFields = new List<string>();
                        if (view == null)
                        {
                            if (FieldNames != null)
                            {
                                reqFields.AddRange(FieldNames);
                            }
                        }
                        else
                        {
                            if (FieldNames == null || FieldNames.Length == 0)
                            {
                                foreach (string viewfield in view.ViewFields)
                                {
                                    reqFields.Add(viewfield);
                                }
                            }
                            else
                            {
                                foreach (string fieldInFields in FieldNames)
                                {
                                    foreach (string viewfield in view.ViewFields)
                                    {
                                        if (viewfield == fieldInFields || (fieldInFields == "Title" && viewfield == "LinkTitle"))
                                        {
                                            reqFields.Add(viewfield);
                                        }
                                    }
                                }
                            }
                        }

                        List<string> addedFields = new List<string>();
                        foreach (SPListItem spItem in spItems)
                        {
                            ListItem listItem = new ListItem(spItem, reqFields.ToArray());
                            if (view != null)
                            {
                                // Rows loaded through a view may carry the title only as
                                // LinkTitle, so it is copied into an empty Title.
                                if (!string.IsNullOrEmpty(listItem.GetValue("LinkTitle")))
                                {
                                    if (string.IsNullOrEmpty(listItem.GetValue("Title")))
                                    {
                                        listItem.SetValue("Title", listItem.GetValue("LinkTitle"));
                                    }
                                }
                            }
                            // Every row leaves with an ID; it is taken from the SPListItem when ID
                            // was not among the loaded fields.
                            if (string.IsNullOrEmpty(listItem.GetValue("ID")))
                            {
                                listItem.SetValue("ID", spItem.ID.ToString());
                            }
                            returnItems.Add(listItem);
                            // For every master with joined rows, the row's lookup value under part
                            // 0 of the original FieldName selects the matching joined row. Each of
                            // that row's values is stored as "<list field>$<name>". Example:
                            // master "A=B.C:D" with a joined value Color = "Red" for the row's key
                            // sets "B$Color" = "Red".
                            foreach (SearchSpec spec in masterSpecs)
                            {
                                if (spec.JoinedData.Count > 0)
                                {
                                    string[] splFieldName = spec.FieldName.Split("=.:".ToCharArray());
                                    string fieldName = splFieldName[1];
                                    string lookupField = splFieldName[0];
                                    // GetValueMemberFromLookup supplies the value used as the
                                    // JoinedData key; a row whose key has no entry gets no joined
                                    // fields.
                                    string valueToMatch = listItem.GetValueMemberFromLookup(lookupField);
                                    if (spec.JoinedData.ContainsKey(valueToMatch))
                                    {
                                        foreach (ListItemValue innerItemValue in spec.JoinedData[valueToMatch])
                                        {
                                            string innerField = fieldName + "$" + innerItemValue.Name;
                                            // addedFields records every name filled by a join, so
                                            // the lookup pass below does not fetch it again.
                                            if (!addedFields.Contains(innerField))
                                            {
                                                addedFields.Add(innerField);
                                            }
                                            listItem.SetValue(innerField, innerItemValue.Value);
                                        }
                                    }
                                }
                            }
                        }

                        // Requested "$" fields that no join filled are resolved from their lookup
                        // columns in the pass below.
                        List<string> unknownLookups = new List<string>();
                        foreach (string field in reqFields)
                        {
                            if (field.IndexOf("$") >= 0)
                            {
                                if (!addedFields.Contains(field))
                                {
                                    unknownLookups.Add(field);
                                }
                            }
                        }

                        Dictionary<string, ListItem> lookupItems = new Dictionary<string, ListItem>();
                        if (unknownLookups.Count > 0)
                        {
                            foreach (string field in unknownLookups)
                            {
                                // Names must contain exactly one "$". "Client$City" splits into
                                // root Client and field City, while "A$B$C" is skipped.
                                string rootField = field.Split("$".ToCharArray())[0];
                                string fieldname = field.Split("$".ToCharArray())[1];
                                if (field.Split("$".ToCharArray()).Length == 2)
                                {
                                    SPFieldLookup fieldInfo = null;
                                    // The root must be a lookup column of this list. For any other
                                    // field type the as-cast gives null and the name is skipped.
                                    if (spList.Fields.ContainsField(rootField))
                                    {
                                        fieldInfo = spList.Fields.GetField(rootField) as SPFieldLookup;
                                    }

                                    if (fieldInfo != null)
                                    {
                                        foreach (ListItem item in returnItems)
                                        {
                                            // Rows with an empty lookup value are left without the
                                            // "$" field.
                                            string lookupValAndId = item.GetValue(fieldInfo.InternalName);
                                            if (!string.IsNullOrEmpty(lookupValAndId))
                                            {
                                                // The cache key pairs the lookup list with the
                                                // target ID, so a hundred rows pointing at item 4
                                                // cost one LoadRecord. Failed loads are not cached
                                                // and are retried for each row that references them.
                                                string lookupItemId = Utils.GetIdFromLookupValue(lookupValAndId);
                                                string key = fieldInfo.LookupList + "." + lookupItemId;
                                                ListItem lookupItem = null;
                                                if (!lookupItems.ContainsKey(key))
                                                {
                                                    // The target is loaded through LoadRecord with this
                                                    // request's ListUrl and version 0, so the lookup
                                                    // list is opened from the same site URL as the
                                                    // queried list.
                                                    ListItemResult lookupItemRes = LoadRecord(ListUrl, fieldInfo.LookupList, lookupItemId, 0);
                                                    if (string.IsNullOrEmpty(lookupItemRes.ErrorMessage))
                                                    {
                                                        lookupItem = lookupItemRes.ListItem;
                                                        lookupItems.Add(key, lookupItem);
                                                    }
                                                }
                                                else
                                                {
                                                    lookupItem = lookupItems[key];
                                                }
                                                if (lookupItem != null)
                                                {
                                                    string v = lookupItem.GetValue(fieldname);
                                                    item.SetValue(field, v);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                TimeSpan elapsed = DateTime.Now - requestStart;
                Utils.Debug("TIME_SPAN for Load " + listNameForPerf + " : " + elapsed.ToString());
                // A compressed result carries only Compressed, and ListItems stays unset.
                if (compress)
                {
                    return new ListItemCollectionResult()
                    {
                        Compressed = new CompressedResult(returnItems)
                    };
                }
                else
                {
                    return new ListItemCollectionResult()
                    {
                        ListItems = returnItems.ToArray()
                    };
                }
            }
            catch (Exception loadErr)
            {
                string errMessage = loadErr.Message;
                if (loadErr.InnerException != null)
                {
                    errMessage = loadErr.InnerException.Message;
                }
                Utils.Error("DataServices.Load ERROR : " + errMessage);
                // On failure, ListItems is an empty array rather than null, together with the
                // message.
                ListItemCollectionResult result = new ListItemCollectionResult();
                result.ListItems = new ListItem[0];
                result.ErrorMessage = errMessage;
                return result;
            }
        }
        #endregion

        #region Update
        /// <summary>
        /// Creates one item from the submitted name/value pairs and returns all of its field values
        /// as stored. Each submitted name is matched case-insensitively against the new item's
        /// fields and filtered by read-only, type and special-name rules. BusinessData columns then
        /// have their secondary fields set through BDCHelper. For lists with an external data
        /// source, the FormDigestValidated entry in the request context is saved, overwritten and
        /// restored around Update. In debug mode, an error returns the accumulated trace in
        /// ErrorMessage.
        /// </summary>
        [WebMethod]
        public ListItemResult InsertRecord(string ListUrl, string ListIdOrName, ListItem Item, string FolderName, string fsObjectType)
        {
            string debugMsg = "";
            try
            {
                Utils.Debug("##################################### InsertRecord ##################################################");
                Utils.Debug("InsertRecord: " + ListUrl + ", " + ListIdOrName + ", Folder=" + FolderName + ", ObjectType=" + fsObjectType);
                if (Utils.DEBUG)
                    debugMsg += "InsertRecord: " + ListUrl + ", " + ListIdOrName + "\n";
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        // AllowUnsafeUpdates lets this request write through the web without the
                        // usual form-digest check.
                        thisWeb.AllowUnsafeUpdates = true;
                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        SPListItem newItem = null;
                        Utils.Debug("InsertRecord: List Type = " + curList.BaseType);
                        if (Utils.DEBUG)
                            debugMsg += "InsertRecord: List Type = " + curList.BaseType + "\n";
                        // An empty folder, or one equal to the list's root folder URL (both
                        // lower-cased with Utils.CI_US), means the list root and is passed as "".
                        string targetFolder = FolderName;
                        if (string.IsNullOrEmpty(targetFolder))
                        {
                            targetFolder = "";
                        }
                        else if (targetFolder.ToLower(Utils.CI_US) == curList.RootFolder.Url.ToLower(Utils.CI_US))
                        {
                            targetFolder = "";
                        }
                        // Only the exact string "Folder" creates a folder; null, "" or any other
                        // value creates an ordinary item.
                        SPFileSystemObjectType objType = SPFileSystemObjectType.File;
                        if (fsObjectType != null && fsObjectType == "Folder")
                        {
                            objType = SPFileSystemObjectType.Folder;
                        }
                        // Items.Add only stages the item; nothing is stored until Update further
                        // down.
                        newItem = curList.Items.Add(targetFolder, objType);

                        List<string> bdcSecondaryFields = new List<string>();

                        // The list's fields are scanned for type BusinessData. Their RelatedField
                        // names are collected so that the read-only rule below lets those columns
                        // through.
                        List<SPField> bdcContentTypeFields = new List<SPField>();
                        foreach (SPField curField in curList.Fields)
                        {
                            XElement contentTypeDetails = XElement.Parse(curField.SchemaXml);

                            if (contentTypeDetails.Attribute("Type").Value.ToLower(Utils.CI_US) == "BusinessData".ToLower(Utils.CI_US))
                            {
                                bdcContentTypeFields.Add(curField);
                                if (!string.IsNullOrEmpty(contentTypeDetails.Attribute("RelatedField").Value))
                                {
                                    bdcSecondaryFields.Add(contentTypeDetails.Attribute("RelatedField").Value);
                                }
                            }
                        }

                        // Every submitted value is compared with every field. When a name appears
                        // twice in Item.Values, the later assignment wins.
                        foreach (ListItemValue item in Item.Values)
                        {
                            foreach (SPField curField in newItem.Fields)
                            {
                                if (curField.InternalName.ToLower(Utils.CI_US) == item.Name.ToLower(Utils.CI_US))
                                {
                                    // The rules run in order, and later ones override earlier
                                    // ones. First, read-only fields are refused unless they are
                                    // BusinessData related fields.
                                    bool acceptField = true;
                                    if (curField.ReadOnlyField && !bdcSecondaryFields.Contains(curField.InternalName))
                                    {
                                        acceptField = false;
                                    }
                                    // For external lists, a read-only field that is shown in the
                                    // new form is accepted again.
                                    if (Utils.HasExternalDataSource(curList) && curField.ReadOnlyField)
                                    {
                                        if (curField.ShowInNewForm.HasValue)
                                        {
                                            if (curField.ShowInNewForm.Value)
                                            {
                                                acceptField = true;
                                            }
                                        }
                                    }
                                    // Fields of type Invalid are refused here; the next two checks
                                    // also refuse an empty FileLeafRef and any Attachments value.
                                    if (curField.Type == SPFieldType.Invalid)
                                        acceptField = false;
                                    if (curField.InternalName.ToLower(Utils.CI_US) == "fileleafref" && string.IsNullOrEmpty(item.Value))
                                        acceptField = false;
                                    if (curField.InternalName.ToLower(Utils.CI_US) == "attachments")
                                        acceptField = false;
                                    // ContentType and ContentTypeId are checked last, so they pass
                                    // even when read-only or of type Invalid.
                                    if (curField.InternalName.ToLower(Utils.CI_US) == "contenttype" || curField.InternalName.ToLower(Utils.CI_US) == "contenttypeid")
                                        acceptField = true;
                                    if (acceptField)
                                    {
                                        if (curField.InternalName.ToLower(Utils.CI_US) == "contenttype")
                                        {
                                            try
                                            {
                                                Utils.Debug("InsertRecord: field is content type. Obtaining content type id");
                                                // The content type is looked up by name. An unknown
                                                // name makes the access throw, which is only logged,
                                                // and the name is still written to the ContentType
                                                // field below.
                                                string ctid = newItem.ParentList.ContentTypes[item.Value].Id.ToString();
                                                newItem["ContentTypeId"] = ctid;
                                                Utils.Debug("InsertRecord: ContentTypeId obtained: " + ctid);
                                            }
                                            catch (Exception cterr)
                                            {
                                                Utils.Debug("InsertRecord: could not obtain content type id from content type name. Details: " + cterr.Message);
                                            }
                                        }
                                        Utils.Debug("InsertRecord: Field " + curField.InternalName + " = '" + item.Value + "'");
                                        if (Utils.DEBUG)
                                            debugMsg += "InsertRecord: Field " + curField.InternalName + " = '" + item.Value + "'\n";
                                        // Rich text and person values are first converted by the
                                        // Utils helpers. The converted value is written back into
                                        // the caller's ListItemValue, so the submitted object
                                        // changes.
                                        if (curField is SPFieldMultiLineText)
                                        {
                                            item.Value = Utils.HandleRichTextField(curField, item.Value);
                                        }
                                        if (curField is SPFieldUser)
                                        {
                                            item.Value = Utils.HandlePersonField(thisWeb, item.Value);
                                        }
                                        newItem[curField.InternalName] = item.Value;
                                    }
                                }
                            }
                        }
                        // This runs after all submitted values are assigned to newItem and before
                        // Update.
                        foreach (SPField curField in bdcContentTypeFields)
                        {
                            Utils.Debug("InsertRecord: BDC field " + curField.InternalName);
                            SPBusinessDataField curBDCField = curField as SPBusinessDataField;
                            BDCHelper.SetSecondaryFields(newItem, curBDCField);
                        }
                        // The previous context value is kept as a string, and an absent entry is
                        // remembered as "". After Update, an empty previous value removes the
                        // entry instead of restoring it.
                        string prevDigestValue = "";
                        if (Utils.HasExternalDataSource(curList))
                        {
                            try
                            {
                                Utils.Debug("UpdateRecord: External List, setting form digest settings to false to prevent security validation errors");
                                if (HttpContext.Current.Items.Contains("FormDigestValidated"))
                                {
                                    prevDigestValue = HttpContext.Current.Items["FormDigestValidated"].ToString();
                                }
                                HttpContext.Current.Items["FormDigestValidated"] = false.ToString();
                            }
                            catch (Exception ee)
                            {
                                Utils.Debug("UpdateRecord: Could not temporarily update web app security validation settings: " + ee.Message);
                            }
                        }
                        newItem.Update();
                        if (Utils.HasExternalDataSource(curList))
                        {
                            try
                            {
                                Utils.Debug("UpdateRecord: Recovering Form Digest Settings");
                                if (string.IsNullOrEmpty(prevDigestValue))
                                {
                                    HttpContext.Current.Items.Remove("FormDigestValidated");
                                }
                                else
                                {
                                    HttpContext.Current.Items["FormDigestValidated"] = prevDigestValue;
                                }
                            }
                            catch (Exception ee)
                            {
                                Utils.Debug("UpdateRecord: Could not temporarily update web app security validation settings: " + ee.Message);
                            }
                        }
                        // The returned item is rebuilt from every field of the stored item through
                        // Utils.GetItemValue, so it includes ID and the values the list set
                        // itself.
                        ListItem newListItem = new ListItem();
                        foreach (SPField curField in newItem.Fields)
                        {
                            string itemValue = Utils.GetItemValue(newItem, curField);
                            newListItem.SetValue(curField.InternalName, itemValue);
                        }
                        return new ListItemResult()
                        {
                            ListItem = newListItem
                        };
                    }
                }
            }
            catch (Exception inErr)
            {
                string errMessage = inErr.Message;
                if (inErr.InnerException != null)
                {
                    errMessage = inErr.InnerException.Message;
                }
                // The platform's sentence telling the user to go back and type a new name is
                // replaced with a shorter instruction.
                if (errMessage.IndexOf("Click your browser's Back button, and type a new name.") >= 0)
                {
                    errMessage = errMessage.Replace("Click your browser's Back button, and type a new name.", "Please type a new name");
                }
                Utils.Error("DataServices.InsertRecord ERROR " + errMessage);
                if (Utils.DEBUG)
                    debugMsg += errMessage + "\n";
                // In debug mode, the returned message is the whole trace collected in debugMsg,
                // ending with the error text.
                if (Utils.DEBUG)
                {
                    return new ListItemResult()
                    {
                        ListItem = null,
                        ErrorMessage = debugMsg
                    };
                }
                else
                {
                    return new ListItemResult()
                    {
                        ListItem = null,
                        ErrorMessage = errMessage
                    };
                }
            }
        }

        /// <summary>
        /// Updates one existing item with the submitted values and returns all of its fields as
        /// stored. The item is located by BdcIdentity when one is given, otherwise by ID, and
        /// owshiddenversion enforces optimistic concurrency. Field acceptance follows the insert
        /// rules, except that there is no new-form exception for external lists and no FileLeafRef
        /// check. Errors while setting BusinessData secondary fields are only logged.
        /// </summary>
        [WebMethod]
        public ListItemResult UpdateRecord(string ListUrl, string ListIdOrName, ListItem Item)
        {
            string debugMsg = "";
            Utils.Debug("##################################### UpdateRecord ##################################################");
            try
            {
                // BdcIdentity overrides ID whenever it is non-empty, whatever the list type.
                string updateBy = Item.GetValue("ID");
                if (!string.IsNullOrEmpty(Item.GetValue("BdcIdentity")))
                {
                    updateBy = Item.GetValue("BdcIdentity");
                }
                Utils.Debug("DataServices.UpdateRecord: " + ListUrl + ", " + ListIdOrName + ", ID=" + Item.GetValue("ID"));
                if (Utils.DEBUG)
                    debugMsg += "UpdateRecord: " + ListUrl + ", " + ListIdOrName + ", ID=" + Item.GetValue("ID") + "\n";
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        Utils.Debug("UpdateRecord: configuring security validation settings");
                        // Unsafe updates are enabled on both site and web before any write.
                        thisSite.AllowUnsafeUpdates = true;
                        thisWeb.AllowUnsafeUpdates = true;
                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);

                        SPListItem curItem = null;
                        if (Utils.HasExternalDataSource(curList))
                        {
                            curItem = Utils.GetExternalListItem(curList, updateBy);
                        }
                        else
                        {
                            curItem = Utils.GetListItem(curList, Convert.ToInt32(updateBy));
                        }
                        Utils.Debug("DataServices.UpdateRecord: Found Record ID=" + updateBy);
                        Utils.Debug("DataServices.UpdateRecord: Fields=" + curItem.Fields.Count);

                        // existingVersion is the stored owshiddenversion, and currentVersion is
                        // the value the client submits. The check runs only when both are
                        // non-empty: stored "5" against submitted "4" throws the conflict error,
                        // while a client that omits the field skips the check.
                        string existingVersion = "";
                        if (curItem.Fields.ContainsField("owshiddenversion"))
                        {
                            existingVersion = "" + curItem["owshiddenversion"];
                        }
                        string currentVersion = Item.GetValue("owshiddenversion") ?? "";
                        Utils.Debug("UpdateRecord: List Type:" + curList.BaseType);
                        if (Utils.DEBUG)
                            debugMsg += "UpdateRecord: List Type:" + curList.BaseType + "\n";
                        if (!string.IsNullOrEmpty(existingVersion) && !string.IsNullOrEmpty(currentVersion) && existingVersion != currentVersion)
                        {
                            Utils.Debug("UpdateRecord: INVALID_VERSION. Url:" + ListUrl + ", List:" + ListIdOrName + ", ID:" + updateBy + ", Existing Version : " + existingVersion + ", Submitted Version : " + currentVersion);
                            throw new Exception("Error Occurred. The record has been updated by another user. Please reload the current item and try again.");
                        }
                        // Same BusinessData scan as in InsertRecord: related fields become
                        // writable although they are read-only.
                        List<string> bdcFields = new List<string>();
                        List<SPField> bdcContentTypeFields = new List<SPField>();
                        foreach (SPField curField in curList.Fields)
                        {
                            if (Utils.DEBUG)
                                debugMsg += "UpdateRecord: Fields Internal Names = " + curField.InternalName + " " + curField.Type.ToString() + " " + curField.GetType().FullName + " \n";
                            XElement contentTypeDetails = XElement.Parse(curField.SchemaXml);
                            if (contentTypeDetails.Attribute("Type").Value.ToLower(Utils.CI_US) == "BusinessData".ToLower(Utils.CI_US))
                            {
                                bdcContentTypeFields.Add(curField);
                                if (!string.IsNullOrEmpty(contentTypeDetails.Attribute("RelatedField").Value))
                                {
                                    string relatedFieldName = contentTypeDetails.Attribute("RelatedField").Value;
                                    bdcFields.Add(relatedFieldName);
                                }
                            }
                        }

                        foreach (ListItemValue item in Item.Values)
                        {
                            foreach (SPField curField in curItem.Fields)
                            {
                                {
                                    if (item.Name.ToLower(Utils.CI_US) == curField.InternalName.ToLower(Utils.CI_US))
                                    {
                                        // The acceptance rules run in order, with later ones
                                        // overriding. Read-only fields are refused unless they are
                                        // BusinessData related fields, Invalid fields and
                                        // Attachments are refused, and ContentType and
                                        // ContentTypeId are always accepted.
                                        bool acceptField = true;
                                        if (curField.ReadOnlyField && !bdcFields.Contains(curField.InternalName))
                                        {
                                            acceptField = false;
                                        }
                                        if (curField.Type == SPFieldType.Invalid)
                                            acceptField = false;
                                        if (curField.InternalName.ToLower(Utils.CI_US) == "attachments")
                                            acceptField = false;
                                        if (curField.InternalName.ToLower(Utils.CI_US) == "contenttype" || curField.InternalName.ToLower(Utils.CI_US) == "contenttypeid")
                                            acceptField = true;

                                        if (acceptField)
                                        {
                                            Utils.Debug("UpdateRecord: Field " + curField.InternalName + " = '" + item.Value + "'");
                                            if (Utils.DEBUG)
                                                debugMsg += "UpdateRecord: Field " + curField.InternalName + " = '" + item.Value + "'\n";
                                            if (curField.InternalName.ToLower(Utils.CI_US) == "contenttype")
                                            {
                                                try
                                                {
                                                    Utils.Debug("UpdateRecord: field is content type. Obtaining content type id");
                                                    string ctid = curItem.ParentList.ContentTypes[item.Value].Id.ToString();
                                                    curItem["ContentTypeId"] = ctid;
                                                    Utils.Debug("UpdateRecord: ContentTypeId obtained: " + ctid);
                                                }
                                                catch (Exception cterr)
                                                {
                                                    Utils.Debug("UpdateRecord: could not obtain content type id from content type name. Details: " + cterr.Message);
                                                }
                                            }

                                            if (curField is SPFieldMultiLineText)
                                            {
                                                item.Value = Utils.HandleRichTextField(curField, item.Value);
                                            }
                                            if (curField is SPFieldUser)
                                            {
                                                item.Value = Utils.HandlePersonField(thisWeb, item.Value);
                                            }
                                            curItem[curField.InternalName] = item.Value;
                                        }

                                    }


                                }
                            }
                        }
                        // Each BusinessData column is handled in its own try, so one failing
                        // column does not stop the others or the update.
                        foreach (SPField curField in bdcContentTypeFields)
                        {
                            SPBusinessDataField curBDCField = curField as SPBusinessDataField;
                            try
                            {
                                BDCHelper.SetSecondaryFields(curItem, curBDCField);
                            }
                            catch (Exception bdcErr)
                            {
                                Utils.Debug("UpdateRecord: Error updating secondary BDC fields: " + bdcErr.Message);
                            }
                        }
                        thisSite.AllowUnsafeUpdates = true;
                        thisWeb.AllowUnsafeUpdates = true;
                        // Same save, overwrite and restore of the FormDigestValidated context
                        // entry as in InsertRecord, limited to lists with an external data source.
                        string prevDigestValue = "";
                        if (Utils.HasExternalDataSource(curList))
                        {
                            try
                            {
                                Utils.Debug("UpdateRecord: External List, setting form digest settings to false to prevent security validation errors");
                                if (HttpContext.Current.Items.Contains("FormDigestValidated"))
                                {
                                    prevDigestValue = HttpContext.Current.Items["FormDigestValidated"].ToString();
                                }
                                HttpContext.Current.Items["FormDigestValidated"] = false.ToString();

                            }
                            catch (Exception ee)
                            {
                                Utils.Debug("UpdateRecord: Could not temporarily update web app security validation settings: " + ee.Message);
                            }
                        }
                        curItem.Update();
                        if (Utils.HasExternalDataSource(curList))
                        {
                            try
                            {
                                Utils.Debug("UpdateRecord: Recovering Form Digest Settings");
                                if (string.IsNullOrEmpty(prevDigestValue))
                                {
                                    HttpContext.Current.Items.Remove("FormDigestValidated");
                                }
                                else
                                {
                                    HttpContext.Current.Items["FormDigestValidated"] = prevDigestValue;
                                }
                            }
                            catch (Exception ee)
                            {
                                Utils.Debug("UpdateRecord: Could not temporarily update web app security validation settings: " + ee.Message);
                            }
                        }
                        // Reading back from curItem after Update returns the stored values. That
                        // includes the new owshiddenversion, which the client must submit on its
                        // next update to pass the check above.
                        ListItem updatedItem = new ListItem();
                        foreach (SPField curField in curItem.Fields)
                        {
                            string itemValue = Utils.GetItemValue(curItem, curField);
                            updatedItem.SetValue(curField.InternalName, itemValue);
                        }

                        return new ListItemResult()
                        {
                            ListItem = updatedItem
                        };
                    }
                }
            }
            catch (Exception inErr)
            {
                string errMessage = inErr.Message;
                if (inErr.InnerException != null)
                {
                    errMessage = inErr.InnerException.Message;
                }
                if (errMessage.IndexOf("Click your browser's Back button, and type a new name.") >= 0)
                {
                    errMessage = errMessage.Replace("Click your browser's Back button, and type a new name.", "Please type a new name");
                }
                Utils.Error("DataServices.UpdateRecord ERROR : " + errMessage);
                if (Utils.DEBUG)
                    debugMsg += errMessage;
                if (Utils.DEBUG)
                {
                    return new ListItemResult()
                    {
                        ListItem = null,
                        ErrorMessage = debugMsg
                    };
                }
                else
                {
                    return new ListItemResult()
                    {
                        ListItem = null,
                        ErrorMessage = errMessage
                    };
                }
            }
        }
        #endregion

        #region Delete
        /// <summary>
        /// Deletes every item matched by the specs, view and sort, up to MaxCount rows. Only IDs
        /// are loaded, and each row is deleted with DeleteRecord. Failures don't stop the loop, and
        /// ErrorMessage ends up holding only the last failure. Example: with three matches where
        /// the second and third deletes fail, only the third's message is reported.
        /// </summary>
        [WebMethod]
        public VoidResult DeleteRecords(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount)
        {
            VoidResult result = new VoidResult();
            try
            {
                ListItemCollectionResult loadRes = Load(ListUrl, ListIdOrName, Specs, new string[] { "ID" }, viewIdOrName, sortField, sortAscending, MaxCount);
                if (!string.IsNullOrEmpty(loadRes.ErrorMessage))
                {
                    result.ErrorMessage = loadRes.ErrorMessage;
                    return result;
                }
                foreach (var item in loadRes.ListItems)
                {
                    VoidResult delRes = DeleteRecord(ListUrl, ListIdOrName, item);
                    if (!string.IsNullOrEmpty(delRes.ErrorMessage))
                    {
                        result.ErrorMessage = delRes.ErrorMessage;
                    }
                }
            }
            catch (Exception delErr)
            {
                result.ErrorMessage = delErr.Message;
            }
            return result;
        }

        /// <summary>
        /// Runs DeleteRecords on a remote site through the DataServices proxy, with credentials
        /// chosen as in the cross-farm copies. The local specs are copied property by property into
        /// the proxy's SearchSpec type, and a null specs array sends an empty one. A remote
        /// ErrorMessage is passed back, and a null remote result counts as success.
        /// </summary>
        [WebMethod]
        public VoidResult DeleteRecordsInAnotherFarm(string sourceUrl, string targetUrl, string targetList,
            SearchSpec[] specs, string viewIdOrName, string sortField, bool sortAscending, int maxCount,
            string credentialsName)
        {
            VoidResult result = new VoidResult();
            try
            {
                BELRELIO.PowerWebForms.PWFWebServices.DataServices ds = new BELRELIO.PowerWebForms.PWFWebServices.DataServices();
                ds.Url = targetUrl + "/_layouts/BELRELIO/PowerWebForms/PWFDataServices.asmx";
                string credsStr = "";
                if (!string.IsNullOrEmpty(credentialsName))
                {
                    credsStr = Encryption.GetCredentials(sourceUrl, credentialsName);
                }
                if (string.IsNullOrEmpty(credsStr))
                {
                    ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                }
                else
                {
                    string[] userParams = credsStr.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    if (userParams.Length >= 2)
                    {
                        string username = userParams[0];
                        string pwd = userParams[1];
                        string domainName = "";
                        if (userParams.Length > 2)
                        {
                            domainName = userParams[2];
                        }
                        ds.Credentials = new System.Net.NetworkCredential(username, pwd, domainName);
                    }
                    else
                    {
                        ds.Credentials = System.Net.CredentialCache.DefaultCredentials;
                    }
                }

                List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec> specslist = new List<BELRELIO.PowerWebForms.PWFWebServices.SearchSpec>();
                if (specs != null)
                {
                    foreach (SearchSpec spec in specs)
                    {
                        specslist.Add(new BELRELIO.PowerWebForms.PWFWebServices.SearchSpec()
                        {
                            FieldName = spec.FieldName,
                            FieldValue = spec.FieldValue,
                            Clause = spec.Clause,
                            IgnoreBlank = spec.IgnoreBlank,
                            LeftParenthesis = spec.LeftParenthesis,
                            MaxCountForInOperator = spec.MaxCountForInOperator,
                            Operator = spec.Operator,
                            RightParenthesis = spec.RightParenthesis,
                            Type = spec.Type
                        });
                    }
                }
                var remoteRes = ds.DeleteRecords(targetUrl, targetList, specslist.ToArray(), viewIdOrName, sortField, sortAscending, maxCount);
                if (remoteRes != null && !string.IsNullOrEmpty(remoteRes.ErrorMessage))
                {
                    result.ErrorMessage = remoteRes.ErrorMessage;
                }
            }
            catch (Exception delErr)
            {
                result.ErrorMessage = delErr.Message;
            }
            return result;
        }
        #endregion

        #region Approval
        /// <summary>
        /// Sets the approval status of a document or list item.
        /// </summary>
        /// <param name="ListUrl">Site URL</param>
        /// <param name="ListIdOrName">List name or ID</param>
        /// <param name="ListItemID">ListItem ID</param>
        /// <param name="ApproveOrReject">Approve or Reject</param>
        /// <param name="Comments">Comments</param>
        /// <returns></returns>
        [WebMethod]
        public VoidResult SetDocumentApproval(string ListUrl, string ListIdOrName, int ListItemID, string ApproveOrReject, string Comments)
        {
            // Sets approval for one item. In document libraries, the item's file is approved or
            // denied with the comments. In other lists, the moderation status and comment are set
            // and saved with Update. Only "approve", in any letter case, approves; every other
            // value, such as "reject" or "yes", denies.
            try
            {
                Utils.Debug("##################################### SetDocumentApproval ##################################################");
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        thisWeb.AllowUnsafeUpdates = true;
                        thisSite.AllowUnsafeUpdates = true;
                        Utils.Debug("SetDocumentApproval: " + ListUrl + ", " + ListIdOrName + ", ID=" + ListItemID);

                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        // The item is fetched by a Utils.GetListItem overload taking the web and
                        // list identifier; curList is read only for its BaseType.
                        SPListItem spListItem = Utils.GetListItem(thisWeb, ListIdOrName, ListItemID);

                        if (curList.BaseType == SPBaseType.DocumentLibrary)
                        {
                            // A library item without a file cannot be approved through File, so
                            // that case is raised as an error and returned in ErrorMessage.
                            if (spListItem.File == null)
                            {
                                throw new Exception("No File found for the specific list item.");
                            }

                            Utils.Debug("SetDocumentApproval: Filename: " + spListItem.File.Name + ", response: " + ApproveOrReject);
                            if (ApproveOrReject.ToLower() == "approve")
                            {
                                spListItem.File.Approve(Comments);
                            }
                            else
                            {
                                spListItem.File.Deny(Comments);
                            }
                        }
                        else
                        {
                            if (ApproveOrReject.ToLower() == "approve")
                            {
                                spListItem.ModerationInformation.Status = SPModerationStatusType.Approved;
                            }
                            else
                            {
                                spListItem.ModerationInformation.Status = SPModerationStatusType.Denied;
                            }
                            spListItem.ModerationInformation.Comment = Comments;
                            // List-item moderation is persisted by Update, while the File.Approve
                            // and File.Deny calls in the library branch need no separate save.
                            spListItem.Update();
                        }
                    }
                }

                return new VoidResult();
            }
            catch (Exception ex)
            {
                string errMessage = ex.Message;
                if (ex.InnerException != null)
                {
                    errMessage = ex.InnerException.Message;
                }
                Utils.Error("DataServices.SetDocumentApproval ERROR : " + errMessage);
                return new VoidResult()
                {
                    ErrorMessage = errMessage
                };
            }
        }


        /// <summary>
        /// Checks in the list item into the document library.
        /// </summary>
        /// <param name="ListUrl">Site URL</param>
        /// <param name="ListIdOrName">List name or ID</param>
        /// <param name="ListItemID">ListItem ID</param>
        /// <param name="CheckInType">Check-in Type</param>
        /// <param name="Comments">Comments</param>
        /// <returns></returns>
        [WebMethod]
        public VoidResult CheckinItem(string ListUrl, string ListIdOrName, int ListItemID, string CheckInType, string Comments)
        {
            // Checks in the file of one library item. "major" in any letter case gives a major
            // check-in; any other value, including "", gives a minor one. A null CheckInType
            // throws on ToLower, and the error is returned as ErrorMessage.
            try
            {
                Utils.Debug("##################################### CheckinItem ##################################################");
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        thisWeb.AllowUnsafeUpdates = true;
                        thisSite.AllowUnsafeUpdates = true;
                        Utils.Debug("CheckinItem: " + ListUrl + ", " + ListIdOrName + ", ID=" + ListItemID);

                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        SPListItem spListItem = Utils.GetListItem(thisWeb, ListIdOrName, ListItemID);

                        if (spListItem.File == null)
                        {
                            throw new Exception("No File found for the specific list item.");
                        }

                        Utils.Debug("CheckinItem: Filename: " + spListItem.File.Name + ", comments: " + Comments);
                        if (CheckInType.ToLower() == "major")
                        {
                            spListItem.File.CheckIn(Comments, SPCheckinType.MajorCheckIn);
                        }
                        else
                        {
                            spListItem.File.CheckIn(Comments, SPCheckinType.MinorCheckIn);
                        }
                    }
                }

                return new VoidResult();
            }
            catch (Exception ex)
            {
                string errMessage = ex.Message;
                if (ex.InnerException != null)
                {
                    errMessage = ex.InnerException.Message;
                }
                Utils.Error("DataServices.CheckinItem ERROR : " + errMessage);
                return new VoidResult()
                {
                    ErrorMessage = errMessage
                };
            }
        }

        /// <summary>
        /// Checks out the list item from the document library.
        /// </summary>
        /// <param name="ListUrl">Site URL</param>
        /// <param name="ListIdOrName">List name or ID</param>
        /// <param name="ListItemID">ListItem ID</param>
        /// <returns></returns>
        [WebMethod]
        public VoidResult CheckoutItem(string ListUrl, string ListIdOrName, int ListItemID)
        {
            // Checks out the file of one item under the identity the request runs as. Errors, such
            // as an item without a file, come back as ErrorMessage.
            try
            {
                Utils.Debug("##################################### CheckinItem ##################################################");
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        thisWeb.AllowUnsafeUpdates = true;
                        thisSite.AllowUnsafeUpdates = true;
                        Utils.Debug("CheckoutItem: " + ListUrl + ", " + ListIdOrName + ", ID=" + ListItemID);

                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        SPListItem spListItem = Utils.GetListItem(thisWeb, ListIdOrName, ListItemID);

                        if (spListItem.File == null)
                        {
                            throw new Exception("No File found for the specific list item.");
                        }

                        Utils.Debug("CheckoutItem: Filename: " + spListItem.File.Name);
                        spListItem.File.CheckOut();
                    }
                }

                return new VoidResult();
            }
            catch (Exception ex)
            {
                string errMessage = ex.Message;
                if (ex.InnerException != null)
                {
                    errMessage = ex.InnerException.Message;
                }
                Utils.Error("DataServices.CheckoutItem ERROR : " + errMessage);
                return new VoidResult()
                {
                    ErrorMessage = errMessage
                };
            }
        }
        #endregion
        #region DELETE

        /// <summary>
        /// Deletes one item. For lists with an external data source, the item is found by
        /// BdcIdentity and removed with Delete, inside the same save and restore of the
        /// FormDigestValidated context entry that the update methods use. Other items are found by
        /// ID and moved to the recycle bin with Recycle. A null item returns an empty VoidResult,
        /// the same as success.
        /// </summary>
        [WebMethod]
        public VoidResult DeleteRecord(string ListUrl, string ListIdOrName, ListItem Item)
        {
            try
            {
                Utils.Debug("##################################### DeleteRecord ##################################################");
                using (SPSite thisSite = new SPSite(ListUrl))
                {
                    using (SPWeb thisWeb = thisSite.OpenWeb())
                    {
                        thisWeb.AllowUnsafeUpdates = true;
                        thisSite.AllowUnsafeUpdates = true;
                        Utils.Debug("DeleteRecord: " + ListUrl + ", " + ListIdOrName + ", ID=" + Item.GetValue("ID"));

                        SPList curList = Utils.GetList(thisWeb, ListIdOrName);
                        string deleteRecordBy = Item.GetValue("ID");
                        SPListItem curItem = null;
                        if (Utils.HasExternalDataSource(curList))
                        {
                            deleteRecordBy = Item.GetValue("BdcIdentity");
                            curItem = Utils.GetExternalListItem(curList, deleteRecordBy);
                        }
                        else
                        {
                            curItem = Utils.GetListItem(curList, Convert.ToInt32(deleteRecordBy));
                        }
                        if (curItem != null)
                        {
                            string prevDigestValue = "";
                            if (Utils.HasExternalDataSource(curList))
                            {
                                try
                                {
                                    Utils.Debug("DeleteRecord: External List, setting form digest settings to false to prevent security validation errors");
                                    if (HttpContext.Current.Items.Contains("FormDigestValidated"))
                                    {
                                        prevDigestValue = HttpContext.Current.Items["FormDigestValidated"].ToString();
                                    }
                                    HttpContext.Current.Items["FormDigestValidated"] = false.ToString();
                                }
                                catch (Exception ee)
                                {
                                    Utils.Debug("DeleteRecord: Could not temporarily update web app security validation settings: " + ee.Message);
                                }
                            }

                            if (Utils.HasExternalDataSource(curList))
                            {
                                curItem.Delete();
                            }
                            else
                            {
                                curItem.Recycle();
                            }
                            if (Utils.HasExternalDataSource(curList))
                            {
                                try
                                {
                                    Utils.Debug("DeleteRecord: Recovering Form Digest Settings");
                                    if (string.IsNullOrEmpty(prevDigestValue))
                                    {
                                        HttpContext.Current.Items.Remove("FormDigestValidated");
                                    }
                                    else
                                    {
                                        HttpContext.Current.Items["FormDigestValidated"] = prevDigestValue;
                                    }
                                }
                                catch (Exception ee)
                                {
                                    Utils.Debug("DeleteRecord: Could not temporarily update web app security validation settings: " + ee.Message);
                                }
                            }

                        }
                    }
                }
                return new VoidResult();
            }
            catch (Exception delErr)
            {
                string errMessage = delErr.Message;
                if (delErr.InnerException != null)
                {
                    errMessage = delErr.InnerException.Message;
                }
                Utils.Error("DataServices.DeleteRecord ERROR : " + errMessage);
                return new VoidResult()
                {
                    ErrorMessage = errMessage
                };
            }
        }

        #endregion

        #region Upload
        /// <summary>
        /// Runs a sequence of insert, update and delete commands and returns one result per
        /// executed command. The first command's ID, or the ID created by its insert, is
        /// substituted into later values written exactly as "{ParentID}", so later records can
        /// refer to the first one. A failure of the first insert or update always stops the batch.
        /// Later insert or update failures stop it only when continueOnError is false, and delete
        /// failures never do.
        /// </summary>
        [WebMethod]
        public ListItemResult[] UpdateBatch(DataCommand[] commands, bool continueOnError)
        {
            List<ListItemResult> results = new List<ListItemResult>();
            ListItemResult tmp = null;
            // ID starts as the first command's own "ID" value. When that is empty, placeholders
            // stay untouched until a successful first insert supplies one.
            string ID = "";
            if (commands.Length > 0)
            {
                ID = commands[0].DataItem.GetValue("ID");
            }
            for (int x = 0; x < commands.Length; x++)
            {
                DataCommand cur = commands[x];
                if (x > 0 && !string.IsNullOrEmpty(ID))
                {
                    foreach (ListItemValue v in cur.DataItem.Values)
                    {
                        // Only values equal to the whole placeholder are replaced: with ID 42,
                        // "{ParentID}" becomes "42", but "x{ParentID}" is left as is. The
                        // replacement changes the caller's DataItem in place.
                        if (v.Value == "{ParentID}")
                        {
                            v.Value = ID;
                        }
                    }
                }
                // The action is matched case-insensitively. An unknown action reaches default and
                // is skipped without a result entry, so results can be shorter than commands.
                switch (cur.Action.ToLower(Utils.CI_US))
                {
                    case "insert":
                        tmp = InsertRecord(cur.ListUrl, cur.ListIdOrName, cur.DataItem, cur.FolderName, cur.FSObjectType);
                        tmp.Action = "Insert";
                        results.Add(tmp);
                        // On a successful first insert, the new ID replaces the first command's ID
                        // for all later placeholders.
                        if (x == 0 && string.IsNullOrEmpty(tmp.ErrorMessage))
                        {
                            ID = tmp.ListItem.GetValue("ID");
                        }
                        if (x == 0 && !string.IsNullOrEmpty(tmp.ErrorMessage))
                        {
                            return results.ToArray();
                        }
                        if (!continueOnError && !string.IsNullOrEmpty(tmp.ErrorMessage))
                        {
                            return results.ToArray();
                        }
                        break;
                    case "update":
                        tmp = UpdateRecord(cur.ListUrl, cur.ListIdOrName, cur.DataItem);
                        tmp.Action = "Update";
                        results.Add(tmp);
                        if (x == 0 && !string.IsNullOrEmpty(tmp.ErrorMessage))
                        {
                            return results.ToArray();
                        }
                        if (!continueOnError && !string.IsNullOrEmpty(tmp.ErrorMessage))
                        {
                            return results.ToArray();
                        }
                        break;
                    // Delete outcomes are recorded as a ListItemResult carrying only ErrorMessage
                    // and Action, and they never end the batch.
                    case "delete":
                        VoidResult delRes = DeleteRecord(cur.ListUrl, cur.ListIdOrName, cur.DataItem);
                        tmp = new ListItemResult();
                        tmp.ErrorMessage = delRes.ErrorMessage;
                        tmp.Action = "Delete";
                        results.Add(tmp);
                        break;
                    default:
                        continue;
                }
            }
            return results.ToArray();
        }

        /// <summary>
        /// Stores bytes as a file in a document library and returns its item. The folder is the
        /// list root or a path below it, and the file is added with the overwrite flag. The file's
        /// item is retried briefly while it is still null. With attributes, the values are written
        /// through UpdateRecord under the new ID; without them, the item is read with LoadRecord.
        /// Any failure returns ErrorMessage with ListItem unset.
        /// </summary>
        [WebMethod]
        public ListItemResult UploadInDocumentLibrary(string siteUrl, string listIdOrName, string folderName, string fileName, byte[] contents, ListItem attributes, bool overwrite)
        {
            Utils.Debug("############### UPLOAD IN DOC LIB #####################");
            Utils.Debug("Url = " + siteUrl + ",  listIdOrName = " + listIdOrName + " folder = " + folderName + ", File = " + fileName);

            ListItemResult lir = new ListItemResult();
            try
            {
                using (SPSite site = new SPSite(siteUrl))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        web.AllowUnsafeUpdates = true;
                        SPList spList = Utils.GetList(web, listIdOrName);
                        Utils.Debug("Getting doc lib " + spList.Title);

                        SPFolder spFolder = null;
                        if (string.IsNullOrEmpty(folderName))
                        {
                            spFolder = spList.RootFolder;
                        }
                        else
                        {
                            // folderName is appended to the library's server-relative root: a root
                            // of "/sites/a/Docs" and folder "Reports/Final" give
                            // "/sites/a/Docs/Reports/Final".
                            spFolder = web.GetFolder(spList.RootFolder.ServerRelativeUrl + "/" + folderName);
                        }

                        Utils.Debug("Checking folder " + spFolder.Url);

                        string fileUrl = fileName;
                        Utils.Debug("Final url: " + fileUrl);
                        // With overwrite false, an existing file of that name makes Add throw,
                        // which ends in the catch.
                        SPFile spFile = spFolder.Files.Add(fileUrl, contents, overwrite);
                        // If Add returns null, the file is looked up by name in the same folder
                        // before giving up.
                        if (spFile == null)
                        {
                            Utils.Debug("File is null. Attempting to retrieve via URL...");
                            spFile = spFolder.Files[fileUrl];
                        }
                        if (spFile == null)
                        {
                            Utils.Debug("File is still null. Returning exception");
                            throw new Exception("The uploaded file could not be retrieved. Please contact your administrator");
                        }
                        SPListItem spItem = spFile.Item;
                        if (spItem == null)
                        {
                            Utils.Debug("Document List Item is null. Attempting to retrieve...");
                            int count = 0;
                            // Makes up to ten attempts, each re-fetching the SPFile by UniqueId
                            // and sleeping 50 ms after a miss, so the wait is at most about half a
                            // second before the error below.
                            while (spItem == null && count < 10)
                            {
                                // get a new instance of the SPFile, the item should be created now
                                spFile = web.GetFile(spFile.UniqueId);
                                spItem = spFile.Item;
                                if (spItem == null)
                                {
                                    System.Threading.Thread.Sleep(50);
                                    count++;
                                }
                            }
                        }
                        if (spItem == null)
                        {
                            Utils.Debug("Document List Item is still null. Returning exception");
                            throw new Exception("The uploaded file's properties could not be retrieved. Please contact your administrator");
                        }

                        // Without attributes, the stored item is simply read back, with the list
                        // addressed by the string form of ParentListId.
                        if (attributes == null)
                        {
                            ListItemResult lres = LoadRecord(siteUrl, spFolder.ParentListId.ToString(), spItem.ID + "", 0);
                            lir.ListItem = lres.ListItem;
                        }
                        else
                        {
                            Utils.Debug("Updating Attributes");
                            // The ID is written into the caller's attributes object so that
                            // UpdateRecord addresses the uploaded item. An owshiddenversion in
                            // attributes still takes part in UpdateRecord's version check.
                            attributes.SetValue("ID", spItem.ID + "");
                            ListItemResult urecRes = UpdateRecord(siteUrl, spFolder.ParentListId.ToString(), attributes);
                            if (!string.IsNullOrEmpty(urecRes.ErrorMessage))
                            {
                                throw new Exception(urecRes.ErrorMessage);
                            }
                            lir.ListItem = urecRes.ListItem;
                        }

                    }
                }
            }
            catch (Exception upErr)
            {
                Utils.Debug("Upload Error : " + upErr.Message);
                lir.ErrorMessage = upErr.Message;
            }
            return lir;
        }
        #endregion

        /// <summary>
        /// Checks the license for appName through Utils.ValidateLicense, passing a web opened from
        /// url, or null when url is empty; v is passed through unchanged. It is not a web method.
        /// Any exception becomes a non-trial LicenseInfo expiring at DateTime.MaxValue with the
        /// message in ValidationError, so callers must test ValidationError rather than IsTrial or
        /// ExpirationDate.
        /// </summary>
        public LicenseInfo ValidateLicense(string appName, string v, string url)
        {
            LicenseInfo licInfo = null;
            try
            {
                if (string.IsNullOrEmpty(url))
                {
                    licInfo = Utils.ValidateLicense(appName, v, null, "");
                }
                else
                {
                    using (SPSite site = new SPSite(url))
                    {
                        using (SPWeb web = site.OpenWeb())
                        {
                            licInfo = Utils.ValidateLicense(appName, v, web, "");
                        }
                    }
                }
            }
            catch (Exception licEx)
            {
                licInfo = new LicenseInfo()
                {
                    IsTrial = false,
                    ExpirationDate = DateTime.MaxValue,
                    ValidationError = licEx.Message
                };
            }
            return licInfo;
        }

        #region Terms

        /// <summary>
        /// Passes every argument straight to TaxonomyHelper.GetTermsByTermSet and adds only debug
        /// logging.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult GetTermsByTermSet(string siteUrl, string termStoreName, string termSetIdOrName,
            string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging)
        {
            Utils.Debug("############################ GetTermsByTermSetName ############################");
            Utils.Debug("siteUrl = " + siteUrl + ", termStoreName = " + termStoreName + ", termSetIdOrName = " + termSetIdOrName);
            return TaxonomyHelper.GetTermsByTermSet(siteUrl, termStoreName, termSetIdOrName, anchorId, termString,
                maxTerms, exactMatch, onlyTermsAvailableForTagging);
        }

        /// <summary>
        /// Same pass-through for TaxonomyHelper.GetAllTerms, with no term set argument.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult GetAllTerms(string siteUrl, string termStoreName, string termString,
            int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging)
        {
            Utils.Debug("############################ GetTermsStartingWith ############################");
            Utils.Debug("siteUrl = " + siteUrl + ", termStoreName = " + termStoreName + ", termString = " + termString);
            return TaxonomyHelper.GetAllTerms(siteUrl, termStoreName, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging);
        }

        /// <summary>
        /// Pass-through to TaxonomyHelper.CreateTerm; the helper's BoolResult is returned
        /// unchanged.
        /// </summary>
        [WebMethod]
        public BoolResult CreateTerm(string siteUrl, string termStoreName, string termSetIdOrName, string termName, bool IsAvailableForTagging)
        {
            Utils.Debug("############################ CreateTerm ############################");
            Utils.Debug("siteUrl = " + siteUrl + ", termStoreName = " + termStoreName + ", termSetIdOrName = " + termSetIdOrName + ", term = " + termName);
            return TaxonomyHelper.CreateTerm(siteUrl, termStoreName, termSetIdOrName, termName, IsAvailableForTagging);
        }

        #endregion

        #region BDC

        /// <summary>
        /// Pass-through to BDCHelper.GetBDCData for the named application, entity and namespace,
        /// with debug logging only.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult GetBDCData(string BDCApplication, string BDCEntity, string EntityNamespace)
        {
            Utils.Debug("############################ GetBDCData ############################");
            Utils.Debug("bdc application = " + BDCApplication + ", entity = " + BDCEntity + ", namespace = " + EntityNamespace);
            return BDCHelper.GetBDCData(BDCApplication, BDCEntity, EntityNamespace);
        }

        /// <summary>
        /// Wraps the call description in a WebServiceRequest and returns its rows as a
        /// ListItemCollectionResult.
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult GetWebServiceData(WebServiceCall query)
        {
            WebServiceRequest wsr = new WebServiceRequest(query);
            return wsr.CallWebService();
        }

        /// <summary>
        /// Same request as GetWebServiceData, but returned through CallWebServiceJson as a
        /// JsonSerializedResult.
        /// </summary>
        [WebMethod]
        public JsonSerializedResult GetWebServiceDataInJSON(WebServiceCall query)
        {
            WebServiceRequest wsr = new WebServiceRequest(query);
            return wsr.CallWebServiceJson();
        }

        /// <summary>
        /// Saves a credential set for url under name, with a fixed prefix prepended to the name.
        /// Names read back through GetCredentials below are therefore given without the prefix. Any
        /// failure returns Success false with the message.
        /// </summary>
        [WebMethod]
        public BoolResult StoreCredentials(string url, string name, string username, string password, string domain)
        {
            try
            {
                Encryption.SaveCredentials(url, "BPCPF_ST_CR_" + name, username, password, domain);
                return new BoolResult()
                {
                    ErrorMessage = "",
                    Success = true
                };
            }
            catch (Exception err)
            {
                return new BoolResult()
                {
                    ErrorMessage = err.Message,
                    Success = false
                };
            }
        }

        /// <summary>
        /// Lists the credential keys stored for url; on failure, the list is empty and the message
        /// is set.
        /// </summary>
        [WebMethod]
        public StringArrayResult GetStoredCredentials(string url)
        {
            try
            {
                return new StringArrayResult()
                {
                    ErrorMessage = "",
                    Result = Encryption.GetCredentialKeys(url)
                };
            }
            catch (Exception err)
            {
                return new StringArrayResult()
                {
                    ErrorMessage = err.Message,
                    Result = new string[0]
                };
            }
        }

        /// <summary>
        /// Reads one stored credential string by name, adding the same prefix that StoreCredentials
        /// uses. Being private, it is not exposed as a web method. Errors yield an empty Result
        /// with the message.
        /// </summary>
        private StringResult GetCredentials(string url, string name)
        {
            try
            {
                string creds = Encryption.GetCredentials(url, "BPCPF_ST_CR_" + name);
                return new StringResult()
                {
                    ErrorMessage = "",
                    Result = creds
                };
            }
            catch (Exception err)
            {
                return new StringResult()
                {
                    ErrorMessage = err.Message,
                    Result = ""
                };
            }
        }
        #endregion

        #region Formulas
        /// <summary>
        /// Evaluates a formula with ExpEvaluator, extended with EvalHelper's functions, and returns
        /// the result as text. It is not a web method. Empty input and a null result both give "".
        /// An evaluation exception comes back as a string starting with "Error: ", so callers must
        /// inspect the text to tell failures from values.
        /// </summary>
        public string GetFormulaResult(string Formula)
        {
            if (string.IsNullOrEmpty(Formula))
            {
                return "";
            }
            ExpEvaluator eval = new ExpEvaluator();
            // A new evaluator and helper are created for every call.
            eval.AddExtraFunctions(new EvalHelper());
            try
            {
                object o = eval.Eval(Formula);
                if (o != null)
                {
                    return o.ToString();
                }
                else
                {
                    return "";
                }
            }
            catch (Exception ex)
            {
                return "Error: " + ex.Message;
            }
        }
        #endregion

        #region Customization
        /// <summary>
        /// Returns a form design; it is identical to GetFormDesignInXMl except that
        /// GetFormDesignInt receives xml false.
        /// </summary>
        [WebMethod]
        public FormTemplateResult GetFormDesign(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode)
        {
            return GetFormDesignInt(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, false);
        }

        /// <summary>
        /// Same lookup with xml true; CustomizationLoader.LoadSingle decides what the flag changes.
        /// </summary>
        [WebMethod]
        public FormTemplateResult GetFormDesignInXMl(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode)
        {
            return GetFormDesignInt(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, true);
        }

        /// <summary>
        /// Loads one customization through CustomizationLoader.LoadSingle and copies its template,
        /// JSON, list and license data into a FormTemplateResult. It is itself a web method, so
        /// callers can also pass the xml flag directly.
        /// </summary>
        [WebMethod]
        public FormTemplateResult GetFormDesignInt(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, bool xml)
        {
            try
            {
                DateTime requestStart = DateTime.Now;
                CustomizationLoader loader = new CustomizationLoader();
                CustomizationResult res = loader.LoadSingle(confListUrl, confListName, url, listName, customizationId, id, contentType, parentListName, viewMode, xml);
                // A loader-reported error still returns the license fields, whereas an exception
                // caught below returns only the message.
                if (res.Error != null)
                {
                    return new FormTemplateResult()
                    {
                        ErrorMessage = res.Error.Message,
                        Template = null,
                        LicenseIsTrial = res.IsTrial,
                        LicenseExpires = res.Expires
                    };
                }
                TimeSpan elapsed = DateTime.Now - requestStart;
                Utils.Debug("TIME_SPAN for GetFormDesign (" + listName + ") : " + elapsed.ToString());
                return new FormTemplateResult()
                {
                    ErrorMessage = "",
                    Template = res.Template,
                    JSON = res.JSON,
                    MossList = res.MossList,
                    LicenseIsTrial = res.IsTrial,
                    LicenseExpires = res.Expires
                };
            }
            catch (Exception ex)
            {
                Utils.Debug("ERROR : GET FORM TEMPLATE confListUrl = " + confListUrl + " Error = " + ex.Message);
                return new FormTemplateResult()
                {
                    ErrorMessage = ex.Message,
                    Template = null
                };
            }
        }

        /// <summary>
        /// Returns every customization matching the list and content type, straight from
        /// CustomizationLoader.LoadMulti; only exceptions are wrapped here.
        /// </summary>
        [WebMethod]
        [ScriptMethod(ResponseFormat = ResponseFormat.Json)]
        public AllCustomizationsResult GetAllCustomizations(string confListUrl, string confListName, string url, string listName, string contentType)
        {
            try
            {
                CustomizationLoader loader = new CustomizationLoader();
                return loader.LoadMulti(confListUrl, confListName, url, listName, contentType);
            }
            catch (Exception err)
            {
                return new AllCustomizationsResult()
                {
                    ErrorMessage = err.Message
                };
            }
        }

        /// <summary>
        /// Deserializes template XML into a FormTemplate for the client. Parse errors come back as
        /// ErrorMessage with Template null.
        /// </summary>
        [WebMethod]
        public FormTemplateResult ParseFormTemplate(string xml)
        {
            try
            {
                FormTemplate template = new FormTemplate();
                template.Deserialize(xml);
                return new FormTemplateResult()
                {
                    ErrorMessage = "",
                    Template = template
                };
            }
            catch (Exception ex)
            {
                return new FormTemplateResult()
                {
                    ErrorMessage = ex.Message,
                    Template = null
                };
            }
        }

        /// <summary>
        /// Saves a form design in three steps that must stay in order. First, the serialized
        /// template is saved through CustomizationLoader.Save, which yields the configuration
        /// item's ID. Next, the design is reloaded by that ID and its JSON form is written back
        /// into the item's JSON field. Finally, the design is loaded again and returned. A save
        /// error is returned at once, while the JSON update's result is not checked.
        /// </summary>
        [WebMethod]
        public FormTemplateResult SaveFormDesign(string confListUrl, string confListName, FormTemplate template)
        {
            try
            {
                CustomizationLoader loader = new CustomizationLoader();
                ListItemResult res = loader.Save(confListUrl, confListName, template.MossList.Url, template.MossList.Title,
                    template.CustomizationId, template.Serialize(), template.Condition, template.ContentType, "");
                if (!string.IsNullOrEmpty(res.ErrorMessage))
                {
                    return new FormTemplateResult()
                    {
                        ErrorMessage = res.ErrorMessage
                    };
                }
                // This ID identifies the saved customization in both reloads and in the JSON
                // update.
                string id = res.ListItem.GetValue("ID");
                FormTemplateResult tr = GetFormDesign(confListUrl, confListName, template.MossList.Url,
                    template.MossList.Title, "", "", id, "", false);
                JavaScriptSerializer serializer = new JavaScriptSerializer();
                // MaxJsonLength is raised to int.MaxValue so that large templates serialize
                // instead of exceeding the serializer's default length limit.
                serializer.MaxJsonLength = int.MaxValue;
                tr.Template.MossList = null; // force reload at client side (save payload)
                if (tr.Template.Controls != null)
                {
                    // Controls flagged NotSaved are removed only from this reloaded copy used for
                    // the JSON; the design returned at the end is loaded afresh.
                    tr.Template.Controls.RemoveAll(item => item.NotSaved);
                }
                string json = serializer.Serialize(tr.Template);

                ListItem li = new ListItem();
                li.SetValue("ID", id);
                li.SetValue("JSON", json);
                // Only ID and JSON are sent, so UpdateRecord changes just that field and skips its
                // version check, because no owshiddenversion is supplied.
                UpdateRecord(confListUrl, confListName, li);



                // The final load passes xml true, unlike the reload used to build the JSON.
                return GetFormDesignInt(confListUrl, confListName, template.MossList.Url,
                    template.MossList.Title, "", "", id, "", false, true);

            }
            catch (Exception ex)
            {
                return new FormTemplateResult()
                {
                    ErrorMessage = ex.Message,
                    Template = null
                };
            }
        }

        [WebMethod]
        public StringResult GetFormDesignXML(FormTemplate template)
        {
            try
            {
                string res = template.Serialize();
                return new StringResult()
                {
                    Result = res,
                    ErrorMessage = ""
                };
            }
            catch (Exception ex)
            {
                return new StringResult()
                {
                    Result = "",
                    ErrorMessage = ex.Message
                };
            }
        }

        /// <summary>
        /// Loads a dashboard design from the configuration list by Title. The first item whose
        /// Title equals name supplies the ID and the serialized Metadata, which is deserialized
        /// into a FormTemplate and given the current user. The license defaults to non-trial,
        /// expiring a hundred years from now. Only templates without a Culture have their target
        /// list opened, licensed and attached as MossList.
        /// </summary>
        [WebMethod]
        public FormTemplateResult GetDashboardDesign(string confListUrl, string confListName, string name)
        {
            try
            {
                DateTime requestStart = DateTime.Now;
                SearchSpec titleSpec = new SearchSpec()
                {
                    FieldName = "Title",
                    FieldValue = name,
                    Operator = "Equals",
                    Type = "Text",
                    IgnoreBlank = false,
                    Clause = "AND"
                };
                // IntLoad runs without view, sort or row limit and loads only the four columns
                // needed here. If several items share the Title, the first returned wins.
                ListItemCollectionResult res = IntLoad(confListUrl, confListName, new SearchSpec[] { titleSpec }, new string[] { "ID", "Metadata", "ListUrl", "ListName" }, "", "", false, 0, false);
                if (!string.IsNullOrEmpty(res.ErrorMessage))
                {
                    return new FormTemplateResult()
                    {
                        ErrorMessage = res.ErrorMessage,
                        Template = null
                    };
                }
                else if (res.ListItems == null || res.ListItems.Length == 0)
                {
                    return new FormTemplateResult()
                    {
                        ErrorMessage = "No Customizations found for provided name : " + name,
                        Template = null
                    };
                }

                TimeSpan elapsed = DateTime.Now - requestStart;
                Utils.Debug("TIME_SPAN for GetDashboardDesign (" + name + ") : " + elapsed.ToString());

                FormTemplate template = new FormTemplate()
                {
                    CustomizationId = res.ListItems[0].GetValue("ID")
                };
                template.Deserialize(res.ListItems[0].GetValue("Metadata"));

                // Set Current User
                template.CurrentUser = Utils.GetCurrentUser(confListUrl, confListName);

                LicenseInfo licInfo = new LicenseInfo()
                {
                    ExpirationDate = DateTime.Now.AddYears(100),
                    IsTrial = false,
                    ValidationError = ""
                };

                // A non-empty Culture skips the list lookup, so such templates are returned with
                // MossList as Deserialize left it and with the default license values.
                if (string.IsNullOrEmpty(template.Culture))
                {
                    string listUrl = res.ListItems[0].GetValue("ListUrl");
                    string listName = res.ListItems[0].GetValue("ListName");
                    // ListUrl and ListName fall back together: if either is empty, both come from
                    // the configuration list.
                    if (string.IsNullOrEmpty(listUrl) || string.IsNullOrEmpty(listName))
                    {
                        listUrl = confListUrl;
                        listName = confListName;
                    }
                    using (SPSite thisSite = new SPSite(listUrl))
                    {
                        using (SPWeb thisWeb = thisSite.OpenWeb())
                        {
                            SPList thisList = Utils.GetList(thisWeb, listName);
                            // Only this branch calls Utils.ValidateLicense, passing the opened web
                            // and the list name.
                            licInfo = Utils.ValidateLicense("PowerWebForms", null, thisWeb, listName);
                            // MossList is built from the opened list and the URL it was resolved
                            // from.
                            template.MossList = new List(thisList, listUrl);
                        }
                    }
                }
                return new FormTemplateResult()
                {
                    ErrorMessage = "",
                    Template = template,
                    LicenseIsTrial = licInfo.IsTrial,
                    LicenseExpires = licInfo.ExpirationDate
                };
            }
            catch (Exception ex)
            {
                Utils.Debug("ERROR : GetDashboardDesign Name = " + name + " Error = " + ex.Message);
                return new FormTemplateResult()
                {
                    ErrorMessage = ex.Message,
                    Template = null
                };
            }
        }

        #endregion
    }
}
