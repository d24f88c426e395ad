namespace BELRELIO.PowerWebForms.PWFWebServices {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Web.Services;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="DataServicesSoap", Namespace="http://forms-services.example/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(FormControl[]))]
    public class DataServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private System.Threading.SendOrPostCallback LoadRecordOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadRecordAttachmentsOperationCompleted;
        
        private System.Threading.SendOrPostCallback AddRecordAttachmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFieldValueHistoryOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadRecordHistoryOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadAggregatedOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadCountByFieldNameAndValueOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadUserProfilesOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadUserProfileOperationCompleted;
        
        private System.Threading.SendOrPostCallback CopyFileOperationCompleted;
        
        private System.Threading.SendOrPostCallback CopyListItemWithAttachmentsToAnotherFarmSiteOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteAttachmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback CopyFileToAnotherFarmSiteOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadOperationCompleted;
        
        private System.Threading.SendOrPostCallback InsertRecordOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateRecordOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteRecordsOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteRecordOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateBatchOperationCompleted;
        
        private System.Threading.SendOrPostCallback UploadInDocumentLibraryOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTermsByTermSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllTermsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetBDCDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetWebServiceDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetWebServiceDataInJSONOperationCompleted;
        
        private System.Threading.SendOrPostCallback StoreCredentialsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetStoredCredentialsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFormDesignOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllCustomizationsOperationCompleted;
        
        private System.Threading.SendOrPostCallback ParseFormTemplateOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveFormDesignOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFormDesignXMLOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDashboardDesignOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
        public DataServices() {
            this.Url = global::BELRELIO.PowerWebForms.Properties.Settings.Default.BELRELIO_PowerWebForms_PWFWebServices_DataServices;
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }
        
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public event LoadRecordCompletedEventHandler LoadRecordCompleted;
        
        public event LoadRecordAttachmentsCompletedEventHandler LoadRecordAttachmentsCompleted;
        
        public event AddRecordAttachmentCompletedEventHandler AddRecordAttachmentCompleted;
        
        public event GetFieldValueHistoryCompletedEventHandler GetFieldValueHistoryCompleted;
        
        public event LoadRecordHistoryCompletedEventHandler LoadRecordHistoryCompleted;
        
        public event LoadAllCompletedEventHandler LoadAllCompleted;
        
        public event LoadAggregatedCompletedEventHandler LoadAggregatedCompleted;
        
        public event LoadCountByFieldNameAndValueCompletedEventHandler LoadCountByFieldNameAndValueCompleted;
        
        public event LoadUserProfilesCompletedEventHandler LoadUserProfilesCompleted;
        
        public event LoadUserProfileCompletedEventHandler LoadUserProfileCompleted;
        
        public event CopyFileCompletedEventHandler CopyFileCompleted;
        
        public event CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventHandler CopyListItemWithAttachmentsToAnotherFarmSiteCompleted;
        
        public event DeleteAttachmentCompletedEventHandler DeleteAttachmentCompleted;
        
        public event CopyFileToAnotherFarmSiteCompletedEventHandler CopyFileToAnotherFarmSiteCompleted;
        
        public event LoadCompletedEventHandler LoadCompleted;
        
        public event InsertRecordCompletedEventHandler InsertRecordCompleted;
        
        public event UpdateRecordCompletedEventHandler UpdateRecordCompleted;
        
        public event DeleteRecordsCompletedEventHandler DeleteRecordsCompleted;
        
        public event DeleteRecordCompletedEventHandler DeleteRecordCompleted;
        
        public event UpdateBatchCompletedEventHandler UpdateBatchCompleted;
        
        public event UploadInDocumentLibraryCompletedEventHandler UploadInDocumentLibraryCompleted;
        
        public event GetTermsByTermSetCompletedEventHandler GetTermsByTermSetCompleted;
        
        public event GetAllTermsCompletedEventHandler GetAllTermsCompleted;
        
        public event GetBDCDataCompletedEventHandler GetBDCDataCompleted;
        
        public event GetWebServiceDataCompletedEventHandler GetWebServiceDataCompleted;
        
        public event GetWebServiceDataInJSONCompletedEventHandler GetWebServiceDataInJSONCompleted;
        
        public event StoreCredentialsCompletedEventHandler StoreCredentialsCompleted;
        
        public event GetStoredCredentialsCompletedEventHandler GetStoredCredentialsCompleted;
        
        public event GetFormDesignCompletedEventHandler GetFormDesignCompleted;
        
        public event GetAllCustomizationsCompletedEventHandler GetAllCustomizationsCompleted;
        
        public event ParseFormTemplateCompletedEventHandler ParseFormTemplateCompleted;
        
        public event SaveFormDesignCompletedEventHandler SaveFormDesignCompleted;
        
        public event GetFormDesignXMLCompletedEventHandler GetFormDesignXMLCompleted;
        
        public event GetDashboardDesignCompletedEventHandler GetDashboardDesignCompleted;
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadRecord", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult LoadRecord(string ListUrl, string ListIdOrName, string ID, int versionNo) {
            object[] results = this.Invoke("LoadRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        versionNo});
            return ((ListItemResult)(results[0]));
        }
        
        public void LoadRecordAsync(string ListUrl, string ListIdOrName, string ID, int versionNo) {
            this.LoadRecordAsync(ListUrl, ListIdOrName, ID, versionNo, null);
        }
        
        public void LoadRecordAsync(string ListUrl, string ListIdOrName, string ID, int versionNo, object userState) {
            if ((this.LoadRecordOperationCompleted == null)) {
                this.LoadRecordOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadRecordOperationCompleted);
            }
            this.InvokeAsync("LoadRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        versionNo}, this.LoadRecordOperationCompleted, userState);
        }
        
        private void OnLoadRecordOperationCompleted(object arg) {
            if ((this.LoadRecordCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadRecordCompleted(this, new LoadRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadRecordAttachments", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AttachmentsResult LoadRecordAttachments(string ListUrl, string ListIdOrName, string ID) {
            object[] results = this.Invoke("LoadRecordAttachments", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID});
            return ((AttachmentsResult)(results[0]));
        }
        
        public void LoadRecordAttachmentsAsync(string ListUrl, string ListIdOrName, string ID) {
            this.LoadRecordAttachmentsAsync(ListUrl, ListIdOrName, ID, null);
        }
        
        public void LoadRecordAttachmentsAsync(string ListUrl, string ListIdOrName, string ID, object userState) {
            if ((this.LoadRecordAttachmentsOperationCompleted == null)) {
                this.LoadRecordAttachmentsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadRecordAttachmentsOperationCompleted);
            }
            this.InvokeAsync("LoadRecordAttachments", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID}, this.LoadRecordAttachmentsOperationCompleted, userState);
        }
        
        private void OnLoadRecordAttachmentsOperationCompleted(object arg) {
            if ((this.LoadRecordAttachmentsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadRecordAttachmentsCompleted(this, new LoadRecordAttachmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/AddRecordAttachment", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public VoidResult AddRecordAttachment(string ListUrl, string ListIdOrName, string ID, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] data, string filename) {
            object[] results = this.Invoke("AddRecordAttachment", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        data,
                        filename});
            return ((VoidResult)(results[0]));
        }
        
        public void AddRecordAttachmentAsync(string ListUrl, string ListIdOrName, string ID, byte[] data, string filename) {
            this.AddRecordAttachmentAsync(ListUrl, ListIdOrName, ID, data, filename, null);
        }
        
        public void AddRecordAttachmentAsync(string ListUrl, string ListIdOrName, string ID, byte[] data, string filename, object userState) {
            if ((this.AddRecordAttachmentOperationCompleted == null)) {
                this.AddRecordAttachmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddRecordAttachmentOperationCompleted);
            }
            this.InvokeAsync("AddRecordAttachment", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        data,
                        filename}, this.AddRecordAttachmentOperationCompleted, userState);
        }
        
        private void OnAddRecordAttachmentOperationCompleted(object arg) {
            if ((this.AddRecordAttachmentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddRecordAttachmentCompleted(this, new AddRecordAttachmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetFieldValueHistory", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemValueHistory[] GetFieldValueHistory(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending) {
            object[] results = this.Invoke("GetFieldValueHistory", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        fieldName,
                        count,
                        dateDescending});
            return ((ListItemValueHistory[])(results[0]));
        }
        
        public void GetFieldValueHistoryAsync(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending) {
            this.GetFieldValueHistoryAsync(ListUrl, ListIdOrName, ID, fieldName, count, dateDescending, null);
        }
        
        public void GetFieldValueHistoryAsync(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending, object userState) {
            if ((this.GetFieldValueHistoryOperationCompleted == null)) {
                this.GetFieldValueHistoryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetFieldValueHistoryOperationCompleted);
            }
            this.InvokeAsync("GetFieldValueHistory", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        fieldName,
                        count,
                        dateDescending}, this.GetFieldValueHistoryOperationCompleted, userState);
        }
        
        private void OnGetFieldValueHistoryOperationCompleted(object arg) {
            if ((this.GetFieldValueHistoryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetFieldValueHistoryCompleted(this, new GetFieldValueHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadRecordHistory", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult LoadRecordHistory(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending) {
            object[] results = this.Invoke("LoadRecordHistory", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        fieldNames,
                        count,
                        dateDescending});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadRecordHistoryAsync(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending) {
            this.LoadRecordHistoryAsync(ListUrl, ListIdOrName, ID, fieldNames, count, dateDescending, null);
        }
        
        public void LoadRecordHistoryAsync(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending, object userState) {
            if ((this.LoadRecordHistoryOperationCompleted == null)) {
                this.LoadRecordHistoryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadRecordHistoryOperationCompleted);
            }
            this.InvokeAsync("LoadRecordHistory", new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        fieldNames,
                        count,
                        dateDescending}, this.LoadRecordHistoryOperationCompleted, userState);
        }
        
        private void OnLoadRecordHistoryOperationCompleted(object arg) {
            if ((this.LoadRecordHistoryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadRecordHistoryCompleted(this, new LoadRecordHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadAll", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult LoadAll(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending) {
            object[] results = this.Invoke("LoadAll", new object[] {
                        ListUrl,
                        ListIdOrName,
                        viewIdOrName,
                        sortField,
                        sortAscending});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadAllAsync(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending) {
            this.LoadAllAsync(ListUrl, ListIdOrName, viewIdOrName, sortField, sortAscending, null);
        }
        
        public void LoadAllAsync(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending, object userState) {
            if ((this.LoadAllOperationCompleted == null)) {
                this.LoadAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadAllOperationCompleted);
            }
            this.InvokeAsync("LoadAll", new object[] {
                        ListUrl,
                        ListIdOrName,
                        viewIdOrName,
                        sortField,
                        sortAscending}, this.LoadAllOperationCompleted, userState);
        }
        
        private void OnLoadAllOperationCompleted(object arg) {
            if ((this.LoadAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadAllCompleted(this, new LoadAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadAggregated", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult LoadAggregated(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending) {
            object[] results = this.Invoke("LoadAggregated", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        GroupByFields,
                        SummaryFields,
                        viewIdOrName,
                        sortField,
                        sortAscending});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadAggregatedAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending) {
            this.LoadAggregatedAsync(ListUrl, ListIdOrName, Specs, GroupByFields, SummaryFields, viewIdOrName, sortField, sortAscending, null);
        }
        
        public void LoadAggregatedAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending, object userState) {
            if ((this.LoadAggregatedOperationCompleted == null)) {
                this.LoadAggregatedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadAggregatedOperationCompleted);
            }
            this.InvokeAsync("LoadAggregated", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        GroupByFields,
                        SummaryFields,
                        viewIdOrName,
                        sortField,
                        sortAscending}, this.LoadAggregatedOperationCompleted, userState);
        }
        
        private void OnLoadAggregatedOperationCompleted(object arg) {
            if ((this.LoadAggregatedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadAggregatedCompleted(this, new LoadAggregatedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadCountByFieldNameAndValue", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult LoadCountByFieldNameAndValue(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending) {
            object[] results = this.Invoke("LoadCountByFieldNameAndValue", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        GroupByFields,
                        viewIdOrName,
                        sortField,
                        sortAscending});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadCountByFieldNameAndValueAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending) {
            this.LoadCountByFieldNameAndValueAsync(ListUrl, ListIdOrName, Specs, GroupByFields, viewIdOrName, sortField, sortAscending, null);
        }
        
        public void LoadCountByFieldNameAndValueAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending, object userState) {
            if ((this.LoadCountByFieldNameAndValueOperationCompleted == null)) {
                this.LoadCountByFieldNameAndValueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadCountByFieldNameAndValueOperationCompleted);
            }
            this.InvokeAsync("LoadCountByFieldNameAndValue", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        GroupByFields,
                        viewIdOrName,
                        sortField,
                        sortAscending}, this.LoadCountByFieldNameAndValueOperationCompleted, userState);
        }
        
        private void OnLoadCountByFieldNameAndValueOperationCompleted(object arg) {
            if ((this.LoadCountByFieldNameAndValueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadCountByFieldNameAndValueCompleted(this, new LoadCountByFieldNameAndValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadUserProfiles", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult LoadUserProfiles(string SiteUrl, SearchSpec[] Specs, string[] FieldNames) {
            object[] results = this.Invoke("LoadUserProfiles", new object[] {
                        SiteUrl,
                        Specs,
                        FieldNames});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadUserProfilesAsync(string SiteUrl, SearchSpec[] Specs, string[] FieldNames) {
            this.LoadUserProfilesAsync(SiteUrl, Specs, FieldNames, null);
        }
        
        public void LoadUserProfilesAsync(string SiteUrl, SearchSpec[] Specs, string[] FieldNames, object userState) {
            if ((this.LoadUserProfilesOperationCompleted == null)) {
                this.LoadUserProfilesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadUserProfilesOperationCompleted);
            }
            this.InvokeAsync("LoadUserProfiles", new object[] {
                        SiteUrl,
                        Specs,
                        FieldNames}, this.LoadUserProfilesOperationCompleted, userState);
        }
        
        private void OnLoadUserProfilesOperationCompleted(object arg) {
            if ((this.LoadUserProfilesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadUserProfilesCompleted(this, new LoadUserProfilesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/LoadUserProfile", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult LoadUserProfile(string SiteUrl, string AccountName, string UserID) {
            object[] results = this.Invoke("LoadUserProfile", new object[] {
                        SiteUrl,
                        AccountName,
                        UserID});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadUserProfileAsync(string SiteUrl, string AccountName, string UserID) {
            this.LoadUserProfileAsync(SiteUrl, AccountName, UserID, null);
        }
        
        public void LoadUserProfileAsync(string SiteUrl, string AccountName, string UserID, object userState) {
            if ((this.LoadUserProfileOperationCompleted == null)) {
                this.LoadUserProfileOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadUserProfileOperationCompleted);
            }
            this.InvokeAsync("LoadUserProfile", new object[] {
                        SiteUrl,
                        AccountName,
                        UserID}, this.LoadUserProfileOperationCompleted, userState);
        }
        
        private void OnLoadUserProfileOperationCompleted(object arg) {
            if ((this.LoadUserProfileCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadUserProfileCompleted(this, new LoadUserProfileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/CopyFile", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult CopyFile(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite) {
            object[] results = this.Invoke("CopyFile", new object[] {
                        sourceUrl,
                        sourceList,
                        docID,
                        targetUrl,
                        targetList,
                        targetFolder,
                        targetFileName,
                        attributes,
                        overwrite});
            return ((ListItemResult)(results[0]));
        }
        
        public void CopyFileAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite) {
            this.CopyFileAsync(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, null);
        }
        
        public void CopyFileAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, object userState) {
            if ((this.CopyFileOperationCompleted == null)) {
                this.CopyFileOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCopyFileOperationCompleted);
            }
            this.InvokeAsync("CopyFile", new object[] {
                        sourceUrl,
                        sourceList,
                        docID,
                        targetUrl,
                        targetList,
                        targetFolder,
                        targetFileName,
                        attributes,
                        overwrite}, this.CopyFileOperationCompleted, userState);
        }
        
        private void OnCopyFileOperationCompleted(object arg) {
            if ((this.CopyFileCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CopyFileCompleted(this, new CopyFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/CopyListItemWithAttachmentsToAnotherFarmSite", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult CopyListItemWithAttachmentsToAnotherFarmSite(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName) {
            object[] results = this.Invoke("CopyListItemWithAttachmentsToAnotherFarmSite", new object[] {
                        sourceUrl,
                        sourceList,
                        itemID,
                        targetUrl,
                        targetList,
                        attributes,
                        matchingFieldName,
                        matchingFieldValue,
                        credentialsName});
            return ((ListItemResult)(results[0]));
        }
        
        public void CopyListItemWithAttachmentsToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName) {
            this.CopyListItemWithAttachmentsToAnotherFarmSiteAsync(sourceUrl, sourceList, itemID, targetUrl, targetList, attributes, matchingFieldName, matchingFieldValue, credentialsName, null);
        }
        
        public void CopyListItemWithAttachmentsToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName, object userState) {
            if ((this.CopyListItemWithAttachmentsToAnotherFarmSiteOperationCompleted == null)) {
                this.CopyListItemWithAttachmentsToAnotherFarmSiteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCopyListItemWithAttachmentsToAnotherFarmSiteOperationCompleted);
            }
            this.InvokeAsync("CopyListItemWithAttachmentsToAnotherFarmSite", new object[] {
                        sourceUrl,
                        sourceList,
                        itemID,
                        targetUrl,
                        targetList,
                        attributes,
                        matchingFieldName,
                        matchingFieldValue,
                        credentialsName}, this.CopyListItemWithAttachmentsToAnotherFarmSiteOperationCompleted, userState);
        }
        
        private void OnCopyListItemWithAttachmentsToAnotherFarmSiteOperationCompleted(object arg) {
            if ((this.CopyListItemWithAttachmentsToAnotherFarmSiteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CopyListItemWithAttachmentsToAnotherFarmSiteCompleted(this, new CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/DeleteAttachment", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public BoolResult DeleteAttachment(string sourceUrl, string sourceList, string itemID, string filename) {
            object[] results = this.Invoke("DeleteAttachment", new object[] {
                        sourceUrl,
                        sourceList,
                        itemID,
                        filename});
            return ((BoolResult)(results[0]));
        }
        
        public void DeleteAttachmentAsync(string sourceUrl, string sourceList, string itemID, string filename) {
            this.DeleteAttachmentAsync(sourceUrl, sourceList, itemID, filename, null);
        }
        
        public void DeleteAttachmentAsync(string sourceUrl, string sourceList, string itemID, string filename, object userState) {
            if ((this.DeleteAttachmentOperationCompleted == null)) {
                this.DeleteAttachmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteAttachmentOperationCompleted);
            }
            this.InvokeAsync("DeleteAttachment", new object[] {
                        sourceUrl,
                        sourceList,
                        itemID,
                        filename}, this.DeleteAttachmentOperationCompleted, userState);
        }
        
        private void OnDeleteAttachmentOperationCompleted(object arg) {
            if ((this.DeleteAttachmentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteAttachmentCompleted(this, new DeleteAttachmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/CopyFileToAnotherFarmSite", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult CopyFileToAnotherFarmSite(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName) {
            object[] results = this.Invoke("CopyFileToAnotherFarmSite", new object[] {
                        sourceUrl,
                        sourceList,
                        docID,
                        targetUrl,
                        targetList,
                        targetFolder,
                        targetFileName,
                        attributes,
                        overwrite,
                        credentialsName});
            return ((ListItemResult)(results[0]));
        }
        
        public void CopyFileToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName) {
            this.CopyFileToAnotherFarmSiteAsync(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, credentialsName, null);
        }
        
        public void CopyFileToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName, object userState) {
            if ((this.CopyFileToAnotherFarmSiteOperationCompleted == null)) {
                this.CopyFileToAnotherFarmSiteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCopyFileToAnotherFarmSiteOperationCompleted);
            }
            this.InvokeAsync("CopyFileToAnotherFarmSite", new object[] {
                        sourceUrl,
                        sourceList,
                        docID,
                        targetUrl,
                        targetList,
                        targetFolder,
                        targetFileName,
                        attributes,
                        overwrite,
                        credentialsName}, this.CopyFileToAnotherFarmSiteOperationCompleted, userState);
        }
        
        private void OnCopyFileToAnotherFarmSiteOperationCompleted(object arg) {
            if ((this.CopyFileToAnotherFarmSiteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CopyFileToAnotherFarmSiteCompleted(this, new CopyFileToAnotherFarmSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/Load", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult Load(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit) {
            object[] results = this.Invoke("Load", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        FieldNames,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        rowLimit});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void LoadAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit) {
            this.LoadAsync(ListUrl, ListIdOrName, Specs, FieldNames, viewIdOrName, sortField, sortAscending, rowLimit, null);
        }
        
        public void LoadAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit, object userState) {
            if ((this.LoadOperationCompleted == null)) {
                this.LoadOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadOperationCompleted);
            }
            this.InvokeAsync("Load", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        FieldNames,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        rowLimit}, this.LoadOperationCompleted, userState);
        }
        
        private void OnLoadOperationCompleted(object arg) {
            if ((this.LoadCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadCompleted(this, new LoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/InsertRecord", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult InsertRecord(string ListUrl, string ListIdOrName, ListItem Item, string FolderName, string fsObjectType) {
            object[] results = this.Invoke("InsertRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item,
                        FolderName,
                        fsObjectType});
            return ((ListItemResult)(results[0]));
        }
        
        public void InsertRecordAsync(string ListUrl, string ListIdOrName, ListItem Item, string FolderName, string fsObjectType) {
            this.InsertRecordAsync(ListUrl, ListIdOrName, Item, FolderName, fsObjectType, null);
        }
        
        public void InsertRecordAsync(string ListUrl, string ListIdOrName, ListItem Item, string FolderName, string fsObjectType, object userState) {
            if ((this.InsertRecordOperationCompleted == null)) {
                this.InsertRecordOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInsertRecordOperationCompleted);
            }
            this.InvokeAsync("InsertRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item,
                        FolderName,
                        fsObjectType}, this.InsertRecordOperationCompleted, userState);
        }
        
        private void OnInsertRecordOperationCompleted(object arg) {
            if ((this.InsertRecordCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InsertRecordCompleted(this, new InsertRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/UpdateRecord", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult UpdateRecord(string ListUrl, string ListIdOrName, ListItem Item) {
            object[] results = this.Invoke("UpdateRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item});
            return ((ListItemResult)(results[0]));
        }
        
        public void UpdateRecordAsync(string ListUrl, string ListIdOrName, ListItem Item) {
            this.UpdateRecordAsync(ListUrl, ListIdOrName, Item, null);
        }
        
        public void UpdateRecordAsync(string ListUrl, string ListIdOrName, ListItem Item, object userState) {
            if ((this.UpdateRecordOperationCompleted == null)) {
                this.UpdateRecordOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateRecordOperationCompleted);
            }
            this.InvokeAsync("UpdateRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item}, this.UpdateRecordOperationCompleted, userState);
        }
        
        private void OnUpdateRecordOperationCompleted(object arg) {
            if ((this.UpdateRecordCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateRecordCompleted(this, new UpdateRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/DeleteRecords", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public VoidResult DeleteRecords(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount) {
            object[] results = this.Invoke("DeleteRecords", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        MaxCount});
            return ((VoidResult)(results[0]));
        }
        
        public void DeleteRecordsAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount) {
            this.DeleteRecordsAsync(ListUrl, ListIdOrName, Specs, viewIdOrName, sortField, sortAscending, MaxCount, null);
        }
        
        public void DeleteRecordsAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount, object userState) {
            if ((this.DeleteRecordsOperationCompleted == null)) {
                this.DeleteRecordsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteRecordsOperationCompleted);
            }
            this.InvokeAsync("DeleteRecords", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        MaxCount}, this.DeleteRecordsOperationCompleted, userState);
        }
        
        private void OnDeleteRecordsOperationCompleted(object arg) {
            if ((this.DeleteRecordsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteRecordsCompleted(this, new DeleteRecordsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/DeleteRecord", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public VoidResult DeleteRecord(string ListUrl, string ListIdOrName, ListItem Item) {
            object[] results = this.Invoke("DeleteRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item});
            return ((VoidResult)(results[0]));
        }
        
        public void DeleteRecordAsync(string ListUrl, string ListIdOrName, ListItem Item) {
            this.DeleteRecordAsync(ListUrl, ListIdOrName, Item, null);
        }
        
        public void DeleteRecordAsync(string ListUrl, string ListIdOrName, ListItem Item, object userState) {
            if ((this.DeleteRecordOperationCompleted == null)) {
                this.DeleteRecordOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteRecordOperationCompleted);
            }
            this.InvokeAsync("DeleteRecord", new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item}, this.DeleteRecordOperationCompleted, userState);
        }
        
        private void OnDeleteRecordOperationCompleted(object arg) {
            if ((this.DeleteRecordCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteRecordCompleted(this, new DeleteRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/UpdateBatch", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult[] UpdateBatch(DataCommand[] commands, bool continueOnError) {
            object[] results = this.Invoke("UpdateBatch", new object[] {
                        commands,
                        continueOnError});
            return ((ListItemResult[])(results[0]));
        }
        
        public void UpdateBatchAsync(DataCommand[] commands, bool continueOnError) {
            this.UpdateBatchAsync(commands, continueOnError, null);
        }
        
        public void UpdateBatchAsync(DataCommand[] commands, bool continueOnError, object userState) {
            if ((this.UpdateBatchOperationCompleted == null)) {
                this.UpdateBatchOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateBatchOperationCompleted);
            }
            this.InvokeAsync("UpdateBatch", new object[] {
                        commands,
                        continueOnError}, this.UpdateBatchOperationCompleted, userState);
        }
        
        private void OnUpdateBatchOperationCompleted(object arg) {
            if ((this.UpdateBatchCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateBatchCompleted(this, new UpdateBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/UploadInDocumentLibrary", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemResult UploadInDocumentLibrary(string siteUrl, string listIdOrName, string folderName, string fileName, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] contents, ListItem attributes, bool overwrite) {
            object[] results = this.Invoke("UploadInDocumentLibrary", new object[] {
                        siteUrl,
                        listIdOrName,
                        folderName,
                        fileName,
                        contents,
                        attributes,
                        overwrite});
            return ((ListItemResult)(results[0]));
        }
        
        public void UploadInDocumentLibraryAsync(string siteUrl, string listIdOrName, string folderName, string fileName, byte[] contents, ListItem attributes, bool overwrite) {
            this.UploadInDocumentLibraryAsync(siteUrl, listIdOrName, folderName, fileName, contents, attributes, overwrite, null);
        }
        
        public void UploadInDocumentLibraryAsync(string siteUrl, string listIdOrName, string folderName, string fileName, byte[] contents, ListItem attributes, bool overwrite, object userState) {
            if ((this.UploadInDocumentLibraryOperationCompleted == null)) {
                this.UploadInDocumentLibraryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUploadInDocumentLibraryOperationCompleted);
            }
            this.InvokeAsync("UploadInDocumentLibrary", new object[] {
                        siteUrl,
                        listIdOrName,
                        folderName,
                        fileName,
                        contents,
                        attributes,
                        overwrite}, this.UploadInDocumentLibraryOperationCompleted, userState);
        }
        
        private void OnUploadInDocumentLibraryOperationCompleted(object arg) {
            if ((this.UploadInDocumentLibraryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UploadInDocumentLibraryCompleted(this, new UploadInDocumentLibraryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetTermsByTermSet", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult GetTermsByTermSet(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging) {
            object[] results = this.Invoke("GetTermsByTermSet", new object[] {
                        siteUrl,
                        termStoreName,
                        termSetIdOrName,
                        anchorId,
                        termString,
                        maxTerms,
                        exactMatch,
                        onlyTermsAvailableForTagging});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void GetTermsByTermSetAsync(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging) {
            this.GetTermsByTermSetAsync(siteUrl, termStoreName, termSetIdOrName, anchorId, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, null);
        }
        
        public void GetTermsByTermSetAsync(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, object userState) {
            if ((this.GetTermsByTermSetOperationCompleted == null)) {
                this.GetTermsByTermSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTermsByTermSetOperationCompleted);
            }
            this.InvokeAsync("GetTermsByTermSet", new object[] {
                        siteUrl,
                        termStoreName,
                        termSetIdOrName,
                        anchorId,
                        termString,
                        maxTerms,
                        exactMatch,
                        onlyTermsAvailableForTagging}, this.GetTermsByTermSetOperationCompleted, userState);
        }
        
        private void OnGetTermsByTermSetOperationCompleted(object arg) {
            if ((this.GetTermsByTermSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTermsByTermSetCompleted(this, new GetTermsByTermSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetAllTerms", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult GetAllTerms(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging) {
            object[] results = this.Invoke("GetAllTerms", new object[] {
                        siteUrl,
                        termStoreName,
                        termString,
                        maxTerms,
                        exactMatch,
                        onlyTermsAvailableForTagging});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void GetAllTermsAsync(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging) {
            this.GetAllTermsAsync(siteUrl, termStoreName, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, null);
        }
        
        public void GetAllTermsAsync(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, object userState) {
            if ((this.GetAllTermsOperationCompleted == null)) {
                this.GetAllTermsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllTermsOperationCompleted);
            }
            this.InvokeAsync("GetAllTerms", new object[] {
                        siteUrl,
                        termStoreName,
                        termString,
                        maxTerms,
                        exactMatch,
                        onlyTermsAvailableForTagging}, this.GetAllTermsOperationCompleted, userState);
        }
        
        private void OnGetAllTermsOperationCompleted(object arg) {
            if ((this.GetAllTermsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllTermsCompleted(this, new GetAllTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetBDCData", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult GetBDCData(string BDCApplication, string BDCEntity, string EntityNamespace) {
            object[] results = this.Invoke("GetBDCData", new object[] {
                        BDCApplication,
                        BDCEntity,
                        EntityNamespace});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void GetBDCDataAsync(string BDCApplication, string BDCEntity, string EntityNamespace) {
            this.GetBDCDataAsync(BDCApplication, BDCEntity, EntityNamespace, null);
        }
        
        public void GetBDCDataAsync(string BDCApplication, string BDCEntity, string EntityNamespace, object userState) {
            if ((this.GetBDCDataOperationCompleted == null)) {
                this.GetBDCDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetBDCDataOperationCompleted);
            }
            this.InvokeAsync("GetBDCData", new object[] {
                        BDCApplication,
                        BDCEntity,
                        EntityNamespace}, this.GetBDCDataOperationCompleted, userState);
        }
        
        private void OnGetBDCDataOperationCompleted(object arg) {
            if ((this.GetBDCDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetBDCDataCompleted(this, new GetBDCDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetWebServiceData", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ListItemCollectionResult GetWebServiceData(WebServiceCall query) {
            object[] results = this.Invoke("GetWebServiceData", new object[] {
                        query});
            return ((ListItemCollectionResult)(results[0]));
        }
        
        public void GetWebServiceDataAsync(WebServiceCall query) {
            this.GetWebServiceDataAsync(query, null);
        }
        
        public void GetWebServiceDataAsync(WebServiceCall query, object userState) {
            if ((this.GetWebServiceDataOperationCompleted == null)) {
                this.GetWebServiceDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetWebServiceDataOperationCompleted);
            }
            this.InvokeAsync("GetWebServiceData", new object[] {
                        query}, this.GetWebServiceDataOperationCompleted, userState);
        }
        
        private void OnGetWebServiceDataOperationCompleted(object arg) {
            if ((this.GetWebServiceDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetWebServiceDataCompleted(this, new GetWebServiceDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetWebServiceDataInJSON", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public JsonSerializedResult GetWebServiceDataInJSON(WebServiceCall query) {
            object[] results = this.Invoke("GetWebServiceDataInJSON", new object[] {
                        query});
            return ((JsonSerializedResult)(results[0]));
        }
        
        public void GetWebServiceDataInJSONAsync(WebServiceCall query) {
            this.GetWebServiceDataInJSONAsync(query, null);
        }
        
        public void GetWebServiceDataInJSONAsync(WebServiceCall query, object userState) {
            if ((this.GetWebServiceDataInJSONOperationCompleted == null)) {
                this.GetWebServiceDataInJSONOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetWebServiceDataInJSONOperationCompleted);
            }
            this.InvokeAsync("GetWebServiceDataInJSON", new object[] {
                        query}, this.GetWebServiceDataInJSONOperationCompleted, userState);
        }
        
        private void OnGetWebServiceDataInJSONOperationCompleted(object arg) {
            if ((this.GetWebServiceDataInJSONCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetWebServiceDataInJSONCompleted(this, new GetWebServiceDataInJSONCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/StoreCredentials", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public BoolResult StoreCredentials(string url, string name, string username, string password, string domain) {
            object[] results = this.Invoke("StoreCredentials", new object[] {
                        url,
                        name,
                        username,
                        password,
                        domain});
            return ((BoolResult)(results[0]));
        }
        
        public void StoreCredentialsAsync(string url, string name, string username, string password, string domain) {
            this.StoreCredentialsAsync(url, name, username, password, domain, null);
        }
        
        public void StoreCredentialsAsync(string url, string name, string username, string password, string domain, object userState) {
            if ((this.StoreCredentialsOperationCompleted == null)) {
                this.StoreCredentialsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnStoreCredentialsOperationCompleted);
            }
            this.InvokeAsync("StoreCredentials", new object[] {
                        url,
                        name,
                        username,
                        password,
                        domain}, this.StoreCredentialsOperationCompleted, userState);
        }
        
        private void OnStoreCredentialsOperationCompleted(object arg) {
            if ((this.StoreCredentialsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.StoreCredentialsCompleted(this, new StoreCredentialsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetStoredCredentials", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public StringArrayResult GetStoredCredentials(string url) {
            object[] results = this.Invoke("GetStoredCredentials", new object[] {
                        url});
            return ((StringArrayResult)(results[0]));
        }
        
        public void GetStoredCredentialsAsync(string url) {
            this.GetStoredCredentialsAsync(url, null);
        }
        
        public void GetStoredCredentialsAsync(string url, object userState) {
            if ((this.GetStoredCredentialsOperationCompleted == null)) {
                this.GetStoredCredentialsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetStoredCredentialsOperationCompleted);
            }
            this.InvokeAsync("GetStoredCredentials", new object[] {
                        url}, this.GetStoredCredentialsOperationCompleted, userState);
        }
        
        private void OnGetStoredCredentialsOperationCompleted(object arg) {
            if ((this.GetStoredCredentialsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetStoredCredentialsCompleted(this, new GetStoredCredentialsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetFormDesign", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public FormTemplateResult GetFormDesign(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode) {
            object[] results = this.Invoke("GetFormDesign", new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType,
                        id,
                        customizationId,
                        parentListName,
                        viewMode});
            return ((FormTemplateResult)(results[0]));
        }
        
        public void GetFormDesignAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode) {
            this.GetFormDesignAsync(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, null);
        }
        
        public void GetFormDesignAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, object userState) {
            if ((this.GetFormDesignOperationCompleted == null)) {
                this.GetFormDesignOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetFormDesignOperationCompleted);
            }
            this.InvokeAsync("GetFormDesign", new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType,
                        id,
                        customizationId,
                        parentListName,
                        viewMode}, this.GetFormDesignOperationCompleted, userState);
        }
        
        private void OnGetFormDesignOperationCompleted(object arg) {
            if ((this.GetFormDesignCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetFormDesignCompleted(this, new GetFormDesignCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetAllCustomizations", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AllCustomizationsResult GetAllCustomizations(string confListUrl, string confListName, string url, string listName, string contentType) {
            object[] results = this.Invoke("GetAllCustomizations", new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType});
            return ((AllCustomizationsResult)(results[0]));
        }
        
        public void GetAllCustomizationsAsync(string confListUrl, string confListName, string url, string listName, string contentType) {
            this.GetAllCustomizationsAsync(confListUrl, confListName, url, listName, contentType, null);
        }
        
        public void GetAllCustomizationsAsync(string confListUrl, string confListName, string url, string listName, string contentType, object userState) {
            if ((this.GetAllCustomizationsOperationCompleted == null)) {
                this.GetAllCustomizationsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllCustomizationsOperationCompleted);
            }
            this.InvokeAsync("GetAllCustomizations", new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType}, this.GetAllCustomizationsOperationCompleted, userState);
        }
        
        private void OnGetAllCustomizationsOperationCompleted(object arg) {
            if ((this.GetAllCustomizationsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllCustomizationsCompleted(this, new GetAllCustomizationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/ParseFormTemplate", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public FormTemplateResult ParseFormTemplate(string xml) {
            object[] results = this.Invoke("ParseFormTemplate", new object[] {
                        xml});
            return ((FormTemplateResult)(results[0]));
        }
        
        public void ParseFormTemplateAsync(string xml) {
            this.ParseFormTemplateAsync(xml, null);
        }
        
        public void ParseFormTemplateAsync(string xml, object userState) {
            if ((this.ParseFormTemplateOperationCompleted == null)) {
                this.ParseFormTemplateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnParseFormTemplateOperationCompleted);
            }
            this.InvokeAsync("ParseFormTemplate", new object[] {
                        xml}, this.ParseFormTemplateOperationCompleted, userState);
        }
        
        private void OnParseFormTemplateOperationCompleted(object arg) {
            if ((this.ParseFormTemplateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ParseFormTemplateCompleted(this, new ParseFormTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/SaveFormDesign", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public FormTemplateResult SaveFormDesign(string confListUrl, string confListName, FormTemplate template) {
            object[] results = this.Invoke("SaveFormDesign", new object[] {
                        confListUrl,
                        confListName,
                        template});
            return ((FormTemplateResult)(results[0]));
        }
        
        public void SaveFormDesignAsync(string confListUrl, string confListName, FormTemplate template) {
            this.SaveFormDesignAsync(confListUrl, confListName, template, null);
        }
        
        public void SaveFormDesignAsync(string confListUrl, string confListName, FormTemplate template, object userState) {
            if ((this.SaveFormDesignOperationCompleted == null)) {
                this.SaveFormDesignOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveFormDesignOperationCompleted);
            }
            this.InvokeAsync("SaveFormDesign", new object[] {
                        confListUrl,
                        confListName,
                        template}, this.SaveFormDesignOperationCompleted, userState);
        }
        
        private void OnSaveFormDesignOperationCompleted(object arg) {
            if ((this.SaveFormDesignCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveFormDesignCompleted(this, new SaveFormDesignCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetFormDesignXML", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public StringResult GetFormDesignXML(FormTemplate template) {
            object[] results = this.Invoke("GetFormDesignXML", new object[] {
                        template});
            return ((StringResult)(results[0]));
        }
        
        public void GetFormDesignXMLAsync(FormTemplate template) {
            this.GetFormDesignXMLAsync(template, null);
        }
        
        public void GetFormDesignXMLAsync(FormTemplate template, object userState) {
            if ((this.GetFormDesignXMLOperationCompleted == null)) {
                this.GetFormDesignXMLOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetFormDesignXMLOperationCompleted);
            }
            this.InvokeAsync("GetFormDesignXML", new object[] {
                        template}, this.GetFormDesignXMLOperationCompleted, userState);
        }
        
        private void OnGetFormDesignXMLOperationCompleted(object arg) {
            if ((this.GetFormDesignXMLCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetFormDesignXMLCompleted(this, new GetFormDesignXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://forms-services.example/GetDashboardDesign", RequestNamespace="http://forms-services.example/", ResponseNamespace="http://forms-services.example/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public FormTemplateResult GetDashboardDesign(string confListUrl, string confListName, string name) {
            object[] results = this.Invoke("GetDashboardDesign", new object[] {
                        confListUrl,
                        confListName,
                        name});
            return ((FormTemplateResult)(results[0]));
        }
        
        public void GetDashboardDesignAsync(string confListUrl, string confListName, string name) {
            this.GetDashboardDesignAsync(confListUrl, confListName, name, null);
        }
        
        public void GetDashboardDesignAsync(string confListUrl, string confListName, string name, object userState) {
            if ((this.GetDashboardDesignOperationCompleted == null)) {
                this.GetDashboardDesignOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDashboardDesignOperationCompleted);
            }
            this.InvokeAsync("GetDashboardDesign", new object[] {
                        confListUrl,
                        confListName,
                        name}, this.GetDashboardDesignOperationCompleted, userState);
        }
        
        private void OnGetDashboardDesignOperationCompleted(object arg) {
            if ((this.GetDashboardDesignCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDashboardDesignCompleted(this, new GetDashboardDesignCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
        
        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) 
                        || (url == string.Empty))) {
                return false;
            }
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) 
                        && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }
}
