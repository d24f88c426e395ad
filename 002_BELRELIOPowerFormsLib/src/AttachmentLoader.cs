/*
 * Fetches the attachments of one list item from the PWFDataServices web service and reports them
 * through the AttachmentsLoaded event. The constructor fixes the site URL and list name, and each
 * LoadAttachments call sends them with the item id. The event carries either an Error or the list
 * of attachments.
 */
using System;
using BELRELIO.PowerForms.Lib.WSData;
using System.Collections.Generic;
using System.ServiceModel;

namespace BELRELIO.PowerForms.Lib
{
    public class AttachmentLoader
    {
        private string Url;
        private string ListName;
        public event AttachmentLoadCompletedEventHandler AttachmentsLoaded;

        public AttachmentLoader(string url, string listName)
        {
            Url = url;
            ListName = listName;
        }

        public void LoadAttachments(string listItemId)
        {
            string webServiceUrl = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";

            // A new client is built on each call, so every call gets its own completion handler.
            DataServicesSoapClient client = new DataServicesSoapClient();
            client.Endpoint.Address = new EndpointAddress(webServiceUrl);
            Utils.FixServiceProtocol(client.Endpoint.Binding, webServiceUrl);

            // Read list attachments
            client.LoadRecordAttachmentsCompleted += (s, e) =>
            {
                // Short-circuiting reads e.Result only when e.Error is null.
                if ((e.Error != null) || (!String.IsNullOrEmpty(e.Result.ErrorMessage)))
                {
                    Exception error = e.Error;

                    // A transport error takes priority, and a service error message is wrapped in
                    // an Exception.
                    if (e.Error == null && !String.IsNullOrEmpty(e.Result.ErrorMessage))
                    {
                        error = new Exception(e.Result.ErrorMessage);
                    }

                    if (AttachmentsLoaded != null)
                    {
                        AttachmentsLoaded(this, new AttachmentLoadEventArgs() { Error = error });
                    }


                    return;
                }

                List<Attachment> dataList = new List<Attachment>();
                foreach (WSData.Attachment a in e.Result.Attachments)
                {
                    // Uploaded is true because these files already exist on the server.
                    dataList.Add(new Attachment { FileName = a.Filename, Path = a.FullPath, Uploaded = true, Tag = null });
                }

                if (AttachmentsLoaded != null)
                {
                    AttachmentsLoaded(this, new AttachmentLoadEventArgs() { Attachments = dataList });
                }
            };

            // This runs after the handler is attached, so the completion event is not missed.
            client.LoadRecordAttachmentsAsync(Url, ListName, listItemId);
        }
    }
}
