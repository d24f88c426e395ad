/*
 * Describes one filter condition on a SharePoint list field and renders it as a CAML fragment.
 * GetFieldXmlSpec uses FieldName, FieldValue, Operator and Type to fill a placeholder inside the
 * operator's element with a FieldRef and a Value, with special handling for lookup, date-time and
 * In conditions. GetInQuery handles In conditions whose value list is long or cannot use In. It
 * splits them into chunks or into Equals conditions joined by Or, rendering each through a Clone
 * sent back to GetFieldXmlSpec. Clause and the parenthesis flags are not rendered here; they tell
 * QueryTreeFactory how this spec joins the next one.
 */
using System;

using System.Collections.Generic;
using Microsoft.SharePoint.Administration;

using Microsoft.SharePoint;
using Microsoft.SharePoint.Taxonomy;
using System.Xml.Serialization;
using Microsoft.SharePoint.Utilities;
using System.Web.Script.Serialization;

using System.Linq;
namespace BELRELIO.PowerWebForms
{
    public class SearchSpec
    {
        /// <summary>
        /// GetInQuery uses this to look up the field's definition. Both attributes keep it out of
        /// JSON and XML serialization.
        /// </summary>
        [ScriptIgnore]
        [XmlIgnore]
        public SPList List;
        [XmlIgnore]
        [ScriptIgnore]
        public List<SearchSpec> SecondarySpecs=new List<SearchSpec>();
        /// <summary>
        /// Joined data which may be used for some Joined lookup fields.
        /// The data is Dictionary. &lt;String, List&lt;ListItemValue&gt;
        /// String - The key for Joined Data. e.g. JoinColumns
        /// ListItemValue - List item of [FieldName, Value]. e.g. [Name, Alex], [Age, 25]
        /// </summary>
        private Dictionary<string, List<ListItemValue>> _JoinedData;
        /// <summary>
        /// Created empty on first read, so the getter never returns null, even after the setter
        /// assigns null.
        /// </summary>
        [ScriptIgnore]
        [XmlIgnore]
        public Dictionary<string, List<ListItemValue>> JoinedData
        {
            get { 
                if(_JoinedData == null)
                {
                    _JoinedData = new Dictionary<string, List<ListItemValue>>();
                }

                return _JoinedData;
            }
            set { _JoinedData = value; }
        }

        /// <summary>
        /// Grouping marks read by QueryTreeFactory. One spec may both open and close a group, and
        /// Clone does not copy them.
        /// </summary>
        public bool LeftParenthesis = false;
        public bool RightParenthesis = false;

        private string _FieldName;
        private string _FieldValue;
        private bool _IgnoreBlank;

        /// <summary>
        /// Appends a name/value pair under fieldKey, creating that key's list on first use.
        /// Repeated names under one key are kept as separate entries.
        /// </summary>
        public void AddJoinedData(string fieldKey, string dataFieldName, string dataFieldValue)
        {
            List<ListItemValue> currValues = null;
            if (JoinedData.ContainsKey(fieldKey))
            {
                currValues = JoinedData[fieldKey];
            }
            else
            {
                currValues = new List<ListItemValue>();
                JoinedData.Add(fieldKey, currValues);
            }

            currValues.Add(new ListItemValue {Name = dataFieldName, Value = dataFieldValue });
        }


        public string FieldName
        {
            get { return _FieldName; }
            set { _FieldName = value; }
        }
        public string FieldValue
        {
            get { return _FieldValue; }
            set { _FieldValue = value; }
        }

        private string _Operator = "Equals";
        public string Operator
        {
            get { return _Operator; }
            set { _Operator = value; }
        }

        private string _Type = "Text";
        public string Type
        {
            get { return _Type; }
            set { _Type = value; }
        }

        /// <summary>
        /// Default operator joining this spec to the next in QueryTreeFactory, where any value
        /// other than the exact string AND renders as Or.
        /// </summary>
        private string _Clause = "AND";
        public string Clause
        {
            get { return _Clause; }
            set { _Clause = value; }
        }

