/*
 * Exposes script-callable web methods that run a named SQL query or stored procedure against an
 * OLE DB source and return its rows as list items. The query definition is an XML document in the
 * QueryXML field of a SharePoint list item whose Title matches the query name. The three public
 * web methods all lead to IntLoadAggregatedQuery, which reads that XML, builds a SqlQuery and
 * passes it to GetDataTable. GetDataTable binds caller values, can wrap the SQL in a SUM/GROUP BY,
 * and fills a DataTable that DataTableToListItems turns into string-valued items. Failures come
 * back as ErrorMessage on the result, not as exceptions.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Linq;
using System.Web.Services;
using System.Xml.Linq;
using System.Data;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using System.Threading;
using System.Globalization;
using System.Data.OleDb;
using System.Configuration;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Web services for SQL queries
    /// </summary>
    [WebService(Namespace = "http://powerforms.example/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.ComponentModel.ToolboxItem(false)]
    [System.Web.Script.Services.ScriptService]
    public class SQLServices : System.Web.Services.WebService
    {
        /// <summary>
        /// Load a Query from Queries List by its name
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadQueryByName(string queryListUrl, string queryListIdOrName, string queryName)
        {
            // Passing null parameters means every declared query parameter is later bound with a
            // null value in GetDataTable.
            return LoadQuery(queryListUrl, queryListIdOrName, queryName, null);
        }

        /// <summary>
        /// Load Query from Queries List Url
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadQuery(string queryListUrl, string queryListIdOrName, string queryName, ListItemValue[] parameters)
        {
            // Nothing to group
            return LoadAggregatedQuery(queryListUrl, queryListIdOrName, queryName, parameters, null, null);
        }

        /// <summary>
        /// Load Query from Queries List Url And Aggregate It
        /// </summary>
        [WebMethod]
        public ListItemCollectionResult LoadAggregatedQuery(string queryListUrl,string queryListIdOrName,string queryName,ListItemValue[] parameters,string[] GroupByFields,string[] SummaryFields)
        {
            // The caller turns compression on with a request header rather than an argument, so
            // one signature serves both modes; only the exact value "1" enables it.
            bool AllowCompress = (System.Web.HttpContext.Current.Request.Headers["pfcompress"] == "1");
            return IntLoadAggregatedQuery(queryListUrl, queryListIdOrName, queryName, parameters, GroupByFields, SummaryFields, AllowCompress);
        }
        
        #region Internal Query Load Function

        /// <summary>
        /// Set from the root Type attribute: "sql" (any case) selects SQL, "sp" selects
        /// StoredProcedure, and any other value or a missing attribute leaves SQL.
        /// </summary>
        private enum QueryTypes { SQL, StoredProcedure }


        // SQL query classes
        private class SqlQuery
        {
            public QueryTypes QueryType;
            /// <summary>
            /// Holds either the literal connection string from the XML or, when that starts with
            /// "{PB_", the value returned by Utils.ExtractPropertyBagItem.
            /// </summary>
            public string ConnectionString;
            public string SQL;
            /// <summary>
            /// Order matters: GetDataTable adds OLE DB parameters in this list's order, and OLE DB
            /// binds them to placeholders by position, not by name.
            /// </summary>
            public List<SqlParameter> Parameters = new List<SqlParameter>();
        }

        // SQL Parameter class
        private class SqlParameter
        {
            public string Name = "";
            /// <summary>
            /// Copied from the Parameter element's Type attribute; the comparisons below are
            /// case-sensitive, so "number" falls back to text.
            /// </summary>
            public string Type = "Text";

            /// <summary>
            /// Maps "Text" to VarWChar, "Number" to Numeric and "DateTime" to Date; any other
            /// string is treated as VarWChar.
            /// </summary>
            public OleDbType GetParameterType()
            {
                if (Type == "Text")
                {
                    return OleDbType.VarWChar;
                }
                else if (Type == "Number")
                {
                    return OleDbType.Numeric;
                }
                else if (Type == "DateTime")
                {
                    return OleDbType.Date;
                }

                return OleDbType.VarWChar;
            }

            public object ConvertValue(string value)
            {
                // Null or empty input becomes DBNull for every type, so an empty text value
                // reaches the database as SQL NULL, not as an empty string.
                if (string.IsNullOrEmpty(value))
                {
                    return System.DBNull.Value;
                }

                OleDbType mytype = GetParameterType();

                if (mytype == OleDbType.Numeric)
                {
                    decimal val;
                    // Parsed with Utils.CI_US and NumberStyles.Any; a value that fails to parse is
                    // sent as NULL instead of raising an error, and the same holds for dates
                    // below.
                    if (Decimal.TryParse(value, System.Globalization.NumberStyles.Any, Utils.CI_US, out val)) {
                        return val;
                    }
                    return System.DBNull.Value;
                }
                else if (mytype == OleDbType.Date)
                {
                    System.DateTime val;
                    if (DateTime.TryParse(value, Utils.CI_US, System.Globalization.DateTimeStyles.None, out val))
                    {
                        return val;
                    }
                    return System.DBNull.Value;
                }
                // Text and unrecognised types pass the original string through unchanged.
                return value;
            }
        }

        #endregion


        /// <summary>
        /// Load SQL Aggregated Query from SQL Server Connection
        /// </summary>
        public ListItemCollectionResult IntLoadAggregatedQuery(string queryListUrl, string queryListIdOrName, string queryName, ListItemValue[] parameters, string[] GroupByFields, string[] SummaryFields, bool compress)
        {
            Utils.Debug("###### SQL : LoadAggregated " + queryName + " #######");
            ListItemCollectionResult result = new ListItemCollectionResult();
            string sql = "";
            // Everything below, including XML parse errors, a bad CommandTimeout and database
            // errors, is caught and reported through ErrorMessage.
            try
            {
                // LOAD SQL QUERY DATA
                string xml = "";
                // The query definition lookup always runs with elevated privileges, whatever the
                // Elevated attribute says; that attribute only governs execution further down.
                SPSecurity.RunWithElevatedPrivileges(delegate ()
                {
                    xml = GetQuery(queryListUrl, queryListIdOrName, queryName);
                });

                // An empty string (no matching item, a lookup error or an empty QueryXML) returns
                // a result with no items and no error message.
                if (!string.IsNullOrEmpty(xml))
                {
                    QueryTypes type = QueryTypes.SQL;
                    XElement root = XElement.Parse(xml);
                    // Query Type 
                    if (root.Attribute("Type") != null)
                    {
                        string type_str = root.Attribute("Type").Value;
                        if (type_str.ToLower(Utils.CI_US) == "sql")
                        {
                            type = QueryTypes.SQL;
                        }
                        else if (type_str.ToLower(Utils.CI_US) == "sp")
                        {
                            type = QueryTypes.StoredProcedure;
                        }
                    }

                    // Elevated Execution
                    bool elevated = false;
                    if (root.Attribute("Elevated") != null)
                    {
                        // Only the value "true" (any case) turns on elevated execution.
                        elevated = (root.Attribute("Elevated").Value.ToLower(Utils.CI_US) == "true");
                    }
                    bool allowelevated = true;
                    // With PWF_DisableElevatedSQL set to "1", a query marked Elevated fails with
                    // an error instead of running unelevated.
                    if (ConfigurationManager.AppSettings["PWF_DisableElevatedSQL"] == "1")
                    {
                        allowelevated = false;
                    }
                    if (elevated && !allowelevated)
                    {
                        throw new Exception("Elevated execution of SQL Queries is disabled in this Web Application.");
                    }

                    // SQL Query
                    if (root.Element("SQL") != null)
                    {
                        sql = root.Element("SQL").Value;
                    }

                    // Disable DELETE
                    bool allowdelete = true;
                    if (ConfigurationManager.AppSettings["PWF_DisableDeleteSQL"] == "1")
                    {
                        allowdelete = false;
                    }
                    if (!allowdelete)
                    {
                        // The check is a substring test on the uppercased text, so DELETE anywhere
                        // in the SQL rejects the query.
                        if ((sql ?? "").ToUpper().Contains("DELETE"))
                        {
                            throw new Exception("Usage of DELETE SQL scripts is disabled in this Web Application.");
                        }
                    }

                    // SQL Connection String
                    string connectionString = "";
                    if (root.Element("ConnectionString") != null)
                    {
                        connectionString = root.Element("ConnectionString").Value;
                    }
                    // A value beginning with "{PB_" (any case) is not used as a connection string
                    // itself but handed to Utils.ExtractPropertyBagItem for resolution.
                    if (connectionString.ToUpper(Utils.CI_US).StartsWith("{PB_"))
                    {
                        connectionString = Utils.ExtractPropertyBagItem(connectionString);
                    }

                    // Command Timeout
                    int commandTimeout = 30;
                    if (root.Attribute("CommandTimeout") != null)
                    {
                        // Without the attribute the 30-second default applies; a non-numeric value
                        // throws here and ends up in the result's ErrorMessage.
                        commandTimeout = Int32.Parse(root.Attribute("CommandTimeout").Value);
                    }

                    // Load Params
                    List<SqlParameter> sqlparams = new List<SqlParameter>();
                    if (root.Element("Parameters") != null)
                    {
                        // Only Parameter children directly under Parameters are read; a missing
                        // Name leaves an empty name, which GetDataTable can only match to a caller
                        // value named "".
                        foreach (XElement p in root.Element("Parameters").Elements("Parameter"))
                        {
                            SqlParameter sqlp = new SqlParameter();
                            sqlp.Name = "";
                            if (p.Attribute("Name") != null)
                            {
                                sqlp.Name = p.Attribute("Name").Value;
                            }
                            if (p.Attribute("Type") != null)
                            {
                                sqlp.Type = p.Attribute("Type").Value;
                            }
                            sqlparams.Add(sqlp);
                        }
                    }

                    // EXECUTE SQL AND LOAD RESULT
                    if (!string.IsNullOrEmpty(sql) && !string.IsNullOrEmpty(connectionString))
                    {

                        // Only reached when both SQL and connection string are non-empty;
                        // otherwise the result comes back empty without an error.
                        if (elevated)
                        {
                            Utils.Debug("LoadAggregatedQuery. Query=" + queryName + " Running with Elevated Privileges");
                            // The delegate writes into the captured result object, so both
                            // branches leave their rows in the same instance returned at the end.
                            SPSecurity.RunWithElevatedPrivileges(delegate ()
                            {
                                // start anonymous method

                                SqlQuery query = new SqlQuery();
                                query.QueryType = type;
                                query.ConnectionString = connectionString;
                                query.SQL = sql;
                                query.Parameters = sqlparams;
                                DataTable dataresult = GetDataTable(query, parameters, GroupByFields, SummaryFields, commandTimeout);

                                if (compress)
                                {
                                    // A compressed result carries the items in CompressedResult
                                    // and leaves ListItems unset.
                                    result.Compressed = new CompressedResult(DataTableToListItems(dataresult));
                                }
                                else
                                {
                                    result.ListItems = DataTableToListItems(dataresult);
                                }

                            }); // end anonymous method
                        }
                        else
                        {
                            Utils.Debug("LoadAggregatedQuery. Query=" + queryName + " Running (NO Elevated Privileges)");
                            SqlQuery query = new SqlQuery();
                            query.QueryType = type;
                            query.ConnectionString = connectionString;
                            query.SQL = sql;
                            query.Parameters = sqlparams;
                            DataTable tbl = GetDataTable(query, parameters, GroupByFields, SummaryFields, commandTimeout);
                            if (compress)
                            {
                                result.Compressed = new CompressedResult(DataTableToListItems(tbl));
                            }
                            else
                            {
                                result.ListItems = DataTableToListItems(tbl);
                            }
                        }
                    }
                    
                }
            }
            catch (Exception ex)
            {
                Utils.Error("SqlServices.Load: " + ex.Message + ", SQL=" + sql);
                result.ErrorMessage = ex.Message;
                // ListItems is cleared on error, so callers must check ErrorMessage before reading
                // items.
                result.ListItems = null;

            }
            return result;
        }


        /// <summary>
        /// Searches the given list for items whose Title equals queryName and returns the first
        /// one's QueryXML field; any lookup error is logged and reported as an empty string, which
        /// the caller treats as no query.
        /// </summary>
        private string GetQuery(string queryListUrl, string queryListIdOrName, string queryName)
        {
            try
            {
                DataServices ds = new DataServices();
                List<SearchSpec> searches = new List<SearchSpec>();
                searches.Add(new SearchSpec() { FieldName = "Title", FieldValue = queryName, Operator = "Equals", Type = "Text" });
                ListItemCollectionResult result = ds.IntLoad(queryListUrl, queryListIdOrName, searches.ToArray(), null, string.Empty, string.Empty, true, 0, false);
                // When several items share the title, only the first one returned is used.
                if (string.IsNullOrEmpty(result.ErrorMessage) && result.ListItems.Length > 0)
                {
                    return result.ListItems[0].GetValue("QueryXML");
                }

                return "";
            }
            catch (Exception ex)
            {
                Utils.Error("GetQuery : " + ex.Message);
                return "";
            }
        }

        /// <summary>
        /// Converts each row to a ListItem keyed by column name with every value as a string:
        /// DBNull becomes "", DateTime uses yyyy-MM-dd HH:mm:ss and other values use ToString.
        /// </summary>
        private ListItem[] DataTableToListItems(DataTable table)
        {
            CultureInfo lastci = Thread.CurrentThread.CurrentCulture;
            // Forcing en-US fixes the number format of ToString, e.g. a decimal 1234.5 stays
            // "1234.5" on a server whose own culture would write "1234,5".
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            List<ListItem> result = new List<ListItem>();
            try
            {
                if (table != null)
                {
                    foreach (DataRow row in table.Rows)
                    {
                        ListItem newitem = new ListItem();
                        // The item is added before its columns are filled, so if a conversion
                        // throws, the partly filled item is still returned along with the earlier
                        // rows.
                        result.Add(newitem);
                        foreach (DataColumn col in table.Columns)
                        {
                            var val = row[col];
                            string strval = "";
                            if (val != System.DBNull.Value)
                            {
                                if (val is DateTime)
                                {
                                    DateTime dt = (DateTime)val;
                                    strval = dt.ToString("yyyy-MM-dd HH:mm:ss");
                                }
                                else
                                {
                                    strval = val.ToString();
                                }
                            }
                            newitem.SetValue(col.ColumnName, strval);
                        }
                    }                    
                }
            }
            catch (Exception ex)
            {
                Utils.Error("SqlServices.DataTableToListItems: " + ex.Message);
            }
            // Placed after the catch so the thread's culture is reset whether or not the
            // conversion failed.
            Thread.CurrentThread.CurrentCulture = lastci;
            return result.ToArray();
        }

        /// <summary>
        /// Opens the connection, binds declared parameters, substitutes caller values into the SQL
        /// text, optionally wraps the SQL for aggregation, then fills and returns a DataTable.
        /// </summary>
        private DataTable GetDataTable(SqlQuery query, ListItemValue[] parameters, string[] GroupByFields, string[] SummaryFields, int commandTimeout)
        {
            // Create Connection, Command, net parameters
            OleDbConnection conn = new OleDbConnection(query.ConnectionString);
            conn.Open();
            // The command starts with the unmodified SQL; its CommandText is reassigned just
            // before execution, once substitution and aggregation have changed query.SQL.
            OleDbCommand command = new OleDbCommand(query.SQL, conn);
            command.CommandTimeout = commandTimeout;

            // SQL Type
            if (query.QueryType == QueryTypes.StoredProcedure)
            {
                command.CommandType = CommandType.StoredProcedure;
            }

            // Add Query Parameters
            if (query.Parameters != null && query.Parameters.Count > 0)
            {             
                foreach (SqlParameter queryParameter in query.Parameters)
                {
                    // The name is stored on the parameter, but OLE DB matches the placeholders in
                    // the SQL by position.
                    OleDbParameter mySqlParam = new OleDbParameter(queryParameter.Name, queryParameter.GetParameterType());

                    string paramvalue = "";

                    ListItemValue pitem = null;
                    if (parameters != null)
                    {
                        // Caller values are matched to declared parameters by exact,
                        // case-sensitive name; if names repeat, the first match wins.
                        pitem = parameters.FirstOrDefault((a) => a.Name == queryParameter.Name);
                    }
                    if (pitem != null)
                    {
                        paramvalue = pitem.Value;
                        mySqlParam.Value = queryParameter.ConvertValue(paramvalue);
                    }
                    else
                    {
                        // A declared parameter with no matching caller value is added with a null
                        // Value.
                        mySqlParam.Value = null;
                    }
                    Utils.Debug("Adding parameter " + queryParameter.Name + ", Value = " + (mySqlParam.Value == null ? "NULL" : mySqlParam.Value.ToString()));

                    command.Parameters.Add(mySqlParam);
                }
            }

            // Apply params name
            if (parameters != null)
            {
                foreach (ListItemValue v in parameters)
                {
                    string pn = "{" + v.Name + "}";
                    int pp = query.SQL.IndexOf(pn);
                    if (pp >= 0)
                    {
                        // replace the parameter directly into SQL, quotes escaped
                        query.SQL = query.SQL.Replace(pn, (v.Value ?? "").Replace("'", "''"));
                    }
                }
            }

            // Add GROUP BY & SUMMARY if specified
            if ((SummaryFields != null) && (SummaryFields.Length > 0))
            {
                // Aggregation only happens when summary fields are given; GroupByFields without
                // SummaryFields are ignored. Example: SummaryFields ["Amount"] and GroupByFields
                // ["Region"] produce SELECT SUM([Amount]) AS [Amount], [Region] FROM (original)
                // AG_RES GROUP BY [Region]; with no group fields the outer query returns a single
                // row of totals.
                string sql = query.SQL;
                //Prepare SUM fields
                string fdsum = "";
                for (var i = 0; i < SummaryFields.Length; i++)
                {
                    if (fdsum != "") {
                        fdsum += ", ";
                    }
                    // Closing brackets are doubled so a name containing "]" stays inside its
                    // bracketed identifier, e.g. a]b becomes [a]]b]; a null entry becomes the
                    // empty name [].
                    string sumField = (SummaryFields[i] ?? "").Replace("]", "]]");
                    fdsum += "SUM([" + sumField + "]) AS [" + sumField + "]";
                }
                //Prepare GROUP BY fields
                string fdgroup = "";
                for (var i = 0; GroupByFields != null && i < GroupByFields.Length; i++)
                {
                    string groupField = (GroupByFields[i] ?? "").Replace("]", "]]");
                    if (fdgroup != "")
                    {
                        fdgroup += ", ";
                    }
                    fdgroup += "[" + groupField + "]";
                    if (fdsum != "")
                    {
                        fdsum += ", ";
                    }
                    // Group fields are appended to the select list after all the sums, so grouped
                    // columns come last in each row.
                    fdsum += "[" + groupField + "]";
                }
                if (fdgroup != "")
                {
                    fdgroup = " GROUP BY " + fdgroup;
                }
                //final SQL
                sql = "SELECT " + fdsum + " FROM (" + sql + ") AG_RES" + fdgroup;

                // This rewritten text is what gets assigned to CommandText before execution, so
                // the wrapped query replaces the original.
                query.SQL = sql;
            }

            //Execute & Load results
            command.CommandText = query.SQL;
            Utils.Debug("Final SQL = " + query.SQL);

            OleDbDataAdapter dataAdapter = new OleDbDataAdapter();
            dataAdapter.SelectCommand = command;
            DataTable result = new DataTable();
            // Fill runs the command on the already open connection and loads every returned row;
            // an exception here propagates to the catch in IntLoadAggregatedQuery.
            dataAdapter.Fill(result);
            Utils.Debug("Query returned " + result.Rows.Count + " rows");

            //Release ressources
            dataAdapter.Dispose();
            conn.Close();
            conn.Dispose();
            return result;
        }
    }
}
