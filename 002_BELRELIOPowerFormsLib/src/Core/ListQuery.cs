/*
 * Holds the settings of one cached list query: where it runs (site URL, list and view IDs), which
 * fields come back, and how they are sorted, grouped and summed, together with the search
 * criteria. Each list property is created on first read, so callers can add to it at once. Each
 * list also has an AsString property that flattens it to one string and rebuilds it from one, and
 * Clone copies through those strings. New queries are named ListQuery1, ListQuery2 and so on; the
 * constructor that takes existing queries picks the first number none of them uses.
 */
using System;
using System.Linq;
using System.Text;
using System.Collections.Generic;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// Class to store List Query Cache
    /// </summary>
    public class ListQuery
    {
        /// <summary>
        /// Stem of the generated names; DefaultName appends a number to it.
        /// </summary>
        const string _DefaultName = "ListQuery";

        private string _Name;
        private string _Entity;
        private string _Url;
        private string _ListId;
        private string _ViewId;
        private int _MaxRows;
        private string _SortField;
        /// <summary>
        /// Queries sort ascending unless told otherwise, and Clone carries the flag over.
        /// </summary>
        private Boolean _SortAscending = true;
        private bool _FieldsAsValues;
	    private List<SearchSpec> _Criteria;
	    private List<string> _Attributes;
	    private List<string> _GroupByFields;
	    private List<string> _SummaryFields;
        private List<string> _AttributeHeaders;

        /// <summary>
        /// Power Web Form Name
        /// </summary>
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }


        /// <summary>
        /// Power Web Form Entity
        /// </summary>
        public string Entity
        {
            get { return _Entity; }
            set { _Entity = value; }
        }


        /// <summary>
        /// SharePoint Site URL that contains the list
        /// </summary>
        public string Url
        {
            get { return _Url; }
            set { _Url = value; }
        }


        /// <summary>
        /// SharePoint List ID
        /// </summary>
        public string ListId
        {
            get { return _ListId; }
            set { _ListId = value; }
        }


        /// <summary>
        /// SharePoint View ID
        /// </summary>
        public string ViewId
        {
            get { return _ViewId; }
            set { _ViewId = value; }
        }


        /// <summary>
        /// Maximum amounts of rows to return with query
        /// </summary>
        public int MaxRows
        {
            get { return _MaxRows; }
            set { _MaxRows = value; }
        }



        /// <summary>
        /// Name of the field to sort by
        /// </summary>
        public string SortField
        {
            get { return _SortField; }
            set { _SortField = value; }
        }


        /// <summary>
        /// Sort direction flag
        /// </summary>
        public Boolean SortAscending
        {
            get { return _SortAscending; }
            set { _SortAscending = value; }
        }


        /// <summary>
        /// Return fields as values
        /// </summary>
        public bool FieldsAsValues
        {
            get { return _FieldsAsValues; }
            set { _FieldsAsValues = value; }
        }


        /// <summary>
        /// Collection of Search Specification objects for query criteria
        /// </summary>
        public List<SearchSpec> Criteria
        {
            get
            {
                // Created on first read, so readers never get null; assigning null is allowed and
                // only makes the next read start a fresh empty list.
                if (_Criteria == null)
                {
                    _Criteria = new List<SearchSpec>();
                }
                return _Criteria;
            }
            set { _Criteria = value; }
        }


        /// <summary>
        /// List of attributes to return
        /// </summary>
        public List<string> Attributes
        {
            get
            {
                // Created lazily like Criteria. AttributesAsString clears and refills this list
                // object rather than replacing it, so a list a caller assigned here is emptied and
                // refilled as well.
                if (_Attributes == null)
                {
                    _Attributes = new List<string>();
                }
                return _Attributes;
            }
            set { _Attributes = value; }
        }


        /// <summary>
        /// List of fields to group by
        /// </summary>
        public List<string> GroupByFields
        {
            get
            {
                // Created lazily like Criteria; GroupByFieldsAsString refills this same list
                // object.
                if (_GroupByFields == null)
                {
                    _GroupByFields = new List<string>();
                }
                return _GroupByFields;
            }
            set { _GroupByFields = value; }
        }



        /// <summary>
        /// List of fields to Sum by
        /// </summary>
        public List<string> SummaryFields
        {
            get
            {
                // Created lazily like Criteria; SummaryFieldsAsString refills this same list
                // object.
                if (_SummaryFields == null)
                {
                    _SummaryFields = new List<string>();
                }
                return _SummaryFields;
            }
            set { _SummaryFields = value; }
        }



        /// <summary>
        /// Created lazily like the other lists and filled in place by AttributeHeadersAsString.
        /// </summary>
        public List<string> AttributeHeaders
        {
            get
            {
                if (_AttributeHeaders == null)
                {
                    _AttributeHeaders = new List<string>();
                }
                return _AttributeHeaders;
            }
            set { _AttributeHeaders = value; }
        }



        /// <summary>
        /// Serialized ListQuery search specifications including
        /// FieldName;FieldValue;Operator;Type;Clause;IgnoreBlank;(;) separated by the pipe |
        /// </summary>
        public string CriteriaAsString
        {
            get
            {
                var sb = new StringBuilder();

                // Each criterion becomes eight ';'-separated fields: name, value, operator, type,
                // clause, Yes or No for IgnoreBlank, '(' or nothing, and ')' or nothing. Criteria
                // are joined by '|', with none before the first. For example, Title Equals A of
                // type Text with clause AND, no blank skipping and no parentheses gives
                // 'Title;A;Equals;Text;AND;No;;'. An empty list gives an empty string.
                for (var i = 0; i < Criteria.Count; i++)
                {
                    if (i > 0)
                    {
                        sb.Append("|");
                    }
                    sb.Append(Criteria[i].FieldName + ";" + Criteria[i].FieldValue + ";" + Criteria[i].Operator.ToString() + ";" + Criteria[i].Type + ";" + Criteria[i].Clause.ToString() + ";" + (Criteria[i].IgnoreBlank ? "Yes" : "No") + ";" + (Criteria[i].LeftParenthesis ? "(" : "") + ";" + (Criteria[i].RightParenthesis ? ")" : ""));
                }

                return sb.ToString();
            }
            // Replaces the whole list, and a null or empty string leaves Criteria empty. Each
            // '|'-separated entry is split on ';' and needs at least four fields, or it is dropped
            // without notice. Fields five to eight are optional and fall back to AND, no blank
            // skipping and no parentheses.
            set
            {
                // Empty the list first.
                Criteria.Clear();

                // Make sure we are not dealing w/ empty string.
                var input = value ?? "";

                if (!String.IsNullOrEmpty(input))
                {
                    // Split 
                    string[] criteria = input.Split("|".ToCharArray());

                    foreach (var e in criteria)
                    {
                        // Entries that are only whitespace, such as the one after a trailing '|',
                        // are skipped.
                        if (e.Trim() != "")
                        {
                            var clause = "AND";
                            bool leftParenthesis = false;
                            bool rightParenthesis = false;
                            bool ignoreBlank = false;

                            var v = e.Split(";".ToCharArray());
                            if (v.Length >= 4)
                            {
                                var field = v[0].Trim();
                                var fieldValue = v[1].Trim();
                                var anOperator = v[2].Trim();
                                var type = v[3].Trim();
                                if (v.Length > 4)
                                {
                                    // The clause field is lower-cased but not trimmed, so 'OR' and
                                    // 'Or' give OR, while any other text, including ' or' with a
                                    // leading space, gives AND.
                                    if (v[4].ToLower(Localizer.CI_US) == "or")
                                    {
                                        clause = "OR";
                                    }
                                }
                                if (v.Length > 5)
                                {
                                    // 'Yes' in any case sets IgnoreBlank; the getter writes Yes or
                                    // No, so the flag survives a round trip.
                                    ignoreBlank = (v[5].ToLower(Localizer.CI_US) == "yes");
                                }
                                if (v.Length > 6)
                                {
                                    // The parentheses must match exactly and are not trimmed; the
                                    // getter writes '(' or ')' or nothing, so its own output reads
                                    // back unchanged.
                                    leftParenthesis = (v[6] == "(");
                                }
                                if (v.Length > 7)
                                {
                                    rightParenthesis = (v[7] == ")");
                                }

                                // An empty operator falls back to Equals, so 'Title;A;;Text' reads
                                // as Title Equals A. An empty type stays empty and does not fall
                                // back to Text.
                                var son = (String.IsNullOrEmpty(anOperator) ? "Equals" : anOperator);

                                Criteria.Add(new SearchSpec
                                {
                                    FieldName = field,
                                    FieldValue = fieldValue,
                                    Operator = son,
                                    Type = type,
                                    Clause = clause,
                                    IgnoreBlank = ignoreBlank,
                                    LeftParenthesis = leftParenthesis,
                                    RightParenthesis = rightParenthesis
                                });
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Serialized ListQuery list of attributes including
        /// AttributesField1;AttributesField2
        /// </summary>
        public string AttributesAsString
        {
            // Lib.Utils does the conversion both ways. The setter empties the existing list and
            // appends what BuildStringList returns, so the same list object is kept.
            get { return Lib.Utils.BuildStringFromList(Attributes); }
            set
            {
                Attributes.Clear();
                Attributes.AddRange(Lib.Utils.BuildStringList(value));
            }
        }



        /// <summary>
        /// Serialized ListQuery list of attribute headers including
        /// AttributesField1;AttributesField2
        /// </summary>
        public string AttributeHeadersAsString
        {
            get
            {
                return Lib.Utils.BuildStringFromList(AttributeHeaders);
            }
            set
            {
                // Same Lib.Utils conversion as AttributesAsString, refilling AttributeHeaders in
                // place.
                AttributeHeaders.Clear();
                AttributeHeaders.AddRange(Lib.Utils.BuildStringList(value));
            }
        }



        /// <summary>
        /// Serialized ListQuery list of attributes including
        /// GrouByField1;GroupByField2
        /// </summary>
        public string GroupByFieldsAsString
        {
            get { return Lib.Utils.BuildStringFromList(GroupByFields); }
            set
            {
                // Same Lib.Utils conversion, refilling GroupByFields in place.
                GroupByFields.Clear();
                GroupByFields.AddRange(Lib.Utils.BuildStringList(value));
            }
        }



        /// <summary>
        /// Serialized ListQuery list of summary fields including
        /// SummaryField1;SummaryField2
        /// </summary>        
        public string SummaryFieldsAsString
        {
            get { return Lib.Utils.BuildStringFromList(SummaryFields); }
            set
            {
                // Same Lib.Utils conversion, refilling SummaryFields in place.
                SummaryFields.Clear();
                SummaryFields.AddRange(Lib.Utils.BuildStringList(value));
            }
        }



        /// <summary>
        /// Default constructor
        /// </summary>
        public ListQuery()
        {
            // With no other queries to compare against, the name is ListQuery1, which is also the
            // name every Clone ends up with.
            Name = DefaultName(1);
        }



        /// <summary>
        /// Constructor that accepts parameters
        /// </summary>
        /// <param name="existingItems">Existing Items in collection</param>
        public ListQuery(IEnumerable<ListQuery> existingItems)
        {
            var i = 1;
            if (existingItems != null)
            {
                // Counts up from 1 until no existing query has exactly that name, compared
                // case-sensitively. With ListQuery1 and ListQuery2 present the result is
                // ListQuery3; with only ListQuery2 present it is ListQuery1. A null collection
                // gives ListQuery1.
                while (existingItems.Any(x => x.Name.Equals(DefaultName(i))))
                {
                    i++;
                }
            }

            Name = DefaultName(i);
        }



        /// <summary>
        /// Clone the object
        /// </summary>        
        public ListQuery Clone()
        {
            // Copies through the string forms, so the lists in the clone are new lists. The Name
            // is not copied, so the clone keeps the default ListQuery1.
            var q = new ListQuery
            {
                Url = Url,
                ListId = ListId,
                ViewId = ViewId,
                Entity = Entity,
                SortField = SortField,
                SortAscending = SortAscending,
                CriteriaAsString = CriteriaAsString,
                AttributesAsString = AttributesAsString,
                AttributeHeadersAsString = AttributeHeadersAsString,
                SummaryFieldsAsString = SummaryFieldsAsString,
                GroupByFieldsAsString = GroupByFieldsAsString,
                FieldsAsValues = FieldsAsValues,
                MaxRows = MaxRows
            };

            // Criteria in the clone are new SearchSpec objects parsed back from the string form,
            // which does not hold MaxCountForInOperator, so each of them has the default 100.
            return q;
        }



        /// <summary>
        /// Default name generator
        /// </summary>
        /// <param name="index">index</param>
        /// <returns></returns>
        private static string DefaultName(int index)
        {
            // For example, index 3 gives 'ListQuery3'.
            return String.Format("{0}{1}", _DefaultName, index);
        }
    }
}
