/*
 * Fetches a site's lists in short form, or one list's details, through the list info SOAP service.
 * Each call builds a fresh client, attaches a handler and starts the asynchronous request. The
 * handler combines the transport error and the service message with DataLoader.GetError, then
 * raises the matching event, whose payload is null on failure. Nothing is raised without a
 * subscriber, and the loader keeps no state between calls.
 */
using System;
using System.ServiceModel;
using BELRELIO.PowerForms.Lib.WSListInfo;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Reads the lists of a site, and one list with its fields, views and content types, through
    /// the server's list info service.
    /// </summary>
    public class ListInfoLoader
    {
        public event EventHandler<ListCollectionLoadEventArgs> ListCollectionLoadingCompleted;
        public event EventHandler<ListInfoEventArgs> ListInfoLoadingCompleted;

        /// <summary>
        /// A new client for each request, so handlers from earlier calls never fire again.
        /// </summary>
        private static ListInfoSoapClient CreateClient()
        {
            string webServiceUrl = LibrarySettings.WebServicesUrl + "/ListInfo.asmx";
            return new ListInfoSoapClient(Utils.CreateServiceBinding(webServiceUrl), new EndpointAddress(webServiceUrl));
        }

        public void LoadLists(string url)
        {
            ListInfoSoapClient client = CreateClient();
            client.GetListsShortCompleted += (s, e) =>
            {
                Exception error = DataLoader.GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                if (ListCollectionLoadingCompleted != null)
                {
                    // Lists stays null when Error is set.
                    ListCollectionLoadingCompleted(this, new ListCollectionLoadEventArgs { Error = error, Lists = error == null ? e.Result.Lists : null });
                }
            };
            client.GetListsShortAsync(url);
        }

        public void LoadListInfo(string url, string listIdOrName)
        {
            ListInfoSoapClient client = CreateClient();
            client.GetListInfoCompleted += (s, e) =>
            {
                Exception error = DataLoader.GetError(e.Error, e.Error == null ? e.Result.ErrorMessage : null);
                if (ListInfoLoadingCompleted != null)
                {
                    ListInfoLoadingCompleted(this, new ListInfoEventArgs { Error = error, List = error == null ? e.Result.List : null });
                }
            };
            client.GetListInfoAsync(url, listIdOrName);
        }
    }
}
