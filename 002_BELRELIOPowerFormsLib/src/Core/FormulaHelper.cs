using System;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// Power Web Form Formula Parser (the client copy of the server's FormulaHelper)
    /// </summary>
    public class FormulaHelper
    {
        /// <summary>
        /// Is the formula contains special token for search (quotes around and so on)?
        /// </summary>
        /// <param name="formula">Parsed Formula</param>
        /// <param name="parameter">Search Parameter</param>
        /// <returns>Result</returns>
        public static bool FormulaContainsParameter(string formula, string parameter)
        {
            if (String.IsNullOrEmpty(formula))
            {
                return false;
            }
            // Five spellings count as a reference: "P", {p:P}, {P}, {value:P} and {name:P}.
            // Matching is ordinal and case-sensitive.
            var case1 = "\"" + parameter + "\"";
            var case2 = "{p:" + parameter + "}";
            var case3 = "{" + parameter + "}";
            var case4 = "{value:" + parameter + "}";
            var case5 = "{name:" + parameter + "}";
            if (formula.Contains(case1) || formula.Contains(case2) || formula.Contains(case3) || formula.Contains(case4) || formula.Contains(case5))
            {
                return true;
            }
            return false;
        }
    }
}
