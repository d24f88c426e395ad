/*
 * Holds a named SQL query cached for a form, with the site URL and list ID it belongs to and its
 * parameters; SQLQueryParameter is the parameter record. The parameter list is created on first
 * read. It can be flattened to a '|'-separated string of Name;Value pairs and rebuilt from one,
 * which Clone uses to give the copy its own list. New queries are named SQLQuery1, SQLQuery2 and
 * so on, taking the first number the given existing queries do not use.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// Class to store SQL Query Cache
    /// </summary>
    public class SQLQuery
    {
        const string _DefaultName = "SQLQuery";

        private string _Name;
        private string _Url;
        private string _ListId;
        private string _Query;
        private List<SQLQueryParameter> _Parameters;


        /// <summary>
        /// Power Web Form Name
        /// </summary>
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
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
        /// SQL Query
        /// </summary>
        public string Query
        {
            get { return _Query; }
            set { _Query = value; }
        }




        public List<SQLQueryParameter> Parameters
        {
            get
            {
                // Created on first read, so readers never get null; ParametersAsString refills
                // this same list object instead of replacing it.
                if (_Parameters == null)
                {
                    _Parameters = new List<SQLQueryParameter>();
                }
                return _Parameters;
            }
            set { _Parameters = value; }
        }



        /// <summary>
        /// Serialized Parameters including
        /// Name;Value separated by the pipe |
        /// </summary>
        public string ParametersAsString
        {
            get
            {
                var sb = new StringBuilder();

                // Each parameter is written as Name;Value, and parameters are joined by '|', so
                // a=1 and b=2 give 'a;1|b;2'. Type is not written, so it is lost in a round trip
                // or a Clone.
                for (var i = 0; i < Parameters.Count; i++)
                {
                    if (i > 0)
                    {
                        sb.Append("|");
                    }
                    sb.Append(Parameters[i].Name + ";" + Parameters[i].Value);
                }

                return sb.ToString();
            }
            set
            {
                // Empty the list first.
                Parameters.Clear();

                // Make sure we are not dealing w/ empty string.
                var input = value ?? "";

                if (!String.IsNullOrEmpty(input))
                {
                    // Split 
                    string[] criteria = input.Split("|".ToCharArray());

                    foreach (var e in criteria)
                    {
                        if (e.Trim() != "")
                        {
                            var v = e.Split(";".ToCharArray());

                            // An entry needs at least two ';'-separated fields or it is dropped.
                            // Fields past the second are ignored, and the name and value are
                            // trimmed, so 'id; 5 |x' yields only id = 5.
                            if (v.Length >= 2)
                            {
                                var name = v[0].Trim();
                                var paramValue = v[1].Trim();

                                Parameters.Add(new SQLQueryParameter
                                {
                                    Name = name,
                                    Value = paramValue
                                });
                            }
                        }
                    }
                }
            }
        }




        public SQLQuery()
        {
            Name = DefaultName(1);
        }



        public SQLQuery(IEnumerable<SQLQuery> existingItems)
        {
            var i = 1;
            if (existingItems != null)
            {
                // Counts up from 1 until no existing query has exactly the name SQLQuery plus that
                // number, compared case-sensitively; a null collection gives SQLQuery1.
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
        public SQLQuery Clone()
        {
            // Unlike ListQuery.Clone, this copies the name, so the clone and its source share one
            // name.
            var q = new SQLQuery
            {
                Name = Name,
                Url = Url,
                ListId = ListId,
                Query = Query,
                ParametersAsString = ParametersAsString
            };

            return q;
        }



        /// <summary>
        /// Default name generator
        /// </summary>
        /// <param name="index">index</param>
        /// <returns></returns>
        private static string DefaultName(int index)
        {
            return String.Format("{0}{1}", _DefaultName, index);
        }
    }




    /// <summary>
    /// One parameter of an SQLQuery; only Name and Value go into ParametersAsString.
    /// </summary>
    public class SQLQueryParameter
    {
        public string Name { get; set; }

        public string Value { get; set; }

        public string Type { get; set; }
    }
}
