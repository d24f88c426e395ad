namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// One user-defined condition on a list field, together with its grouping flags and the clause
    /// that joins it to the next condition (the client copy of the server's SearchSpec).
    /// </summary>
    public class SearchSpec
    {
        public bool LeftParenthesis { get; set; }
        public bool RightParenthesis { get; set; }

        public string FieldName { get; set; }
        public string FieldValue { get; set; }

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

        private string _Clause = "AND";
        public string Clause
        {
            get { return _Clause; }
            set { _Clause = value; }
        }

        public bool IgnoreBlank { get; set; }

        /// <summary>
        /// The largest number of values kept together in one &lt;In&gt; element on the server.
        /// </summary>
        public int MaxCountForInOperator { get; set; }

        public SearchSpec()
        {
            MaxCountForInOperator = 100;
        }

        /// <summary>
        /// A copy of every part of the condition, its parentheses included.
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
            s.LeftParenthesis = this.LeftParenthesis;
            s.RightParenthesis = this.RightParenthesis;

            return s;
        }

        /// <summary>
        /// The condition as one line with its parentheses, e.g. "(Title Equals A".
        /// </summary>
        public string ShortDisplayStringNoClause
        {
            get
            {
                return (LeftParenthesis ? "(" : "") + FieldName + " " + Operator + " " + FieldValue + (RightParenthesis ? ")" : "");
            }
        }

        /// <summary>
        /// The condition followed by the clause that joins it to the next one, e.g. "Title Equals A AND".
        /// </summary>
        public string ShortDisplayString
        {
            get
            {
                return ShortDisplayStringNoClause + " " + Clause;
            }
        }
    }
}
