/*
 * Exposes SharePoint users and groups to script clients as ASMX web methods. Each method opens the
 * site and web from the supplied URL, reads or changes users and groups, and copies them into the
 * plain PeopleOrGroup or User result types. Errors are caught inside each method and returned in
 * ErrorMessage rather than thrown, though the shape of a failed result differs from method to
 * method. LoadPeopleAndGroups is the search entry point, with a principal search mode and a
 * site-group mode, and it returns a trace log when the filter carries a log prefix.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.Services;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.SharePoint.Utilities;
using Microsoft.SharePoint.WebControls;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Summary description for Users
    /// </summary>
    [WebService(Namespace = "http://webforms.example/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [ToolboxItem(false)]
    [System.Web.Script.Services.ScriptService]
    public class Users : System.Web.Services.WebService
    {
        /// <summary>
        /// Returns people and groups matching nameFilter. With AD set, it searches principals
        /// through SPUtility and needs a non-empty filter, or it returns an empty list. Without AD,
        /// it lists site groups unless PeopleOnly is set, then users, either from the groups named
        /// in groupName or from the whole web. Both groups and users pass a case-insensitive
        /// substring test on their name.
        /// </summary>
        [WebMethod]
        public PeopleCollectionResult LoadPeopleAndGroups(string listUrl, string nameFilter, bool PeopleOnly, string groupName, bool AD)
        {
            bool doLog = false;
            // A filter starting with log:, in any case, turns on tracing and loses the prefix,
            // e.g. "LOG:sales" searches for "sales" and fills the Log field of the result.
            if (!string.IsNullOrEmpty(nameFilter) && nameFilter.ToLower(Utils.CI_US).StartsWith("log:"))
            {
                doLog = true;
                nameFilter = nameFilter.Substring(4);
            }
            string logMessage;
            string log = "";
            logMessage = "LoadPeopleAndGroups Url=" + listUrl + ", name = " + nameFilter + ", AD=" + AD.ToString();
            Utils.Debug(logMessage);
            if (doLog) log += logMessage + "\n";
            try
            {
                List<PeopleOrGroup> peopleAndGroups = new List<PeopleOrGroup>();
                // SPSite and SPWeb are disposed by the using blocks; every value returned is
                // copied into plain objects before they close.
                using (SPSite site = new SPSite(listUrl))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        if (AD)
                        {
                            if (!string.IsNullOrEmpty(nameFilter))
                            {
                                bool hasExceededResultsQuota = false;
                                SPPrincipalType principalType = SPPrincipalType.All;
                                if (PeopleOnly) principalType = SPPrincipalType.User;
                                // Searches all principal sources with a cap of 100 results; with
                                // PeopleOnly set only users are requested.
                                var principals = SPUtility.SearchPrincipals(web, nameFilter, principalType, SPPrincipalSource.All, null, 100, out hasExceededResultsQuota);
                                logMessage = "LoadPeopleAndGroups AD Search Results=" + principals.Count.ToString();
                                Utils.Debug(logMessage);
                                if (doLog) log += logMessage + "\n";
                                var claimPrincipals = new List<SPPrincipalInfo>();
                                var adPrincipals = new List<SPPrincipalInfo>();
                                foreach (var principalInfo in principals)
                                {
                                    if (doLog)
                                        log += "ID=" + principalInfo.PrincipalId.ToString() + ", Name=" + principalInfo.DisplayName + "\n";
                                    // Principals whose login name carries one of these claim
                                    // prefixes are kept apart from the rest, so duplicate entries
                                    // for the same account can be removed below.
                                    if ((principalInfo.LoginName ?? "").Contains("i:0#.w|") || (principalInfo.LoginName ?? "").Contains("i:0e.t|"))
                                    {
                                        claimPrincipals.Add(principalInfo);
                                    }
                                    else
                                    {
                                        adPrincipals.Add(principalInfo);
                                    }
                                }
                                    foreach (var info in claimPrincipals)
                                    {
                                        var matchingInfo = adPrincipals.Find(s => info.LoginName.ToUpper().EndsWith(s.LoginName.ToUpper()) || info.LoginName.ToUpper().Contains(s.LoginName.ToUpper() + "|"));
                                        if (matchingInfo != null)
                                            adPrincipals.Remove(matchingInfo);
                                    }
                                // Claim principals come first in the result, followed by the
                                // non-claim principals that had no claim counterpart.
                                var allPrincipals = new List<SPPrincipalInfo>();
                                allPrincipals.AddRange(claimPrincipals);
                                allPrincipals.AddRange(adPrincipals);
                                    foreach (var principalInfo in allPrincipals)
                                    {
                                        peopleAndGroups.Add(new PeopleOrGroup()
                                        {
                                            ID = principalInfo.PrincipalId,
                                            Email = principalInfo.Email,
                                            LoginName = principalInfo.LoginName,
                                            Name = principalInfo.DisplayName,
                                            IsGroup = principalInfo.IsSharePointGroup,
                                            Type = principalInfo.IsSharePointGroup ? "Group" : "User"
                                        });
                                    }
                            }
                        }
                        else
                        {
                            // Groups are added before any users.
                            if (!PeopleOnly)
                            {
                                // Add Groups
                                if (doLog) log += "AD=False, PeopleOnly=false, Adding Groups";
                                foreach (SPGroup group in web.SiteGroups)
                                {
                                    if (doLog) log += "Checking Group " + group.Name + "\n";
                                    // Both sides are lowered with the same culture, making this a
                                    // case-insensitive substring test; an empty filter accepts
                                    // every group.
                                    if (string.IsNullOrEmpty(nameFilter) || group.Name.ToLower(Utils.CI_US).Contains(nameFilter.ToLower(Utils.CI_US)))
                                    {
                                        if (doLog) log += "Group Added to list\n";
                                        peopleAndGroups.Add(new PeopleOrGroup() { ID = group.ID, Email = group.DistributionGroupEmail, Name = group.Name, IsGroup = true, Type="Group" });
                                    }
                                }
                            }
                            // groupName only limits which users are listed; it does not affect the
                            // groups added above.
                            if (!string.IsNullOrEmpty(groupName))
                            {
                                // Group Name specified
                                if (doLog) log += "Group " + groupName + " selected\n";
                                // groupName is a semicolon-separated list of group names or
                                // numeric group IDs. Entries are lowered and trimmed, and blank
                                // ones dropped, e.g. "Owners; 5;;" gives [owners, 5].
                                var groupNames = new List<string>();
                                foreach (string relevantGroupName in groupName.ToLower(Utils.CI_US).Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries))
                                {
                                    if (!string.IsNullOrEmpty(relevantGroupName.Trim()))
                                    {
                                        groupNames.Add(relevantGroupName.Trim());
                                    }
                                }
                                foreach (SPGroup group in web.SiteGroups)
                                {
                                    if (doLog) log += "Checking Group " + group.Name + "\n";
                                    // A group matches by lowered name or by its ID as text, so the
                                    // entry 5 selects the group whose ID is 5.
                                    if (groupNames.Contains(group.Name.ToLower(Utils.CI_US)) ||
                                    groupNames.Contains(group.ID.ToString()))
                                    {
                                        if (doLog) log += "Group " + group.Name + " fits criteria. Adding Users (All users in group = " + group.Users.Count.ToString() + ")\n";
                                        // Users from every matching group are appended without
                                        // removing duplicates, so a user in two selected groups
                                        // appears twice.
                                        foreach (SPUser user in group.Users)
                                        {
                                            if (doLog) log += "Checking User " + user.Name + "\n";
                                            if (string.IsNullOrEmpty(nameFilter) || user.Name.ToLower(Utils.CI_US).Contains(nameFilter.ToLower(Utils.CI_US)))
                                            {
                                                if (doLog) log += "User " + user.Name + " Added to list\n";
                                                peopleAndGroups.Add(new PeopleOrGroup() { ID = user.ID, Name = user.Name, IsGroup = false, Email = user.Email, LoginName = user.LoginName, IsSiteAdmin = user.IsSiteAdmin, Type = "User" });
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // No Group Name specified - return all users in current web
                                if (doLog) log += "Returning All Users (All users in web = " + web.AllUsers.Count.ToString() + ")\n";
                                // Without a group restriction, every user known to the web is a
                                // candidate, filtered by the same name test.
                                foreach (SPUser user in web.AllUsers)
                                {
                                    if (doLog) log += "Checking User " + user.Name + "\n";
                                    if (string.IsNullOrEmpty(nameFilter) || user.Name.ToLower(Utils.CI_US).Contains(nameFilter.ToLower(Utils.CI_US)))
                                    {
                                        if (doLog) log += "User " + user.Name + " Added to list\n";
                                        peopleAndGroups.Add(new PeopleOrGroup() { ID = user.ID, Name = user.Name, IsGroup = false, Email = user.Email, LoginName = user.LoginName, IsSiteAdmin = user.IsSiteAdmin, Type = "User" });
                                    }
                                }
                            }
                        }
                    }
                }
                // On success ErrorMessage is left unset and Log holds the trace, or an empty
                // string when tracing is off.
                return new PeopleCollectionResult() { PeopleAndGroups = peopleAndGroups.ToArray(), Log=log };
            }
            catch (Exception ex)
            {
                // On failure the result holds an empty array, the inner exception's message when
                // there is one, and the log gathered up to that point.
                logMessage = ex.Message;
                if (ex.InnerException != null)
                    logMessage = ex.InnerException.Message;
                Utils.Error("Users.LoadPeopleAndGroups : " + logMessage);
                PeopleCollectionResult result = new PeopleCollectionResult();
                result.PeopleAndGroups = new PeopleOrGroup[0];
                result.ErrorMessage = logMessage;
                result.Log = log;
                return result;
            }
        }

        /// <summary>
        /// Returns the web's current user with the ID and name of each group that user belongs to.
        /// A null current user is turned into an exception, and so into an error result with User
        /// null.
        /// </summary>
        [WebMethod]
        public UserResult GetCurrentUser(string url)
        {
            try
            {
                SPUser user = null;
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        user = web.CurrentUser;
                    }
                }

                if (user == null)
                    throw new Exception("Site url not valid or Current User not retrieved.");
                // The numeric user ID is turned into text; the other fields are copied as they
                // are.
                User u = new User()
                {
                    ID = user.ID.ToString(),
                    LoginName = user.LoginName,
                    FullName = user.Name,
                    Email = user.Email,
                    IsSiteAdmin = user.IsSiteAdmin,
                };
                foreach (SPGroup group in user.Groups)
                {
                    Group g = new Group() { ID = group.ID.ToString(), Name = group.Name };
                    u.Groups.Add(g);
                }
                return new UserResult
                {
                    User = u,
                };

            }
            catch (Exception ex)
            {
                string error = ex.Message;
                if (ex.InnerException != null)
                    error = ex.InnerException.Message;
                Utils.Error("Users.GetCurrentUser : " + error);
                return new UserResult
                {
                    User = null,
                    ErrorMessage = error,
                };
            }
        }

        /// <summary>
        /// Loads one user by numeric site user ID or, when ID is null or empty, by login name
        /// through EnsureUser, which resolves the name and can add the user to the site. A
        /// non-numeric ID makes int.Parse throw, which becomes the error result.
        /// </summary>
        [WebMethod]
        public UserResult LoadUser(string url, string ID, string UserName)
        {
            try
            {
                SPUser user = null;
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        if (!string.IsNullOrEmpty(ID))
                        {
                            user = web.AllUsers.GetByID(int.Parse(ID));
                        }
                        else
                        {
                            user = web.EnsureUser(UserName);
                        }
                    }
                }
                if (user == null)
                    throw new Exception("Site url not valid or user not retrieved.");
                User u = new User()
                {
                    ID = user.ID.ToString(),
                    LoginName = user.LoginName,
                    FullName = user.Name,
                    Email = user.Email,
                    IsSiteAdmin = user.IsSiteAdmin,
                };
                // Group membership is copied as ID and name strings, the same shape GetCurrentUser
                // returns.
                foreach (SPGroup group in user.Groups)
                {
                    Group g = new Group() { ID = group.ID.ToString(), Name = group.Name };
                    u.Groups.Add(g);
                }
                return new UserResult
                {
                    User = u,
                };

            }
            catch (Exception ex)
            {
                string error = ex.Message;
                if (ex.InnerException != null)
                    error = ex.InnerException.Message;
                Utils.Error("Users.LoadUser : " + error);
                return new UserResult
                {
                    User = null,
                    ErrorMessage = error,
                };
            }
        }

        /// <summary>
        /// Lists the members of the site group named groupName as User records whose Groups are
        /// left unfilled. On error Users is null rather than an empty array, and nothing is logged.
        /// </summary>
        [WebMethod]
        public UserCollectionResult GetUsersOfGroup(string url, string groupName)
        {
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        web.AllowUnsafeUpdates = true;
                        // The group is looked up by name only; an ID string is not accepted here,
                        // unlike groupName in LoadPeopleAndGroups.
                        SPGroup group = web.SiteGroups[groupName];
                        List<User> users = new List<User>();
                        foreach (SPUser user in group.Users)
                        {
                            User u = new User()
                            {
                                ID = user.ID.ToString(),
                                LoginName = user.LoginName,
                                FullName = user.Name,
                                Email = user.Email,
                                IsSiteAdmin = user.IsSiteAdmin,
                            };
                            users.Add(u);
                        }
                        return new UserCollectionResult
                        {
                            Users = users.ToArray(),
                        };
                    }
                }

            }
            catch (Exception ex)
            {
                string error = ex.Message;
                if (ex.InnerException != null)
                    error = ex.InnerException.Message;
                return new UserCollectionResult
                {
                    Users = null,
                    ErrorMessage = error,
                };
            }
        }

        /// <summary>
        /// Lists every site group with only ID and Name set; the other PeopleOrGroup fields keep
        /// their defaults. On error PeopleAndGroups is null.
        /// </summary>
        [WebMethod]
        public PeopleCollectionResult GetGroupsOfSite(string url)
        {
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        web.AllowUnsafeUpdates = true;
                        List<PeopleOrGroup> groups = new List<PeopleOrGroup>();
                        foreach (SPGroup group in web.SiteGroups)
                        {
                            PeopleOrGroup p = new PeopleOrGroup()
                            {
                                ID = group.ID,
                                Name = group.Name,
                            };
                            groups.Add(p);
                        }
                        return new PeopleCollectionResult
                        {
                            PeopleAndGroups = groups.ToArray(),
                        };
                    }
                }

            }
            catch (Exception ex)
            {
                string error = ex.Message;
                if (ex.InnerException != null)
                    error = ex.InnerException.Message;
                return new PeopleCollectionResult
                {
                    PeopleAndGroups = null,
                    ErrorMessage = error,
                };
            }
        }

        /// <summary>
        /// Adds the user to the named site group, resolving the login through EnsureUser first.
        /// Success shows as an unset ErrorMessage. If the user or group lookup gives null, nothing
        /// changes and no error is reported.
        /// </summary>
        [WebMethod]
        public VoidResult AddUserToGroup(string url, string groupName, string username)
        {
            VoidResult result = new VoidResult();
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        try
                        {
                            // Unsafe updates are switched on for the write and switched off again
                            // in finally, whether or not it succeeded.
                            web.AllowUnsafeUpdates = true;
                            SPUser user = web.EnsureUser(username);
                            if (user != null)
                            {
                                SPGroup group = web.SiteGroups[groupName];
                                if (group != null)
                                {
                                    group.AddUser(user);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // This handler catches errors from the lookups and the update while
                            // the web is still open; the outer handler covers failures in opening
                            // the site or web.
                            result.ErrorMessage = ex.Message;
                        }
                        finally
                        {
                            web.AllowUnsafeUpdates = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                result.ErrorMessage = ex.Message;
            }
            return result;
        }

        /// <summary>
        /// Follows AddUserToGroup with RemoveUser in place of AddUser, with the same error handling
        /// and the same reset of AllowUnsafeUpdates. EnsureUser runs first, so a login not yet on
        /// the site can be added to the site before it is removed from the group.
        /// </summary>
        [WebMethod]
        public VoidResult DeleteUserFromGroup(string url, string groupName, string username)
        {
            VoidResult result = new VoidResult();
            try
            {
                using (SPSite site = new SPSite(url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        try
                        {
                            web.AllowUnsafeUpdates = true;
                            SPUser user = web.EnsureUser(username);
                            if (user != null)
                            {
                                SPGroup group = web.SiteGroups[groupName];
                                if (group != null)
                                {
                                    group.RemoveUser(user);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            result.ErrorMessage = ex.Message;
                        }
                        finally
                        {
                            web.AllowUnsafeUpdates = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                result.ErrorMessage = ex.Message;
            }
            return result;
        }
    }
}