        public bool IgnoreBlank
        {
            get { return _IgnoreBlank; }
            set { _IgnoreBlank = value; }
        }

        /// <summary>
        /// The largest number of values placed into one In element; GetInQuery treats zero or less
        /// as 100.
        /// </summary>
        public int MaxCountForInOperator { get; set; }

        /// <summary>
        /// Repeats the field defaults and sets the In chunk size to 100.
        /// </summary>
        public SearchSpec()
        {
            Type = "Text";
            Operator = "Equals";
            MaxCountForInOperator = 100;
        }


        /// <summary>
        /// Copies the settings and shares the same SPList reference. Parenthesis flags,
        /// SecondarySpecs and JoinedData are not copied, so the clone starts ungrouped with empty
        /// collections.
        /// </summary>
        public SearchSpec Clone()
        {
            SearchSpec s = new SearchSpec();

            s.MaxCountForInOperator = this.MaxCountForInOperator;
            s.FieldName = this.FieldName;
            s.FieldValue = this.FieldValue;
            s.Operator = this.Operator;
            s.Type = this.Type;
            s.Clause = this.Clause;
            s.IgnoreBlank = this.IgnoreBlank;
            s.List = this.List;

            return s;
        }

        public string DisplayString
        {
            get
            {
                // Example: FieldName Title, Operator Equals, FieldValue x and Type Text give
                // "Title Equals x (Text)".
                return FieldName + " " + Operator.ToString() + " " + FieldValue + " (" + Type + ")";
            }
        }

