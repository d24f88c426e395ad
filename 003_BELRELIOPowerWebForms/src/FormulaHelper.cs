using System;
using System.Linq;
using System.Data.SqlClient;
using Microsoft.BusinessData.Runtime;
using Microsoft.BusinessData.MetadataModel;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Utilities;
using Microsoft.SharePoint.WebControls;
using System.Web.Script.Serialization;
using Microsoft.SharePoint.Taxonomy;
using System.Web.Services.Protocols;
using Microsoft.Office.Server.UserProfiles;



namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Power Web Form Formula Parser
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
            // A null or empty formula can never reference a parameter, so it is rejected before
            // any token is built.
            if (String.IsNullOrEmpty(formula))
            {
                return false;
            }

            // Five spellings count as a reference: "P", {p:P}, {P}, {value:P} and {name:P}. For
            // parameter Id, the formula {value:Id} matches. Matching is ordinal and
            // case-sensitive, so {ID} does not match Id.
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
