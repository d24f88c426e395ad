namespace BELRELIO.PowerForms.Lib.WSSQL {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://powerforms.example/", ConfigurationName="WSSQL.SQLServicesSoap")]
    public interface SQLServicesSoap {
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://powerforms.example/LoadQueryByName", ReplyAction="*")]
        System.IAsyncResult BeginLoadQueryByName(string queryListUrl, string queryListIdOrName, string queryName, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSSQL.ListItemCollectionResult EndLoadQueryByName(System.IAsyncResult result);
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://powerforms.example/LoadQuery", ReplyAction="*")]
        System.IAsyncResult BeginLoadQuery(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSSQL.ListItemCollectionResult EndLoadQuery(System.IAsyncResult result);
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://powerforms.example/LoadAggregatedQuery", ReplyAction="*")]
        System.IAsyncResult BeginLoadAggregatedQuery(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, string[] GroupByFields, string[] SummaryFields, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSSQL.ListItemCollectionResult EndLoadAggregatedQuery(System.IAsyncResult result);
    }
}