        #region SPFieldCollection stuff
        public string GetFieldXmlSpec()
        {


            // Returns an empty string when IgnoreBlank is set and FieldValue is null or empty, or
            // when Operator matches none of the listed names. Otherwise, the operator's element
            // wraps an @ placeholder that the branches below replace.
            string val = "";
            if (!IgnoreBlank || (IgnoreBlank && !string.IsNullOrEmpty(FieldValue)))
            {
                switch (Operator)
                {
                    case "Equals":
                        val = "<Eq>@</Eq>";
                        break;
                    case "NotEquals":
                        val = "<Neq>@</Neq>";
                        break;
                    case "GreaterOrEqual":
                        val = "<Geq>@</Geq>";
                        break;
                    case "Greater":
                        val = "<Gt>@</Gt>";
                        break;
                    case "LessOrEqual":
                        val = "<Leq>@</Leq>";
                        break;
                    case "Less":
                        val = "<Lt>@</Lt>";
                        break;
                    case "IsNull":
                        val = "<IsNull>@</IsNull>";
                        break;
                    case "IsNotNull":
                        val = "<IsNotNull>@</IsNotNull>";
                        break;
                    case "BeginsWith":
                        val = "<BeginsWith>@</BeginsWith>";
                        break;
                    case "Contains":
                        val = "<Contains>@</Contains>";
                        break;
                    case "In":
                        val = "<In>@</In>";
                        break;
                    case "DateRangesOverlap":
                        val = "<DateRangesOverlap>@</DateRangesOverlap>";
                        break;

                }

                if (Operator == "In")
                {
                    string values = "";
                    if (!string.IsNullOrEmpty(FieldValue))
                    {
                        // Values are comma-separated and empty entries are dropped, so "1,,2"
                        // yields two Value elements.
                        string[] valArr = FieldValue.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                        for (int i = 0; i < valArr.Length; i++)
                        {
                            string itemType = Type ?? "";
                            // For lookup fields, a numeric entry is typed Integer so it matches
                            // the item ID; other entries keep the Type text as given.
                            if (itemType.ToLower(Utils.CI_US) == "lookup")
                            {
                                int intTry = 0;
                                if (Int32.TryParse(valArr[i], out intTry))
                                {
                                    itemType = "Integer";
                                }
                            }
                            values += "<Value Type='" + Utils.ClearXml(itemType) + "'>" + Utils.ClearXml(valArr[i]) + "</Value>";
                        }
                        if (Type.ToLower(Utils.CI_US) == "lookup")
                        {
                            // LookupId='TRUE' makes the comparison use lookup IDs rather than
                            // display text.
                            val = val.Replace("@", "<FieldRef Name='" + Utils.ClearXml(FieldName) + "' LookupId='TRUE' />" + "<Values>" + values + "</Values>");
                        }
                        else
                        {
                            val = val.Replace("@", "<FieldRef Name='" + Utils.ClearXml(FieldName) + "' />" + "<Values>" + values + "</Values>");
                        }
                    }

                }
                else if (!string.IsNullOrEmpty(Type) && Type.ToLower(Utils.CI_US) == "lookup")
                {
                    // IsNull and IsNotNull take no Value element. Every other operator compares
                    // against FieldValue, using the raw Type as the Value type.
                    val = val.Replace("@", "<FieldRef Name='" + Utils.ClearXml(FieldName) + "' LookupId='TRUE' />" + ((Operator == "IsNull" || Operator == "IsNotNull") ? "" : "<Value Type='" + Utils.ClearXml(Type) + "'>" + Utils.ClearXml(FieldValue) + "</Value>"));
                }
                else
                {
                    string dateFilter = "";
                    if (!string.IsNullOrEmpty(Type) && Type.ToLower(Utils.CI_US) == "datetime")
                    {
                        string dat = Utils.ClearXml(FieldValue);
                        // Only a value containing a colon is treated as having a time. It adds
                        // IncludeTimeValue='TRUE' and, if it parses, is rewritten as
                        // yyyy-MM-ddTHH:mm:ss. The result is stored back into FieldValue, so this
                        // call changes the spec. A value without a colon is sent as written,
                        // without IncludeTimeValue.
                        if (dat.Contains(":"))
                        {
                            dateFilter = " IncludeTimeValue='TRUE' ";
                            DateTime dateTime = DateTime.Now;
                            // If parsing fails, the text already passed through Utils.ClearXml is
                            // kept unchanged.
                            if (DateTime.TryParse(dat, out dateTime))
                            {
                                dat = dateTime.ToString("yyyy-MM-ddTHH:mm:ss");
                            }
                            FieldValue = dat;
                        }
                    }

                    if (Operator == "IsNull" || Operator == "IsNotNull")
                    {
                        val = val.Replace("@", "<FieldRef Name='" + Utils.ClearXml(FieldName) + "' />"); ;
                    }
                    else
                    {
                        val = val.Replace("@", "<FieldRef Name='" + Utils.ClearXml(FieldName) + "' />" + "<Value Type='" + Utils.ClearXml(Type) + "' " + dateFilter + ">" + Utils.ClearXml(FieldValue) + "</Value>");
                    }
                }


            }
            return val;
        }

