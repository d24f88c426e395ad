#pragma warning disable 1591

namespace BELRELIO.PowerForms.Lib.WSUtilities {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://belrelio-components.com/", ConfigurationName="WSUtilities.UtilitiesSoap")]
    public interface UtilitiesSoap {
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://belrelio-components.com/SendEmail", ReplyAction="*")]
        System.IAsyncResult BeginSendEmail(SendEmailRequest request, System.AsyncCallback callback, object asyncState);
        
        SendEmailResponse EndSendEmail(System.IAsyncResult result);
    }
}
#pragma warning restore 1591
