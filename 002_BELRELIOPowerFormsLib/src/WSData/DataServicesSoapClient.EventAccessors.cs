#pragma warning disable 1591

namespace BELRELIO.PowerForms.Lib.WSData {
    
    
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        
        /// <summary>
        /// Combined handler list for LoadUserProfileCompleted. It is null until the first handler
        /// is added, and it becomes null again when removing the last handler empties the delegate
        /// list.
        /// </summary>
        private System.EventHandler<LoadUserProfileCompletedEventArgs> loadUserProfileCompleted;

        /// <summary>
        /// Handler list for CopyFileCompleted, kept separate from the cross-farm copy field below
        /// so that subscribers of one copy operation are not called for the other.
        /// </summary>
        private System.EventHandler<CopyFileCompletedEventArgs> copyFileCompleted;

        /// <summary>
        /// Handler list for the cross-farm list item copy. Its event args type is specific to this
        /// operation, so handlers for other operations cannot be attached here.
        /// </summary>
        private System.EventHandler<CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventArgs> copyListItemWithAttachmentsToAnotherFarmSiteCompleted;

        private System.EventHandler<DeleteAttachmentCompletedEventArgs> deleteAttachmentCompleted;

        private System.EventHandler<CopyFileToAnotherFarmSiteCompletedEventArgs> copyFileToAnotherFarmSiteCompleted;

        private System.EventHandler<LoadFolderItemsCompletedEventArgs> loadFolderItemsCompleted;

        /// <summary>
        /// Read by OnLoadCompleted. While it is null, a finished LoadAsync call raises nothing and
        /// its result or error is discarded.
        /// </summary>
        private System.EventHandler<LoadCompletedEventArgs> loadCompleted;

        /// <summary>
        /// Read by OnInsertRecordCompleted, which raises it with InsertRecordCompletedEventArgs
        /// built from the completion state.
        /// </summary>
        private System.EventHandler<InsertRecordCompletedEventArgs> insertRecordCompleted;

        private System.EventHandler<UpdateRecordCompletedEventArgs> updateRecordCompleted;

        /// <summary>
        /// Used by DeleteRecordsAsync completions. DeleteRecord and DeleteRecordsInAnotherFarm have
        /// their own fields, so handlers for one delete style never fire for the others.
        /// </summary>
        private System.EventHandler<DeleteRecordsCompletedEventArgs> deleteRecordsCompleted;

        private System.EventHandler<DeleteRecordsInAnotherFarmCompletedEventArgs> deleteRecordsInAnotherFarmCompleted;

        private System.EventHandler<DeleteRecordCompletedEventArgs> deleteRecordCompleted;

        /// <summary>
        /// Read by OnUpdateBatchCompleted. All commands of one UpdateBatchAsync call produce a
        /// single invocation of this list.
        /// </summary>
        private System.EventHandler<UpdateBatchCompletedEventArgs> updateBatchCompleted;

        /// <summary>
        /// Read by OnUploadInDocumentLibraryCompleted after the reply wrapper has been unwrapped to
        /// its ListItemResult.
        /// </summary>
        private System.EventHandler<UploadInDocumentLibraryCompletedEventArgs> uploadInDocumentLibraryCompleted;

        private System.EventHandler<GetTermsByTermSetCompletedEventArgs> getTermsByTermSetCompleted;

        private System.EventHandler<GetAllTermsCompletedEventArgs> getAllTermsCompleted;

        private System.EventHandler<GetBDCDataCompletedEventArgs> getBDCDataCompleted;

        private System.EventHandler<GetWebServiceDataCompletedEventArgs> getWebServiceDataCompleted;

        private System.EventHandler<GetWebServiceDataInJSONCompletedEventArgs> getWebServiceDataInJSONCompleted;

        private System.EventHandler<StoreCredentialsCompletedEventArgs> storeCredentialsCompleted;

        private System.EventHandler<GetStoredCredentialsCompletedEventArgs> getStoredCredentialsCompleted;

        /// <summary>
        /// GetFormDesignCompleted and GetFormDesignInXMlCompleted are distinct lists with distinct
        /// args types, so a subscriber to one is not notified for the other.
        /// </summary>
        private System.EventHandler<GetFormDesignCompletedEventArgs> getFormDesignCompleted;

        private System.EventHandler<GetFormDesignInXMlCompletedEventArgs> getFormDesignInXMlCompleted;

        /// <summary>
        /// The explicit accessors write straight to the private field, and the completion callbacks
        /// invoke that field directly. Adding the same handler twice stores it twice, and it then
        /// runs twice per completion.
        /// </summary>
        public event System.EventHandler<LoadUserProfileCompletedEventArgs> LoadUserProfileCompleted {
            add { loadUserProfileCompleted += value; }
            // Removing a handler takes out its last occurrence only. Removing a handler that was
            // never added leaves the field unchanged.
            remove { loadUserProfileCompleted -= value; }
        }

        public event System.EventHandler<CopyFileCompletedEventArgs> CopyFileCompleted {
            add { copyFileCompleted += value; }
            remove { copyFileCompleted -= value; }
        }
        
        public event System.EventHandler<CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventArgs> CopyListItemWithAttachmentsToAnotherFarmSiteCompleted {
            add { copyListItemWithAttachmentsToAnotherFarmSiteCompleted += value; }
            remove { copyListItemWithAttachmentsToAnotherFarmSiteCompleted -= value; }
        }
        
