using System;
using System.Linq;
using System.Web;
using BELRELIO.PowerWebForms.Services;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using System.Web.Script.Serialization;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// This class defines methods and properties that can be accessed from within PowerWebForms templates 
    /// </summary>
    public class EvalHelper
    {
        /// <summary>
        /// Is the form being evaluated ready only
        /// </summary>
        public bool InViewMode;

        /// <summary>
        /// Defaults to empty. ParentList also maps null to empty, so templates never get null from
        /// it.
        /// </summary>
        public string ParentListName = "";

        /// <summary>
        /// Gets the value of a request parameter from the query string of the referring page
        /// </summary>
        /// <param name="parameterName">Name of the parameter to retrieve from the request</param>
        /// <returns>The valye of the parameter, or an empty string if not found</returns>
        public string RequestValue(string parameterName)
        {
            string vl = "";
            try
            {
                // Reads the referring page's URL, not the current request. A missing HTTP context
                // or referrer throws here and is swallowed, leaving "". A parameter absent from
                // the query gives null from the collection indexer, not "".
                vl = HttpUtility.ParseQueryString(HttpContext.Current.Request.UrlReferrer.Query)[parameterName];
            }
            catch (Exception) { }

            return vl;
        }

        public string ParentList()
        {
            if (this.ParentListName == null) return "";
            return this.ParentListName;
        }


        /// <summary>
        /// Returns true if form is being opened in view/read only more
        /// </summary>
        /// <returns>True if the form is being opened in view mode, false if the form is being opened for edit</returns>
        public bool ViewMode()
        {
            return this.InViewMode;
        }

        /// <summary>
        /// Returns the login name of the current user
        /// </summary>
        /// <returns>The login name (DOMAIN\LOGIN)</returns>
        public string LoginName()
        {
            // Assumes a signed-in user in the current SharePoint context.
            return SPContext.Current.Web.CurrentUser.LoginName;
        }

        /// <summary>
        /// Returns the user id of the current uesr
        /// </summary>
        /// <returns>The user IDS</returns>
        public string UserID()
        {
            return SPContext.Current.Web.CurrentUser.ID.ToString();
        }

        /// <summary>
        /// Returns true if the group with the specified name belongs to the current user, false otherwise
        /// </summary>
        /// <param name="groupName">Name fo the group that is checked if the current user is member of it</param>
        /// <returns>True if the group belongs to the user, false otherwise</returns>
        public bool UserInGroup(string groupName)
        {
            foreach (SPGroup gr in SPContext.Current.Web.CurrentUser.Groups)
            {
                // Case-insensitive match using US culture, so the result does not depend on the
                // form's language. groupName must not be null. Returns on the first match, and a
                // user with no groups gets false.
                if (gr.Name.ToUpper(Utils.CI_US) == groupName.ToUpper(Utils.CI_US)) return true;
            }
            return false;
        }

        /// <summary>
        /// Returns true if the group with the specified ID belongs to the current user, false otherwise
        /// </summary>
        /// <param name="groupId">ID fo the group that is checked if the current user is member of it</param>
        /// <returns>True if the group belongs to the user, false otherwise</returns>
        public bool UserInGroupById(string groupId)
        {
            foreach (SPGroup gr in SPContext.Current.Web.CurrentUser.Groups)
            {
                // Compares the decimal ID text exactly, so "07" does not match group 7.
                if (gr.ID.ToString().ToUpper(Utils.CI_US) == groupId.ToUpper(Utils.CI_US)) return true;
            }
            return false;
        }

        /// <summary>
        /// Gets the language identifier for the current language used to display the form
        /// </summary>
        /// <returns>The ID of the the language  of hte UI ( 1033 for en_US, etc)</returns>
        public string LanguageCode()
        {
            // Reflects the thread's UI culture when called. ContentType switches that culture for
            // a short time while it reads names.
            return System.Threading.Thread.CurrentThread.CurrentUICulture.LCID.ToString();
        }

        /// <summary>
        /// Gets the language name for the current language used to display the form
        /// </summary>
        /// <returns>The the name of the language  of hte UI ("English (United States)", etc)</returns>
        public string LanguageName()
        {
            return System.Threading.Thread.CurrentThread.CurrentUICulture.DisplayName;
        }            
    }
}
