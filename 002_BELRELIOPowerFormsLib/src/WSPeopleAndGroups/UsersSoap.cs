namespace BELRELIO.PowerForms.Lib.WSPeopleAndGroups {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://webforms.example/", ConfigurationName="WSPeopleAndGroups.UsersSoap")]
    public interface UsersSoap {
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://webforms.example/LoadPeopleAndGroups", ReplyAction="*")]
        System.IAsyncResult BeginLoadPeopleAndGroups(string listUrl, string nameFilter, bool PeopleOnly, string groupName, bool AD, System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSPeopleAndGroups.PeopleCollectionResult EndLoadPeopleAndGroups(System.IAsyncResult result);
        
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://webforms.example/GetCurrentUser", ReplyAction="*")]
        System.IAsyncResult BeginGetCurrentUser(System.AsyncCallback callback, object asyncState);
        
        BELRELIO.PowerForms.Lib.WSPeopleAndGroups.UserResult EndGetCurrentUser(System.IAsyncResult result);
    }
}