        internal string GetInQuery()
        {
            // Falls back to GetFieldXmlSpec when there are no values, or when a single In element
            // is allowed and holds fewer than MaxCountForInOperator values.
            string query = "";
            if (string.IsNullOrEmpty(FieldValue))
            {
                return GetFieldXmlSpec();
            }
            else
            {
                string[] lstIn = FieldValue.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                //Add support for lookup with multiple values.
                bool isLookupMultiple = false;

                // Finds the field by internal name in the attached list. Without a List, the field
                // is treated as not being a multi-value lookup.
                if (this.List != null)
                {
                    foreach (SPField field in this.List.Fields)
                    {
                        if (field.InternalName == this.FieldName)
                        {
                            if (field is SPFieldLookup)
                            {
                                if ((field as SPFieldLookup).AllowMultipleValues)
                                {
                                    isLookupMultiple = true;
                                }
                            }
                            break;
                        }
                    }
                }

                int intMaxCountForInOperator = this.MaxCountForInOperator;
                if (intMaxCountForInOperator <= 0)
                {
                    intMaxCountForInOperator = 100;
                }

                bool bUseOrForIn = false;
                // A farm whose build major version is below 14 always uses Or-joined Equals
                // conditions instead of In.
                bool isSharepoint2010 = SPFarm.Local.BuildVersion.Major < 14;
                if(isSharepoint2010)
                {
                    bUseOrForIn = true;
                }
                else
                {
                    //A lookup with multiple values cannot use the In operator; otherwise the query has a syntax error.
                    if (isLookupMultiple)
                    {
                        bUseOrForIn = true;
                    }
                }

                Utils.Debug("'IN' query Max Parameter Count: " + intMaxCountForInOperator);

                // In this case a single In element suffices. A count equal to the limit falls
                // through to chunking and ends up as one chunk.
                if (!bUseOrForIn)
                {
                    if (lstIn.Length < intMaxCountForInOperator)
                    {
                        return GetFieldXmlSpec();
                    }
                }

                //When the number of values in the "In" operator reaches the maximum count,
                //the filter is broken like A In (1,...,500) Or A In (501,...,1000),
                //or A = 1 Or A = 2 ....
                List<string> lstIns = new List<string>();
                // i and subEnd bound the current chunk, and nTotalCount counts the values placed,
                // ending the loop when all are used. Example with 250 values and a limit of 100:
                // the chunks cover 0-99, 100-199 and 200-249, with subEnd capped at 250.
                int i = 0;
                int subEnd = intMaxCountForInOperator;
                if (lstIn.Length < intMaxCountForInOperator)
                {
                    subEnd = lstIn.Length;
                }
                int nTotalCount = 0;
                while (nTotalCount < lstIn.Length)
                {
                    if (!bUseOrForIn)
                    {
                        string thisfilter = "";
                        // Each chunk becomes its own In condition on a clone, which keeps Type, so
                        // lookup chunks still carry LookupId.
                        SearchSpec newSpec = this.Clone();
                        newSpec.FieldValue = "";
                        for (int j = i; j < subEnd; j++)
                        {
                            if (j > i)
                            {
                                newSpec.FieldValue += ",";
                            }
                            newSpec.FieldValue += lstIn[j];
                            nTotalCount++;
                        }
                        thisfilter = newSpec.GetFieldXmlSpec();

                        lstIns.Add(thisfilter);
                    }
                    else
                    {
                        string thisfilter = "";
                        // Each value becomes an Equals condition, and these nest left-deep: values
                        // 1, 2, 3 give Or(Or(Eq 1, Eq 2), Eq 3).
                        for (int k = i; k < subEnd; k++)
                        {
                            SearchSpec newSpec = this.Clone();
                            newSpec.FieldValue = lstIn[k];
                            newSpec.Operator = "Equals";
                            newSpec.Clause = "OR";
                            if (thisfilter == "")
                            {
                                thisfilter = newSpec.GetFieldXmlSpec();
                            }
                            else
                            {
                                thisfilter = "<Or>" + thisfilter + newSpec.GetFieldXmlSpec() + "</Or>";
                            }
                            nTotalCount++;
                        }

                        if (thisfilter != "")
                        {
                            lstIns.Add(thisfilter);
                        }
                    }
                    i=i + intMaxCountForInOperator;
                    subEnd=subEnd + intMaxCountForInOperator;
                    if(subEnd> lstIn.Length) subEnd=lstIn.Length;
                    
                }

                // Chunks are joined from the last one backwards: three chunks c1, c2, c3 give
                // Or(Or(c3, c2), c1).
                query = lstIns[lstIns.Count - 1];
                for (int j = lstIns.Count - 2; j >= 0; j--)
                {
                    query = "<Or>" + query + lstIns[j] + "</Or>";
                }
            }

            return query;
        }
        #endregion
    }
}