        public event System.EventHandler<DeleteAttachmentCompletedEventArgs> DeleteAttachmentCompleted {
            add { deleteAttachmentCompleted += value; }
            remove { deleteAttachmentCompleted -= value; }
        }
        
        public event System.EventHandler<CopyFileToAnotherFarmSiteCompletedEventArgs> CopyFileToAnotherFarmSiteCompleted {
            add { copyFileToAnotherFarmSiteCompleted += value; }
            remove { copyFileToAnotherFarmSiteCompleted -= value; }
        }
        
        public event System.EventHandler<LoadFolderItemsCompletedEventArgs> LoadFolderItemsCompleted {
            add { loadFolderItemsCompleted += value; }
            remove { loadFolderItemsCompleted -= value; }
        }
        
        /// <summary>
        /// Raised for LoadAsync completions with the client as sender. The args carry the results
        /// array, the error, the cancellation flag and the caller's user state.
        /// </summary>
        public event System.EventHandler<LoadCompletedEventArgs> LoadCompleted {
            add { loadCompleted += value; }
            remove { loadCompleted -= value; }
        }
        
        /// <summary>
        /// Raised after InsertRecordAsync finishes. A failed call still raises it, with the
        /// exception in the args' Error rather than thrown.
        /// </summary>
        public event System.EventHandler<InsertRecordCompletedEventArgs> InsertRecordCompleted {
            add { insertRecordCompleted += value; }
            remove { insertRecordCompleted -= value; }
        }
        
        public event System.EventHandler<UpdateRecordCompletedEventArgs> UpdateRecordCompleted {
            add { updateRecordCompleted += value; }
            remove { updateRecordCompleted -= value; }
        }
        
        public event System.EventHandler<DeleteRecordsCompletedEventArgs> DeleteRecordsCompleted {
            add { deleteRecordsCompleted += value; }
            remove { deleteRecordsCompleted -= value; }
        }
        
        public event System.EventHandler<DeleteRecordsInAnotherFarmCompletedEventArgs> DeleteRecordsInAnotherFarmCompleted {
            add { deleteRecordsInAnotherFarmCompleted += value; }
            remove { deleteRecordsInAnotherFarmCompleted -= value; }
        }
        
        public event System.EventHandler<DeleteRecordCompletedEventArgs> DeleteRecordCompleted {
            add { deleteRecordCompleted += value; }
            remove { deleteRecordCompleted -= value; }
        }
        
        /// <summary>
        /// Raised once per UpdateBatchAsync call, no matter how many commands the batch held.
        /// </summary>
        public event System.EventHandler<UpdateBatchCompletedEventArgs> UpdateBatchCompleted {
            add { updateBatchCompleted += value; }
            remove { updateBatchCompleted -= value; }
        }
        
        /// <summary>
        /// Raised when an UploadInDocumentLibraryAsync call completes, with args built from the
        /// unwrapped upload result.
        /// </summary>
        public event System.EventHandler<UploadInDocumentLibraryCompletedEventArgs> UploadInDocumentLibraryCompleted {
            add { uploadInDocumentLibraryCompleted += value; }
            remove { uploadInDocumentLibraryCompleted -= value; }
        }
        
        public event System.EventHandler<GetTermsByTermSetCompletedEventArgs> GetTermsByTermSetCompleted {
            add { getTermsByTermSetCompleted += value; }
            remove { getTermsByTermSetCompleted -= value; }
        }
        
        public event System.EventHandler<GetAllTermsCompletedEventArgs> GetAllTermsCompleted {
            add { getAllTermsCompleted += value; }
            remove { getAllTermsCompleted -= value; }
        }
        
        public event System.EventHandler<GetBDCDataCompletedEventArgs> GetBDCDataCompleted {
            add { getBDCDataCompleted += value; }
            remove { getBDCDataCompleted -= value; }
        }
        
        public event System.EventHandler<GetWebServiceDataCompletedEventArgs> GetWebServiceDataCompleted {
            add { getWebServiceDataCompleted += value; }
            remove { getWebServiceDataCompleted -= value; }
        }
        
        public event System.EventHandler<GetWebServiceDataInJSONCompletedEventArgs> GetWebServiceDataInJSONCompleted {
            add { getWebServiceDataInJSONCompleted += value; }
            remove { getWebServiceDataInJSONCompleted -= value; }
        }
        
        public event System.EventHandler<StoreCredentialsCompletedEventArgs> StoreCredentialsCompleted {
            add { storeCredentialsCompleted += value; }
            remove { storeCredentialsCompleted -= value; }
        }
        
        public event System.EventHandler<GetStoredCredentialsCompletedEventArgs> GetStoredCredentialsCompleted {
            add { getStoredCredentialsCompleted += value; }
            remove { getStoredCredentialsCompleted -= value; }
        }
        
        public event System.EventHandler<GetFormDesignCompletedEventArgs> GetFormDesignCompleted {
            add { getFormDesignCompleted += value; }
            remove { getFormDesignCompleted -= value; }
        }

        /// <summary>
        /// Last event in the set. Adding a new operation needs both a private field and a matching
        /// accessor pair like this one.
        /// </summary>
        public event System.EventHandler<GetFormDesignInXMlCompletedEventArgs> GetFormDesignInXMlCompleted {
            add { getFormDesignInXMlCompleted += value; }
            remove { getFormDesignInXMlCompleted -= value; }
        }
    }
}

#pragma warning restore 1591
