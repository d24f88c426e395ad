namespace BELRELIO.PowerForms.Lib.WSData {
    using System;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        private BeginOperationDelegate onBeginLoadRecordDelegate;

        private EndOperationDelegate onEndLoadRecordDelegate;

        private System.Threading.SendOrPostCallback onLoadRecordCompletedDelegate;

        private BeginOperationDelegate onBeginLoadRecordAttachmentsDelegate;

        private EndOperationDelegate onEndLoadRecordAttachmentsDelegate;

        private System.Threading.SendOrPostCallback onLoadRecordAttachmentsCompletedDelegate;

        private BeginOperationDelegate onBeginAddRecordAttachmentDelegate;

        private EndOperationDelegate onEndAddRecordAttachmentDelegate;

        private System.Threading.SendOrPostCallback onAddRecordAttachmentCompletedDelegate;

        private BeginOperationDelegate onBeginGetFieldValueHistoryDelegate;

        private EndOperationDelegate onEndGetFieldValueHistoryDelegate;

        private System.Threading.SendOrPostCallback onGetFieldValueHistoryCompletedDelegate;

        private BeginOperationDelegate onBeginLoadRecordHistoryDelegate;

        private EndOperationDelegate onEndLoadRecordHistoryDelegate;

        private System.Threading.SendOrPostCallback onLoadRecordHistoryCompletedDelegate;

        private BeginOperationDelegate onBeginLoadAllDelegate;

        private EndOperationDelegate onEndLoadAllDelegate;

        private System.Threading.SendOrPostCallback onLoadAllCompletedDelegate;

        private BeginOperationDelegate onBeginLoadAggregatedDelegate;

        private EndOperationDelegate onEndLoadAggregatedDelegate;

        private System.Threading.SendOrPostCallback onLoadAggregatedCompletedDelegate;

        private BeginOperationDelegate onBeginLoadCountByFieldNameAndValueDelegate;

        private EndOperationDelegate onEndLoadCountByFieldNameAndValueDelegate;

        private System.Threading.SendOrPostCallback onLoadCountByFieldNameAndValueCompletedDelegate;

        private BeginOperationDelegate onBeginLoadUserProfilesDelegate;

        private EndOperationDelegate onEndLoadUserProfilesDelegate;

        private System.Threading.SendOrPostCallback onLoadUserProfilesCompletedDelegate;

        private BeginOperationDelegate onBeginLoadUserProfileDelegate;

        private EndOperationDelegate onEndLoadUserProfileDelegate;

        private System.Threading.SendOrPostCallback onLoadUserProfileCompletedDelegate;

        private BeginOperationDelegate onBeginCopyFileDelegate;

        private EndOperationDelegate onEndCopyFileDelegate;

        private System.Threading.SendOrPostCallback onCopyFileCompletedDelegate;

        private BeginOperationDelegate onBeginCopyListItemWithAttachmentsToAnotherFarmSiteDelegate;

        private EndOperationDelegate onEndCopyListItemWithAttachmentsToAnotherFarmSiteDelegate;

        private System.Threading.SendOrPostCallback onCopyListItemWithAttachmentsToAnotherFarmSiteCompletedDelegate;

        private BeginOperationDelegate onBeginDeleteAttachmentDelegate;

        private EndOperationDelegate onEndDeleteAttachmentDelegate;

        private System.Threading.SendOrPostCallback onDeleteAttachmentCompletedDelegate;

        private BeginOperationDelegate onBeginCopyFileToAnotherFarmSiteDelegate;

        private EndOperationDelegate onEndCopyFileToAnotherFarmSiteDelegate;

        private System.Threading.SendOrPostCallback onCopyFileToAnotherFarmSiteCompletedDelegate;

        private BeginOperationDelegate onBeginLoadFolderItemsDelegate;

        private EndOperationDelegate onEndLoadFolderItemsDelegate;

        private System.Threading.SendOrPostCallback onLoadFolderItemsCompletedDelegate;

        private BeginOperationDelegate onBeginLoadDelegate;

        private EndOperationDelegate onEndLoadDelegate;

        private System.Threading.SendOrPostCallback onLoadCompletedDelegate;

        private BeginOperationDelegate onBeginInsertRecordDelegate;

        private EndOperationDelegate onEndInsertRecordDelegate;

        private System.Threading.SendOrPostCallback onInsertRecordCompletedDelegate;

        private BeginOperationDelegate onBeginUpdateRecordDelegate;

        private EndOperationDelegate onEndUpdateRecordDelegate;

        private System.Threading.SendOrPostCallback onUpdateRecordCompletedDelegate;

        private BeginOperationDelegate onBeginDeleteRecordsDelegate;

        private EndOperationDelegate onEndDeleteRecordsDelegate;

        private System.Threading.SendOrPostCallback onDeleteRecordsCompletedDelegate;

        private BeginOperationDelegate onBeginDeleteRecordsInAnotherFarmDelegate;

        private EndOperationDelegate onEndDeleteRecordsInAnotherFarmDelegate;

        private System.Threading.SendOrPostCallback onDeleteRecordsInAnotherFarmCompletedDelegate;

        private BeginOperationDelegate onBeginDeleteRecordDelegate;

        private EndOperationDelegate onEndDeleteRecordDelegate;

        private System.Threading.SendOrPostCallback onDeleteRecordCompletedDelegate;

        private BeginOperationDelegate onBeginUpdateBatchDelegate;

        private EndOperationDelegate onEndUpdateBatchDelegate;

        private System.Threading.SendOrPostCallback onUpdateBatchCompletedDelegate;

        private BeginOperationDelegate onBeginUploadInDocumentLibraryDelegate;

        private EndOperationDelegate onEndUploadInDocumentLibraryDelegate;

        private System.Threading.SendOrPostCallback onUploadInDocumentLibraryCompletedDelegate;

        private BeginOperationDelegate onBeginGetTermsByTermSetDelegate;

        private EndOperationDelegate onEndGetTermsByTermSetDelegate;

        private System.Threading.SendOrPostCallback onGetTermsByTermSetCompletedDelegate;

        private BeginOperationDelegate onBeginGetAllTermsDelegate;

        private EndOperationDelegate onEndGetAllTermsDelegate;

        private System.Threading.SendOrPostCallback onGetAllTermsCompletedDelegate;

        private BeginOperationDelegate onBeginGetBDCDataDelegate;

        private EndOperationDelegate onEndGetBDCDataDelegate;

        private System.Threading.SendOrPostCallback onGetBDCDataCompletedDelegate;

        private BeginOperationDelegate onBeginGetWebServiceDataDelegate;

        private EndOperationDelegate onEndGetWebServiceDataDelegate;

        private System.Threading.SendOrPostCallback onGetWebServiceDataCompletedDelegate;

        private BeginOperationDelegate onBeginGetWebServiceDataInJSONDelegate;

        private EndOperationDelegate onEndGetWebServiceDataInJSONDelegate;

        private System.Threading.SendOrPostCallback onGetWebServiceDataInJSONCompletedDelegate;

        private BeginOperationDelegate onBeginStoreCredentialsDelegate;

        private EndOperationDelegate onEndStoreCredentialsDelegate;

        private System.Threading.SendOrPostCallback onStoreCredentialsCompletedDelegate;

        private BeginOperationDelegate onBeginGetStoredCredentialsDelegate;

        private EndOperationDelegate onEndGetStoredCredentialsDelegate;

        private System.Threading.SendOrPostCallback onGetStoredCredentialsCompletedDelegate;

        private BeginOperationDelegate onBeginGetFormDesignDelegate;

        private EndOperationDelegate onEndGetFormDesignDelegate;

        private System.Threading.SendOrPostCallback onGetFormDesignCompletedDelegate;

        private BeginOperationDelegate onBeginGetFormDesignInXMlDelegate;

        private EndOperationDelegate onEndGetFormDesignInXMlDelegate;

        private System.Threading.SendOrPostCallback onGetFormDesignInXMlCompletedDelegate;

        private BeginOperationDelegate onBeginGetFormDesignIntDelegate;

        private EndOperationDelegate onEndGetFormDesignIntDelegate;

        private System.Threading.SendOrPostCallback onGetFormDesignIntCompletedDelegate;

        private BeginOperationDelegate onBeginGetAllCustomizationsDelegate;

        private EndOperationDelegate onEndGetAllCustomizationsDelegate;

        private System.Threading.SendOrPostCallback onGetAllCustomizationsCompletedDelegate;

        private BeginOperationDelegate onBeginParseFormTemplateDelegate;

        private EndOperationDelegate onEndParseFormTemplateDelegate;

        private System.Threading.SendOrPostCallback onParseFormTemplateCompletedDelegate;

        private BeginOperationDelegate onBeginSaveFormDesignDelegate;

        private EndOperationDelegate onEndSaveFormDesignDelegate;

        private System.Threading.SendOrPostCallback onSaveFormDesignCompletedDelegate;

        private BeginOperationDelegate onBeginGetFormDesignXMLDelegate;

        private EndOperationDelegate onEndGetFormDesignXMLDelegate;

        private System.Threading.SendOrPostCallback onGetFormDesignXMLCompletedDelegate;

        private BeginOperationDelegate onBeginGetDashboardDesignDelegate;

        private EndOperationDelegate onEndGetDashboardDesignDelegate;

        private System.Threading.SendOrPostCallback onGetDashboardDesignCompletedDelegate;

        private BeginOperationDelegate onBeginOpenDelegate;

        private EndOperationDelegate onEndOpenDelegate;

        private System.Threading.SendOrPostCallback onOpenCompletedDelegate;

        private BeginOperationDelegate onBeginCloseDelegate;

        private EndOperationDelegate onEndCloseDelegate;

        private System.Threading.SendOrPostCallback onCloseCompletedDelegate;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadRecordCompletedEventArgs> LoadRecordCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadRecordAttachmentsCompletedEventArgs> LoadRecordAttachmentsCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.AddRecordAttachmentCompletedEventArgs> AddRecordAttachmentCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.GetFieldValueHistoryCompletedEventArgs> GetFieldValueHistoryCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadRecordHistoryCompletedEventArgs> LoadRecordHistoryCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadAllCompletedEventArgs> LoadAllCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadAggregatedCompletedEventArgs> LoadAggregatedCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadCountByFieldNameAndValueCompletedEventArgs> LoadCountByFieldNameAndValueCompleted;

        /// <remarks/>
        public event System.EventHandler<BELRELIO.PowerForms.Lib.WSData.LoadUserProfilesCompletedEventArgs> LoadUserProfilesCompleted;

        /// <remarks/>
        public System.Net.CookieContainer CookieContainer {
            get {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = this.InnerChannel.GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    return httpCookieContainerManager.CookieContainer;
                }
                else {
                    return null;
                }
            }
            set {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = this.InnerChannel.GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    httpCookieContainerManager.CookieContainer = value;
                }
                else {
                    throw new System.InvalidOperationException("Unable to set the CookieContainer. Please make sure the binding contains an HttpC" +
                            "ookieContainerBindingElement.");
                }
            }
        }

        // No ServiceReferences.ClientConfig on the desktop: the binding and address it gave, relative addresses resolved as against the host.
        public DataServicesSoapClient() : 
                base(BELRELIO.PowerForms.Lib.Utils.CreateServiceBinding(LibrarySettings.WebServicesUrl), new System.ServiceModel.EndpointAddress(new System.Uri(new System.Uri("http://localhost/"), LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx"))) {
        }

        public DataServicesSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }

        public DataServicesSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public DataServicesSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }

        public DataServicesSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
    }
}
