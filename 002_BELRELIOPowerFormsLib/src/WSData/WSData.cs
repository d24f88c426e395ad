namespace BELRELIO.PowerForms.Lib.WSData {
    using System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public enum SerializeAsValues {
        
        TypeOfString,
        
        TypeOfInt,
        
        TypeOfDouble,
        
        TypeOfDecimal,
        
        TypeOfDateTime,
        
        TypeOfBool,
        
        TypeOfStringArray,
        
        TypeOfDoubleArray,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://forms-services.example/", ConfigurationName="WSData.DataServicesSoap")]
    public interface DataServicesSoap {
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadRecord", ReplyAction="*")]
        System.IAsyncResult BeginLoadRecord(string ListUrl, string ListIdOrName, string ID, int versionNo, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult EndLoadRecord(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadRecordAttachments", ReplyAction="*")]
        System.IAsyncResult BeginLoadRecordAttachments(string ListUrl, string ListIdOrName, string ID, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.AttachmentsResult EndLoadRecordAttachments(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/AddRecordAttachment", ReplyAction="*")]
        System.IAsyncResult BeginAddRecordAttachment(BELRELIO.PowerForms.Lib.WSData.AddRecordAttachmentRequest request, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.AddRecordAttachmentResponse EndAddRecordAttachment(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetFieldValueHistory", ReplyAction="*")]
        System.IAsyncResult BeginGetFieldValueHistory(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemValueHistory[] EndGetFieldValueHistory(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadRecordHistory", ReplyAction="*")]
        System.IAsyncResult BeginLoadRecordHistory(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadRecordHistory(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadAll", ReplyAction="*")]
        System.IAsyncResult BeginLoadAll(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadAll(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadAggregated", ReplyAction="*")]
        System.IAsyncResult BeginLoadAggregated(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadAggregated(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadCountByFieldNameAndValue", ReplyAction="*")]
        System.IAsyncResult BeginLoadCountByFieldNameAndValue(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadCountByFieldNameAndValue(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadUserProfiles", ReplyAction="*")]
        System.IAsyncResult BeginLoadUserProfiles(string SiteUrl, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] FieldNames, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadUserProfiles(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadUserProfile", ReplyAction="*")]
        System.IAsyncResult BeginLoadUserProfile(string SiteUrl, string AccountName, string UserID, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadUserProfile(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/CopyFile", ReplyAction="*")]
        System.IAsyncResult BeginCopyFile(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, BELRELIO.PowerForms.Lib.WSData.ListItem attributes, bool overwrite, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult EndCopyFile(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/CopyListItemWithAttachmentsToAnotherFarmSite", ReplyAction="*")]
        System.IAsyncResult BeginCopyListItemWithAttachmentsToAnotherFarmSite(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, BELRELIO.PowerForms.Lib.WSData.ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult EndCopyListItemWithAttachmentsToAnotherFarmSite(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/DeleteAttachment", ReplyAction="*")]
        System.IAsyncResult BeginDeleteAttachment(string sourceUrl, string sourceList, string itemID, string filename, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.BoolResult EndDeleteAttachment(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/CopyFileToAnotherFarmSite", ReplyAction="*")]
        System.IAsyncResult BeginCopyFileToAnotherFarmSite(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, BELRELIO.PowerForms.Lib.WSData.ListItem attributes, bool overwrite, string credentialsName, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult EndCopyFileToAnotherFarmSite(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/LoadFolderItems", ReplyAction="*")]
        System.IAsyncResult BeginLoadFolderItems(string ListUrl, string ListIdOrName, string[] FieldNames, string folderIDs, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadFolderItems(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/Load", ReplyAction="*")]
        System.IAsyncResult BeginLoad(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoad(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/InsertRecord", ReplyAction="*")]
        System.IAsyncResult BeginInsertRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, string FolderName, string fsObjectType, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult EndInsertRecord(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/UpdateRecord", ReplyAction="*")]
        System.IAsyncResult BeginUpdateRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult EndUpdateRecord(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/DeleteRecords", ReplyAction="*")]
        System.IAsyncResult BeginDeleteRecords(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.VoidResult EndDeleteRecords(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/DeleteRecordsInAnotherFarm", ReplyAction="*")]
        System.IAsyncResult BeginDeleteRecordsInAnotherFarm(string sourceUrl, string targetUrl, string targetList, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] specs, string viewIdOrName, string sortField, bool sortAscending, int maxCount, string credentialsName, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.VoidResult EndDeleteRecordsInAnotherFarm(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/DeleteRecord", ReplyAction="*")]
        System.IAsyncResult BeginDeleteRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.VoidResult EndDeleteRecord(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/UpdateBatch", ReplyAction="*")]
        System.IAsyncResult BeginUpdateBatch(BELRELIO.PowerForms.Lib.WSData.DataCommand[] commands, bool continueOnError, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemResult[] EndUpdateBatch(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/UploadInDocumentLibrary", ReplyAction="*")]
        System.IAsyncResult BeginUploadInDocumentLibrary(BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryRequest request, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryResponse EndUploadInDocumentLibrary(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetTermsByTermSet", ReplyAction="*")]
        System.IAsyncResult BeginGetTermsByTermSet(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetTermsByTermSet(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetAllTerms", ReplyAction="*")]
        System.IAsyncResult BeginGetAllTerms(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetAllTerms(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetBDCData", ReplyAction="*")]
        System.IAsyncResult BeginGetBDCData(string BDCApplication, string BDCEntity, string EntityNamespace, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetBDCData(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetWebServiceData", ReplyAction="*")]
        System.IAsyncResult BeginGetWebServiceData(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetWebServiceData(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetWebServiceDataInJSON", ReplyAction="*")]
        System.IAsyncResult BeginGetWebServiceDataInJSON(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.JsonSerializedResult EndGetWebServiceDataInJSON(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/StoreCredentials", ReplyAction="*")]
        System.IAsyncResult BeginStoreCredentials(string url, string name, string username, string password, string domain, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.BoolResult EndStoreCredentials(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetStoredCredentials", ReplyAction="*")]
        System.IAsyncResult BeginGetStoredCredentials(string url, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.StringArrayResult EndGetStoredCredentials(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetFormDesign", ReplyAction="*")]
        System.IAsyncResult BeginGetFormDesign(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetFormDesign(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetFormDesignInXMl", ReplyAction="*")]
        System.IAsyncResult BeginGetFormDesignInXMl(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetFormDesignInXMl(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetFormDesignInt", ReplyAction="*")]
        System.IAsyncResult BeginGetFormDesignInt(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, bool xml, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetFormDesignInt(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetAllCustomizations", ReplyAction="*")]
        System.IAsyncResult BeginGetAllCustomizations(string confListUrl, string confListName, string url, string listName, string contentType, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.AllCustomizationsResult EndGetAllCustomizations(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/ParseFormTemplate", ReplyAction="*")]
        System.IAsyncResult BeginParseFormTemplate(string xml, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndParseFormTemplate(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/SaveFormDesign", ReplyAction="*")]
        System.IAsyncResult BeginSaveFormDesign(string confListUrl, string confListName, BELRELIO.PowerForms.Lib.WSData.FormTemplate template, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndSaveFormDesign(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetFormDesignXML", ReplyAction="*")]
        System.IAsyncResult BeginGetFormDesignXML(BELRELIO.PowerForms.Lib.WSData.FormTemplate template, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.StringResult EndGetFormDesignXML(System.IAsyncResult result);
        
        [System.ServiceModel.ServiceKnownTypeAttribute(typeof(BELRELIO.PowerForms.Lib.WSData.FormControl[]))]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://forms-services.example/GetDashboardDesign", ReplyAction="*")]
        System.IAsyncResult BeginGetDashboardDesign(string confListUrl, string confListName, string name, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetDashboardDesign(System.IAsyncResult result);
    }
}
