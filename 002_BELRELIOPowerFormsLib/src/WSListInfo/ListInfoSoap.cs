namespace BELRELIO.PowerForms.Lib.WSListInfo {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://formsvendor.example/", ConfigurationName="WSListInfo.ListInfoSoap")]
    public interface ListInfoSoap {
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://formsvendor.example/GetListInfo", ReplyAction="*")]
        System.IAsyncResult BeginGetListInfo(string ListUrl, string ListIdOrName, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSListInfo.ListResult EndGetListInfo(System.IAsyncResult result);
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://formsvendor.example/GetListInfoByContentType", ReplyAction="*")]
        System.IAsyncResult BeginGetListInfoByContentType(string ListUrl, string ListDisplayName, string ContentTypeIdOrName, string ConfListUrl, string ConfListName, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSListInfo.ListResult EndGetListInfoByContentType(System.IAsyncResult result);
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://formsvendor.example/GetListsShort", ReplyAction="*")]
        System.IAsyncResult BeginGetListsShort(string Url, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSListInfo.ListCollectionResult EndGetListsShort(System.IAsyncResult result);
    }
}
