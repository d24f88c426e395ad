#pragma warning disable 1591

namespace BELRELIO.PowerForms.Lib.WSData {
    
    
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        
        private System.EventHandler<LoadUserProfileCompletedEventArgs> ct;

        private System.EventHandler<CopyFileCompletedEventArgs> cu;

        private System.EventHandler<CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventArgs> cv;

        private System.EventHandler<DeleteAttachmentCompletedEventArgs> cw;

        private System.EventHandler<CopyFileToAnotherFarmSiteCompletedEventArgs> cx;

        private System.EventHandler<LoadFolderItemsCompletedEventArgs> cy;

        private System.EventHandler<LoadCompletedEventArgs> cz;

        private System.EventHandler<InsertRecordCompletedEventArgs> da;

        private System.EventHandler<UpdateRecordCompletedEventArgs> db;

        private System.EventHandler<DeleteRecordsCompletedEventArgs> dc;

        private System.EventHandler<DeleteRecordsInAnotherFarmCompletedEventArgs> dd;

        private System.EventHandler<DeleteRecordCompletedEventArgs> de;

        private System.EventHandler<UpdateBatchCompletedEventArgs> df;

        private System.EventHandler<UploadInDocumentLibraryCompletedEventArgs> dg;

        private System.EventHandler<GetTermsByTermSetCompletedEventArgs> dh;

        private System.EventHandler<GetAllTermsCompletedEventArgs> di;

        private System.EventHandler<GetBDCDataCompletedEventArgs> dj;

        private System.EventHandler<GetWebServiceDataCompletedEventArgs> dk;

        private System.EventHandler<GetWebServiceDataInJSONCompletedEventArgs> dl;

        private System.EventHandler<StoreCredentialsCompletedEventArgs> dm;

        private System.EventHandler<GetStoredCredentialsCompletedEventArgs> dn;

        private System.EventHandler<GetFormDesignCompletedEventArgs> dp;

        private System.EventHandler<GetFormDesignInXMlCompletedEventArgs> dq;

        public event System.EventHandler<LoadUserProfileCompletedEventArgs> LoadUserProfileCompleted {
            add { ct += value; }
            remove { ct -= value; }
        }

        public event System.EventHandler<CopyFileCompletedEventArgs> CopyFileCompleted {
            add { cu += value; }
            remove { cu -= value; }
        }
        
        public event System.EventHandler<CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventArgs> CopyListItemWithAttachmentsToAnotherFarmSiteCompleted {
            add { cv += value; }
            remove { cv -= value; }
        }
        
        public event System.EventHandler<DeleteAttachmentCompletedEventArgs> DeleteAttachmentCompleted {
            add { cw += value; }
            remove { cw -= value; }
        }
        
        public event System.EventHandler<CopyFileToAnotherFarmSiteCompletedEventArgs> CopyFileToAnotherFarmSiteCompleted {
            add { cx += value; }
            remove { cx -= value; }
        }
        
        public event System.EventHandler<LoadFolderItemsCompletedEventArgs> LoadFolderItemsCompleted {
            add { cy += value; }
            remove { cy -= value; }
        }
        
        public event System.EventHandler<LoadCompletedEventArgs> LoadCompleted {
            add { cz += value; }
            remove { cz -= value; }
        }
        
        public event System.EventHandler<InsertRecordCompletedEventArgs> InsertRecordCompleted {
            add { da += value; }
            remove { da -= value; }
        }
        
        public event System.EventHandler<UpdateRecordCompletedEventArgs> UpdateRecordCompleted {
            add { db += value; }
            remove { db -= value; }
        }
        
        public event System.EventHandler<DeleteRecordsCompletedEventArgs> DeleteRecordsCompleted {
            add { dc += value; }
            remove { dc -= value; }
        }
        
        public event System.EventHandler<DeleteRecordsInAnotherFarmCompletedEventArgs> DeleteRecordsInAnotherFarmCompleted {
            add { dd += value; }
            remove { dd -= value; }
        }
        
        public event System.EventHandler<DeleteRecordCompletedEventArgs> DeleteRecordCompleted {
            add { de += value; }
            remove { de -= value; }
        }
        
        public event System.EventHandler<UpdateBatchCompletedEventArgs> UpdateBatchCompleted {
            add { df += value; }
            remove { df -= value; }
        }
        
        public event System.EventHandler<UploadInDocumentLibraryCompletedEventArgs> UploadInDocumentLibraryCompleted {
            add { dg += value; }
            remove { dg -= value; }
        }
        
        public event System.EventHandler<GetTermsByTermSetCompletedEventArgs> GetTermsByTermSetCompleted {
            add { dh += value; }
            remove { dh -= value; }
        }
        
        public event System.EventHandler<GetAllTermsCompletedEventArgs> GetAllTermsCompleted {
            add { di += value; }
            remove { di -= value; }
        }
        
        public event System.EventHandler<GetBDCDataCompletedEventArgs> GetBDCDataCompleted {
            add { dj += value; }
            remove { dj -= value; }
        }
        
        public event System.EventHandler<GetWebServiceDataCompletedEventArgs> GetWebServiceDataCompleted {
            add { dk += value; }
            remove { dk -= value; }
        }
        
        public event System.EventHandler<GetWebServiceDataInJSONCompletedEventArgs> GetWebServiceDataInJSONCompleted {
            add { dl += value; }
            remove { dl -= value; }
        }
        
        public event System.EventHandler<StoreCredentialsCompletedEventArgs> StoreCredentialsCompleted {
            add { dm += value; }
            remove { dm -= value; }
        }
        
        public event System.EventHandler<GetStoredCredentialsCompletedEventArgs> GetStoredCredentialsCompleted {
            add { dn += value; }
            remove { dn -= value; }
        }
        
        public event System.EventHandler<GetFormDesignCompletedEventArgs> GetFormDesignCompleted {
            add { dp += value; }
            remove { dp -= value; }
        }

        public event System.EventHandler<GetFormDesignInXMlCompletedEventArgs> GetFormDesignInXMlCompleted {
            add { dq += value; }
            remove { dq -= value; }
        }
    }
}

#pragma warning restore 1591
