/*
 * Reads SharePoint user profiles into ListItem records and filters them by search specs.
 * LoadUserProfiles opens the site with elevated privileges and gets a UserProfileManager. It then
 * either fetches one profile, when an Equals spec names an account or a site user ID, or walks
 * every profile and keeps those that pass all specs. UserProfileToListItem does the conversion on
 * both paths, copying the selected profile properties into a ListItem as strings. Failures are not
 * thrown to the caller; they come back as an empty ListItemCollectionResult carrying the error
 * text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using Microsoft.Office.Server;
using Microsoft.Office.Server.UserProfiles;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;

using System.ServiceModel;
using System.Web.Script.Serialization;
using System.Web.Configuration;

namespace BELRELIO.PowerWebForms
{
    public class UserProfileHelper
    {
        /// <summary>
        /// Builds the item by walking the property definitions of the profile manager rather than
        /// the profile's own values, so every selected property gets an entry even when the profile
        /// holds no value for it. A null or empty FieldNames selects all properties; otherwise only
        /// properties whose names appear in the array, compared exactly, are copied.
        /// </summary>
        public static ListItem UserProfileToListItem(UserProfile up, string[] FieldNames)
        {
            ListItem item = new ListItem();
            Utils.Debug("Getting user profile properties");
            foreach (Property p in up.ProfileManager.Properties)
            {
                // Starts empty so that a property whose value is missing, or fails to read, is
                // still written as an empty string.
                string v = "";
                if (p != null)
                {
                    if (FieldNames == null || FieldNames.Length == 0 || FieldNames.Contains(p.Name))
                    {
                        try
                        {
                            UserProfileValueCollection value = up[p.Name];
                            // Multivalued properties get a semicolon after each non-null entry,
                            // trailing one included, e.g. values Sales and Marketing give
                            // "Sales;Marketing;".
                            if (p.IsMultivalued)
                            {
                                foreach (var hh in value)
                                {
                                    if (hh != null)
                                        v += hh.ToString() + ";";
                                }
                            }
                            else
                            {
                                // Single-valued properties use only the first entry of the value
                                // collection.
                                if (value[0] != null)
                                    v = value[0].ToString();
                            }
                        }
                        catch (Exception)
                        {
                        }
                        // Runs after the try block, so a read error still records the property
                        // with whatever text was gathered before the error, typically empty.
                        item.SetValue(p.Name, v);
                    }
                }
            }
            return item;
        }

        /// <summary>
        /// Returns matching profiles as ListItems, each limited to FieldNames, or holding all
        /// properties when FieldNames is null or empty. Null or empty Specs skip the search and
        /// yield an empty, error-free result. In the full scan, specs are combined with AND: a
        /// profile is kept only if it passes every spec.
        /// </summary>
        public static ListItemCollectionResult LoadUserProfiles(string SiteUrl, SearchSpec[] Specs, string[] FieldNames)
        {
            try
            {
                Utils.Debug("############################ LOADUSERPROFILES ############################");
                Utils.Debug("Load Url = " + SiteUrl);
                List<ListItem> users = new List<ListItem>();
                if (Specs != null && Specs.Length > 0)
                {
                    // The site, service context and profile manager are all created inside the
                    // elevated delegate so they carry the elevated identity; the users list is
                    // captured by the closure and read after the delegate returns.
                    SPSecurity.RunWithElevatedPrivileges(delegate()
                    {
                        using (SPSite site = new SPSite(SiteUrl))
                        {
                            Utils.Debug("Getting context");
                            SPServiceContext serviceContext = SPServiceContext.GetContext(site);
                            Utils.Debug("Context initialized. Getting profile manager");
                            UserProfileManager profileManager = new UserProfileManager(serviceContext);

                            // Inside a web request, the request's Items are seeded with the root
                            // web and service context under these keys, only where the keys are
                            // still empty, so code reading them from the current request finds
                            // values for this site.
                            if (System.Web.HttpContext.Current != null)
                            {
                                Utils.Debug("Hacking httpContext (SharePoint bug) - http://blog.example/userprofilemanager-userexists-and-operation-is-not-valid-due-to-the-current-state-of-the-object.aspx");
                                if (System.Web.HttpContext.Current.Items["HttpHandlerSPWeb"] == null)
                                    System.Web.HttpContext.Current.Items["HttpHandlerSPWeb"] = site.RootWeb;
                                if (System.Web.HttpContext.Current.Items["Microsoft.Office.ServerContext"] == null)
                                    System.Web.HttpContext.Current.Items["Microsoft.Office.ServerContext"] = serviceContext;

                            }

                            string name = "";
                            string userID = "";

                            // Only Equals specs on AccountName or __SiteUserID select a single
                            // user; if the same field appears twice, the last spec wins. Other
                            // operators on these fields fall through to the full scan.
                            foreach (var spec in Specs)
                            {
                                if (spec.Operator == "Equals" && spec.FieldName == "AccountName")
                                    name = spec.FieldValue;
                                if (spec.Operator == "Equals" && spec.FieldName == "__SiteUserID")
                                    userID = spec.FieldValue;
                            }
                            // A site user ID is translated into its login name, overriding any
                            // AccountName spec. If that lookup fails, name keeps any AccountName
                            // value, and only when that is also empty is the exception raised.
                            if (userID != "")
                            {
                                Utils.Debug("Getting username for specific user id");
                                using (SPWeb web = site.OpenWeb())
                                {
                                    try
                                    {
                                        name = web.AllUsers.GetByID(int.Parse(userID)).LoginName;
                                    }
                                    catch (Exception)
                                    {

                                    }
                                }
                                if (name == "")
                                    throw new Exception("User with ID " + userID + " could not be found");
                            }
                            // On the single-user path all other specs are ignored; the profile is
                            // returned without further filtering.
                            if (name != "")
                            {
                                // Searching for specific user
                                Utils.Debug("Searching for specific username");
                                if (!profileManager.UserExists(name))
                                    throw new Exception("User with account name " + name + " does not exist");
                                ListItem item = UserProfileToListItem(profileManager.GetUserProfile(name), FieldNames);

                                users.Add(item);
                            }
                            else
                            {
                                // Go through all users
                                Utils.Debug("Searching through all users");
                                // Spec fields are added to the loaded fields so they can be
                                // tested, e.g. FieldNames [AccountName] with a spec on Department
                                // loads [AccountName, Department]. A null or empty FieldNames is
                                // kept as is, which already loads every property.
                                string[] filterFields = (FieldNames == null || FieldNames.Length == 0) ? FieldNames : FieldNames.Union(Specs.Select(s => s.FieldName)).ToArray();
                                foreach (UserProfile up in profileManager)
                                {

                                    bool add = true;
                                    // This item serves only for matching; the item added to the
                                    // result is rebuilt below with the caller's FieldNames, so
                                    // fields loaded only for the specs are not returned.
                                    ListItem item = UserProfileToListItem(up, filterFields);
                                    foreach (var spec in Specs)
                                    {
                                        // Go through all fields
                                        string value = item.GetValue(spec.FieldName);
                                        // A spec naming a field the item lacks rejects the
                                        // profile.
                                        if (item.GetFieldNames().Contains(spec.FieldName))
                                        {
                                            switch (spec.Operator)
                                            {
                                                case "Equals":
                                                    {
                                                        // Equals compares case-insensitively, so "sales"
                                                        // matches "Sales".
                                                        if (string.Compare(value, spec.FieldValue, true) != 0)
                                                        {
                                                            add = false;
                                                        }
                                                        break;
                                                    }
                                                // Contains and BeginsWith are case-sensitive, unlike
                                                // Equals, and an empty or missing value never
                                                // matches.
                                                case "Contains":
                                                    {
                                                        if (string.IsNullOrEmpty(value))
                                                        {
                                                            add = false;
                                                        }
                                                        else
                                                        {
                                                            if (value.Contains(spec.FieldValue) == false)
                                                                add = false;
                                                        }
                                                        break;
                                                    }
                                                case "BeginsWith":
                                                    {
                                                        if (string.IsNullOrEmpty(value) || value.StartsWith(spec.FieldValue) == false)
                                                            add = false;
                                                        break;
                                                    }
                                                // An unrecognised operator rejects the profile, so
                                                // such a spec makes the full scan return nothing.
                                                default:
                                                    {
                                                        add = false;
                                                        break;
                                                    }
                                            }
                                        }
                                        else
                                        {
                                            add = false;
                                        }
                                        // Stops testing the remaining specs once one fails.
                                        if (add == false)
                                            break;
                                    }
                                    if (add)
                                        users.Add(UserProfileToListItem(up, FieldNames));
                                }
                            }
                        }
                    });
                }
                return new ListItemCollectionResult()
                {
                    ListItems = users.ToArray(),
                    ErrorMessage = ""
                };
            }
            catch (Exception ex)
            {
                // The inner exception's message, when present, replaces the outer one in both the
                // log and ErrorMessage; ListItems is an empty array, not null.
                string ex_msg = ex.Message;
                if (ex.InnerException != null)
                    ex_msg = ex.InnerException.Message;
                Utils.Error("DataServices.LoadUserProfiles ERROR : " + ex_msg);
                ListItemCollectionResult result = new ListItemCollectionResult();
                result.ListItems = new ListItem[0];
                result.ErrorMessage = ex_msg;
                return result;
            }
        }

    }
}
