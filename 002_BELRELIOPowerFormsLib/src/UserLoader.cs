/*
 * Fetches users and groups matching a name filter through the users SOAP service. The site
 * address, people-only flag, group name and AD flag are fixed at construction and sent with every
 * Load. The completion handler merges errors with DataLoader.GetError and maps each returned entry
 * field by field into a UserOrGroup. It raises UsersOrGroupsLoadCompleted with that list, or with
 * null on failure.
 */
using System;
using System.Linq;
using System.ServiceModel;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib.WSPeopleAndGroups;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Reads the users and groups of a site (or the members of one group) through the server's
    /// users service.
    /// </summary>
    public class UserLoader
    {
        /// <summary>
        /// These are set once in the constructor and sent unchanged on every Load, so only the
        /// filter varies per call.
        /// </summary>
        private string Url;
        private bool PeopleOnly;
        private string GroupName;
        private bool AD;

        public event EventHandler<UsersOrGroupsLoadEventArgs> UsersOrGroupsLoadCompleted;

        public UserLoader(string url, bool peopleOnly, string groupName, bool ad)
        {
            Url = url;
            PeopleOnly = peopleOnly;
            GroupName = groupName;
            AD = ad;
        }

        /// <summary>
        /// The users and groups whose names match the filter ("" for all).
        /// </summary>
        public void Load(string nameFilter)
        {
            string webServiceUrl = LibrarySettings.WebServicesUrl + "/Users.asmx";
            UsersSoapClient client = new UsersSoapClient(Utils.CreateServiceBinding(webServiceUrl), new EndpointAddress(webServiceUrl));
            client.LoadPeopleAndGroupsCompleted += (s, e) =>
            {
                Exception error = DataLoader.GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                if (UsersOrGroupsLoadCompleted != null)
                {
                    // A null service array becomes an empty list, so success always yields a list,
                    // possibly empty, and failure yields null.
                    UsersOrGroupsLoadCompleted(this, new UsersOrGroupsLoadEventArgs
                    {
                        Error = error,
                        UsersOrGroups = error == null ? (e.Result.PeopleAndGroups ?? new PeopleOrGroup[0]).Select(p => new UserOrGroup { ID = p.ID, IsGroup = p.IsGroup, Name = p.Name, LoginName = p.LoginName, Email = p.Email, IsSiteAdmin = p.IsSiteAdmin, Type = p.Type }).ToList() : null
                    });
                }
            };
            client.LoadPeopleAndGroupsAsync(Url, nameFilter, PeopleOnly, GroupName, AD);
        }
    }
}
