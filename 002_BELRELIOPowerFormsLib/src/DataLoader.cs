/*
 * Reads and writes the items of one list, whose site address and list name are fixed at
 * construction, through the data SOAP service, and runs named SQL queries through the SQL service.
 * Each public method builds a fresh client, attaches a completion handler and then starts the
 * asynchronous call. The handler folds the transport error and the service's own message into one
 * error via GetError, converts the result, and raises the matching event. Results come back only
 * through events. CreateClient, GetError and ToGenericItems are also used by ListQueryLoader,
 * ListInfoLoader and UserLoader.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib.WSData;
using SearchSpec = BELRELIO.PowerForms.Core.SearchSpec;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Reads and writes the items of one list through the server's data services (and SQL
    /// queries through its SQL services). Every call reports back through its event.
    /// </summary>
    public class DataLoader
    {
        /// <summary>
        /// Passed to every service call except LoadSqlQuery, which takes its own query list
        /// address.
        /// </summary>
        private string Url;
        private string ListName;

        /// <summary>
        /// Carried along for the caller; the loader does not use it.
        /// </summary>
        public object Tag { get; set; }

        /// <summary>
        /// Load, LoadSingleRecord and LoadSqlQuery all raise this one event with the same argument
        /// shape, and it is the only event whose args carry Tag.
        /// </summary>
        public event EventHandler<GenericItemLoadEventArgs> LoadCompleted;
        public event EventHandler<GenericItemInsertEventArgs> InsertCompleted;
        public event EventHandler<GenericItemUpdateEventArgs> UpdateCompleted;
        /// <summary>
        /// Delete reuses the update args type, so SPErrorMessage is filled the same way as for
        /// Update.
        /// </summary>
        public event EventHandler<GenericItemUpdateEventArgs> DeleteCompleted;
        public event EventHandler<StringArrayEventArgs> StoredCredentialsLoaded;
        public event EventHandler<BoolEventArgs> StoreCredentialsCompleted;

        public DataLoader(string url, string listName)
        {
            Url = url;
            ListName = listName;
        }

        /// <summary>
        /// A new client is made for every call, and its binding's security follows the scheme of
        /// LibrarySettings.WebServicesUrl via Utils.CreateServiceBinding.
        /// </summary>
        internal static DataServicesSoapClient CreateClient()
        {
            string webServiceUrl = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";
            return new DataServicesSoapClient(Utils.CreateServiceBinding(webServiceUrl), new EndpointAddress(webServiceUrl));
        }

        /// <summary>
        /// A transport error wins; otherwise a service-side message becomes the error.
        /// </summary>
        internal static Exception GetError(Exception error, string errorMessage)
        {
            // Example: transport error null with message "Denied" gives new Exception("Denied"). A
            // non-null transport error is returned and the message is ignored. Both null or empty
            // gives null, which every caller treats as success.
            if (error == null && !string.IsNullOrEmpty(errorMessage))
            {
                return new Exception(errorMessage);
            }
            return error;
        }

        internal static WSData.ListItem ToServerItem(GenericListItem li)
        {
            // Copies each name and value in order, so li.Values must not be null.
            return new WSData.ListItem { Values = li.Values.Select(v => new WSData.ListItemValue { Name = v.Name, Value = v.Value }).ToArray() };
        }

        internal static GenericListItem ToGenericItem(WSData.ListItem item)
        {
            GenericListItem li = new GenericListItem();
            // A null item or null value array yields an empty item rather than an exception.
            if (item != null && item.Values != null)
            {
                foreach (WSData.ListItemValue v in item.Values)
                {
                    li.Values.Add(new FieldValue(v.Name, v.Value));
                }
            }
            return li;
        }

        internal static List<GenericListItem> ToGenericItems(WSData.ListItem[] items)
        {
            // A null array gives an empty list, and the server's order is kept.
            return (items ?? new WSData.ListItem[0]).Select(ToGenericItem).ToList();
        }

        private void RaiseLoadCompleted(Exception error, List<GenericListItem> items)
        {
            // With no subscriber the result is dropped.
            if (LoadCompleted != null)
            {
                LoadCompleted(this, new GenericItemLoadEventArgs(items) { Error = error, Tag = Tag });
            }
        }

        private void OnLoaded(Exception error, WSData.ListItemCollectionResult result)
        {
            // result is read only when there is no transport error, because Load passes null for
            // it in that case.
            error = GetError(error, error == null ? result.ErrorMessage : null);
            RaiseLoadCompleted(error, error == null ? ToGenericItems(result.ListItems) : null);
        }

        public void Insert(GenericListItem li)
        {
            DataServicesSoapClient client = CreateClient();
            // The handler is attached before the call starts, on a client used only for this call,
            // so it fires once for this insert alone.
            client.InsertRecordCompleted += (s, e) =>
            {
                Exception error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                if (InsertCompleted != null)
                {
                    // The new id is the "ID" field of the item the server returns, and it is null
                    // on failure.
                    InsertCompleted(this, new GenericItemInsertEventArgs { Error = error, NewId = error == null ? ToGenericItem(e.Result.ListItem).GetValue("ID") : null });
                }
            };
            client.InsertRecordAsync(Url, ListName, ToServerItem(li), "", "");
        }

        public void Update(GenericListItem li)
        {
            DataServicesSoapClient client = CreateClient();
            client.UpdateRecordCompleted += (s, e) =>
            {
                if (UpdateCompleted != null)
                {
                    // SPErrorMessage repeats the service's message even though Error already holds
                    // it, and it is null when the transport failed.
                    UpdateCompleted(this, new GenericItemUpdateEventArgs { Error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null), SPErrorMessage = e.Error == null ? e.Result.ErrorMessage : null });
                }
            };
            client.UpdateRecordAsync(Url, ListName, ToServerItem(li));
        }

        public void Delete(GenericListItem li)
        {
            DataServicesSoapClient client = CreateClient();
            client.DeleteRecordCompleted += (s, e) =>
            {
                if (DeleteCompleted != null)
                {
                    DeleteCompleted(this, new GenericItemUpdateEventArgs { Error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null), SPErrorMessage = e.Error == null ? e.Result.ErrorMessage : null });
                }
            };
            client.DeleteRecordAsync(Url, ListName, ToServerItem(li));
        }

        /// <summary>
        /// The list's items that match the specs, with the given fields (all when none), sorted.
        /// </summary>
        public void Load(SearchSpec[] specs, string[] fields, string sortField, bool sortAscending)
        {
            DataServicesSoapClient client = CreateClient();
            client.LoadCompleted += (s, e) => OnLoaded(e.Error, e.Error == null ? e.Result : null);
            // Null specs become an empty array, while fields, the empty string and the 0 are
            // passed through as given.
            client.LoadAsync(Url, ListName, (specs ?? new SearchSpec[0]).Select(Utils.GetServerSearchSpecFromSearchSpec).ToArray(), fields, "", sortField, sortAscending, 0);
        }

        public void LoadSingleRecord(string id)
        {
            DataServicesSoapClient client = CreateClient();
            client.LoadRecordCompleted += (s, e) =>
            {
                Exception error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                // The single item is wrapped in a one-element list, so subscribers see the same
                // shape as from Load.
                RaiseLoadCompleted(error, error == null ? new List<GenericListItem> { ToGenericItem(e.Result.ListItem) } : null);
            };
            client.LoadRecordAsync(Url, ListName, id, 0);
        }

        /// <summary>
        /// Runs the SQL query of that name from the query list, with the parameters, on the server.
        /// </summary>
        public void LoadSqlQuery(string queryListUrl, string queryListIdOrName, string queryName, FieldValue[] parameters)
        {
            string webServiceUrl = LibrarySettings.WebServicesUrl + "/SQLServices.asmx";
            WSSQL.SQLServicesSoapClient client = new WSSQL.SQLServicesSoapClient(Utils.CreateServiceBinding(webServiceUrl), new EndpointAddress(webServiceUrl));
            // The SQL service has its own ListItem types, so ToGenericItems cannot be reused; the
            // conversion below mirrors it and also tolerates null arrays.
            client.LoadQueryCompleted += (s, e) =>
            {
                Exception error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                List<GenericListItem> items = null;
                if (error == null)
                {
                    items = (e.Result.ListItems ?? new WSSQL.ListItem[0]).Select(item =>
                    {
                        GenericListItem li = new GenericListItem();
                        foreach (WSSQL.ListItemValue v in item.Values ?? new WSSQL.ListItemValue[0])
                        {
                            li.Values.Add(new FieldValue(v.Name, v.Value));
                        }
                        return li;
                    }).ToList();
                }
                RaiseLoadCompleted(error, items);
            };
            // Null parameters are sent as an empty array.
            client.LoadQueryAsync(queryListUrl, queryListIdOrName, queryName, (parameters ?? new FieldValue[0]).Select(p => new WSSQL.ListItemValue { Name = p.Name, Value = p.Value }).ToArray());
        }

        /// <summary>
        /// The names of the credentials stored for the site.
        /// </summary>
        public void GetStoredCredentials()
        {
            DataServicesSoapClient client = CreateClient();
            client.GetStoredCredentialsCompleted += (s, e) =>
            {
                Exception error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                if (StoredCredentialsLoaded != null)
                {
                    // Result is null whenever Error is set.
                    StoredCredentialsLoaded(this, new StringArrayEventArgs { Error = error, Result = error == null ? e.Result.Result : null });
                }
            };
            client.GetStoredCredentialsAsync(Url);
        }

        /// <summary>
        /// Stores the credentials under the name for the site.
        /// </summary>
        public void SaveStoredCredentials(string name, string username, string password, string domain)
        {
            DataServicesSoapClient client = CreateClient();
            client.StoreCredentialsCompleted += (s, e) =>
            {
                Exception error = GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                if (StoreCredentialsCompleted != null)
                {
                    // Result is true only when there is no error and the service reports Success,
                    // so a failed call always gives false.
                    StoreCredentialsCompleted(this, new BoolEventArgs { Error = error, Result = error == null && e.Result.Success });
                }
            };
            client.StoreCredentialsAsync(Url, name, username, password, domain);
        }
    }
}
