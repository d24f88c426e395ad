/*
 * Lets callers run a SOAP data service for terms, BDC data, web-service data, stored credentials
 * and form designs, either through Begin/End pairs that forward to the WCF channel or through
 * XxxAsync methods that report through Completed events. An XxxAsync call boxes its arguments into
 * an object array and passes three lazily cached delegates to ClientBase.InvokeAsync. InvokeAsync
 * runs OnBeginXxx, which unpacks the array by index and calls the interface Begin method, then
 * OnEndXxx, which wraps the End result in a one-element array, and then posts OnXxxCompleted,
 * which raises the event with typed args. The order of the array is the contract between XxxAsync
 * and OnBeginXxx.
 */
namespace BELRELIO.PowerForms.Lib.WSData {
    using System;

    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        /// <summary>
        /// Begin step that InvokeAsync runs for the term-set query. It reads inValues by fixed
        /// position, so slot 0 must be siteUrl and slot 7 onlyTermsAvailableForTagging, matching
        /// the array built in GetTermsByTermSetAsync. Moving a slot there without moving it here
        /// either makes a cast throw or silently swaps two strings. The callback and asyncState
        /// come from InvokeAsync and are passed through unchanged so its completion logic runs.
        /// </summary>
        private System.IAsyncResult OnBeginGetTermsByTermSet(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string siteUrl = ((string)(inValues[0]));
            string termStoreName = ((string)(inValues[1]));
            string termSetIdOrName = ((string)(inValues[2]));
            string anchorId = ((string)(inValues[3]));
            string termString = ((string)(inValues[4]));
            // Unboxing cast. The slot holds an int boxed from the typed maxTerms parameter, so it
            // is not null. A value of any other type at index 5 would throw InvalidCastException.
            int maxTerms = ((int)(inValues[5]));
            bool exactMatch = ((bool)(inValues[6]));
            bool onlyTermsAvailableForTagging = ((bool)(inValues[7]));
            // The returned IAsyncResult is what InvokeAsync later hands to OnEndGetTermsByTermSet
            // once the request completes.
            return ((DataServicesSoap)(this)).BeginGetTermsByTermSet(siteUrl, termStoreName, termSetIdOrName, anchorId, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, callback, asyncState);
        }
        
        /// <summary>
        /// End step, which InvokeAsync calls after the Begin result completes. The End call
        /// surfaces a service or transport fault as an exception. InvokeAsync catches it and
        /// reports it as the Error of the completion args instead of throwing on the caller's
        /// thread. The single result is wrapped in a one-element array because InvokeAsync carries
        /// results as object[].
        /// </summary>
        private object[] OnEndGetTermsByTermSet(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndGetTermsByTermSet(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Completion step. InvokeAsync posts it through the AsyncOperation it created for the
        /// call, so it runs on the SynchronizationContext that was current when
        /// GetTermsByTermSetAsync was called. In a UI app, for example, that is the UI thread. If
        /// no handler is attached to getTermsByTermSetCompleted, the outcome, any error included,
        /// is dropped without notice.
        /// </summary>
        private void OnGetTermsByTermSetCompleted(object state) {
            if ((this.getTermsByTermSetCompleted != null)) {
                // state is the InvokeAsyncCompletedEventArgs posted by InvokeAsync. Its results,
                // error, cancelled flag and userState are copied into the operation-specific args
                // type that subscribers receive.
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getTermsByTermSetCompleted(this, new GetTermsByTermSetCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Convenience overload that passes a null userState. With a null token, a handler cannot
        /// tell concurrent calls apart, so use the other overload when several term-set queries are
        /// in flight at once.
        /// </summary>
        public void GetTermsByTermSetAsync(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging) {
            this.GetTermsByTermSetAsync(siteUrl, termStoreName, termSetIdOrName, anchorId, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, null);
        }
        
        public void GetTermsByTermSetAsync(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, object userState) {
            // The three delegates are created on the first call and kept in fields, so later calls
            // on the same client reuse them instead of allocating new ones. They hold no per-call
            // data: each call's arguments travel in the object array and its token in userState.
            if ((this.onBeginGetTermsByTermSetDelegate == null)) {
                this.onBeginGetTermsByTermSetDelegate = new BeginOperationDelegate(this.OnBeginGetTermsByTermSet);
            }
            if ((this.onEndGetTermsByTermSetDelegate == null)) {
                this.onEndGetTermsByTermSetDelegate = new EndOperationDelegate(this.OnEndGetTermsByTermSet);
            }
            if ((this.onGetTermsByTermSetCompletedDelegate == null)) {
                this.onGetTermsByTermSetCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetTermsByTermSetCompleted);
            }
            // Index 0 is siteUrl and index 7 is onlyTermsAvailableForTagging, the order
            // OnBeginGetTermsByTermSet reads. maxTerms and the two bools are boxed. InvokeAsync
            // returns at once and the result arrives later through getTermsByTermSetCompleted, so
            // subscribe to that event before calling.
            base.InvokeAsync(this.onBeginGetTermsByTermSetDelegate, new object[] {
                        siteUrl,
                        termStoreName,
                        termSetIdOrName,
                        anchorId,
                        termString,
                        maxTerms,
                        exactMatch,
                        onlyTermsAvailableForTagging}, this.onEndGetTermsByTermSetDelegate, this.onGetTermsByTermSetCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Explicit interface implementation of the Begin half of GetAllTerms.
        /// EditorBrowsableState.Advanced hides it from IntelliSense unless advanced members are
        /// shown. It forwards to base.Channel, which ClientBase creates on first access, and
        /// returns the IAsyncResult that EndGetAllTerms expects.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetAllTerms(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetAllTerms(siteUrl, termStoreName, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, callback, asyncState);
        }
        
        /// <summary>
        /// Takes the IAsyncResult returned by BeginGetAllTerms on this client. It blocks until that
        /// call finishes if it has not yet finished, and rethrows any fault raised by the service
        /// or transport.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult DataServicesSoap.EndGetAllTerms(System.IAsyncResult result) {
            return base.Channel.EndGetAllTerms(result);
        }
        
        /// <summary>
        /// Same positional unpacking as the term-set variant, but with six slots. There is no
        /// termSetIdOrName or anchorId, so termString sits at index 2 here instead of 4. Copying
        /// code between the two methods without adjusting the indexes misreads the array.
        /// </summary>
        private System.IAsyncResult OnBeginGetAllTerms(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string siteUrl = ((string)(inValues[0]));
            string termStoreName = ((string)(inValues[1]));
            string termString = ((string)(inValues[2]));
            int maxTerms = ((int)(inValues[3]));
            bool exactMatch = ((bool)(inValues[4]));
            bool onlyTermsAvailableForTagging = ((bool)(inValues[5]));
            // The interface cast is required because BeginGetAllTerms is implemented explicitly
            // above. An explicit implementation can only be reached through a DataServicesSoap
            // reference.
            return ((DataServicesSoap)(this)).BeginGetAllTerms(siteUrl, termStoreName, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the single ListItemCollectionResult for InvokeAsync. If EndGetAllTerms throws, no
        /// array is returned and the exception becomes the Error of the completion args.
        /// </summary>
        private object[] OnEndGetAllTerms(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndGetAllTerms(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Runs on the context captured when GetAllTermsAsync was called. Nothing is raised when
        /// getAllTermsCompleted has no subscribers.
        /// </summary>
        private void OnGetAllTermsCompleted(object state) {
            if ((this.getAllTermsCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getAllTermsCompleted(this, new GetAllTermsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Forwards every argument with a null userState.
        /// </summary>
        public void GetAllTermsAsync(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging) {
            this.GetAllTermsAsync(siteUrl, termStoreName, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, null);
        }
        
        public void GetAllTermsAsync(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, object userState) {
            if ((this.onBeginGetAllTermsDelegate == null)) {
                this.onBeginGetAllTermsDelegate = new BeginOperationDelegate(this.OnBeginGetAllTerms);
            }
            if ((this.onEndGetAllTermsDelegate == null)) {
                this.onEndGetAllTermsDelegate = new EndOperationDelegate(this.OnEndGetAllTerms);
            }
            if ((this.onGetAllTermsCompletedDelegate == null)) {
                this.onGetAllTermsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetAllTermsCompleted);
            }
            // The six values are boxed in the order OnBeginGetAllTerms reads them: siteUrl,
            // termStoreName, termString, maxTerms, exactMatch and onlyTermsAvailableForTagging.
            // The cached delegates route the result to getAllTermsCompleted.
            base.InvokeAsync(this.onBeginGetAllTermsDelegate, new object[] {
                        siteUrl,
                        termStoreName,
                        termString,
                        maxTerms,
                        exactMatch,
                        onlyTermsAvailableForTagging}, this.onEndGetAllTermsDelegate, this.onGetAllTermsCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Begin half of the BDC lookup. The three strings go to the channel unchanged, so null or
        /// empty values reach the service as they are, with no check on this side.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetBDCData(string BDCApplication, string BDCEntity, string EntityNamespace, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetBDCData(BDCApplication, BDCEntity, EntityNamespace, callback, asyncState);
        }
        
        /// <summary>
        /// Yields a ListItemCollectionResult, the same result type as the two term queries, so
        /// handlers can share code that reads it.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult DataServicesSoap.EndGetBDCData(System.IAsyncResult result) {
            return base.Channel.EndGetBDCData(result);
        }
        
        /// <summary>
        /// Three string slots, in the order BDCApplication, BDCEntity, EntityNamespace. A reference
        /// cast from object to string accepts null, so a null argument passes through here without
        /// error.
        /// </summary>
        private System.IAsyncResult OnBeginGetBDCData(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string BDCApplication = ((string)(inValues[0]));
            string BDCEntity = ((string)(inValues[1]));
            string EntityNamespace = ((string)(inValues[2]));
            return ((DataServicesSoap)(this)).BeginGetBDCData(BDCApplication, BDCEntity, EntityNamespace, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the End result in a one-element array. A fault from EndGetBDCData is reported
        /// through the completion args instead of being thrown to the caller.
        /// </summary>
        private object[] OnEndGetBDCData(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndGetBDCData(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Builds GetBDCDataCompletedEventArgs from the posted state and raises getBDCDataCompleted
        /// on the caller's captured context. Nothing happens when that event has no subscribers.
        /// </summary>
        private void OnGetBDCDataCompleted(object state) {
            if ((this.getBDCDataCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getBDCDataCompleted(this, new GetBDCDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetBDCDataAsync(string BDCApplication, string BDCEntity, string EntityNamespace) {
            this.GetBDCDataAsync(BDCApplication, BDCEntity, EntityNamespace, null);
        }
        
        /// <summary>
        /// Delegates are created once per client and reused. The array layout below must stay in
        /// step with the indexes read in OnBeginGetBDCData.
        /// </summary>
        public void GetBDCDataAsync(string BDCApplication, string BDCEntity, string EntityNamespace, object userState) {
            if ((this.onBeginGetBDCDataDelegate == null)) {
                this.onBeginGetBDCDataDelegate = new BeginOperationDelegate(this.OnBeginGetBDCData);
            }
            if ((this.onEndGetBDCDataDelegate == null)) {
                this.onEndGetBDCDataDelegate = new EndOperationDelegate(this.OnEndGetBDCData);
            }
            if ((this.onGetBDCDataCompletedDelegate == null)) {
                this.onGetBDCDataCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetBDCDataCompleted);
            }
            base.InvokeAsync(this.onBeginGetBDCDataDelegate, new object[] {
                        BDCApplication,
                        BDCEntity,
                        EntityNamespace}, this.onEndGetBDCDataDelegate, this.onGetBDCDataCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Takes a single WebServiceCall object instead of separate fields and hands it to the
        /// channel as is. The End half returns a ListItemCollectionResult.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetWebServiceData(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetWebServiceData(query, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult DataServicesSoap.EndGetWebServiceData(System.IAsyncResult result) {
            return base.Channel.EndGetWebServiceData(result);
        }
        
        /// <summary>
        /// Single-slot unpack: the only value is the WebServiceCall at index 0.
        /// </summary>
        private System.IAsyncResult OnBeginGetWebServiceData(object[] inValues, System.AsyncCallback callback, object asyncState) {
            BELRELIO.PowerForms.Lib.WSData.WebServiceCall query = ((BELRELIO.PowerForms.Lib.WSData.WebServiceCall)(inValues[0]));
            return ((DataServicesSoap)(this)).BeginGetWebServiceData(query, callback, asyncState);
        }
        
        private object[] OnEndGetWebServiceData(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndGetWebServiceData(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises getWebServiceDataCompleted with args built from the posted state. If no handler
        /// is attached, the result and any error are discarded.
        /// </summary>
        private void OnGetWebServiceDataCompleted(object state) {
            if ((this.getWebServiceDataCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getWebServiceDataCompleted(this, new GetWebServiceDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetWebServiceDataAsync(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query) {
            this.GetWebServiceDataAsync(query, null);
        }
        
        /// <summary>
        /// Because the query is one reference in the array, the array holds that object until
        /// OnBeginGetWebServiceData passes it on.
        /// </summary>
        public void GetWebServiceDataAsync(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, object userState) {
            if ((this.onBeginGetWebServiceDataDelegate == null)) {
                this.onBeginGetWebServiceDataDelegate = new BeginOperationDelegate(this.OnBeginGetWebServiceData);
            }
            if ((this.onEndGetWebServiceDataDelegate == null)) {
                this.onEndGetWebServiceDataDelegate = new EndOperationDelegate(this.OnEndGetWebServiceData);
            }
            if ((this.onGetWebServiceDataCompletedDelegate == null)) {
                this.onGetWebServiceDataCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetWebServiceDataCompleted);
            }
            base.InvokeAsync(this.onBeginGetWebServiceDataDelegate, new object[] {
                        query}, this.onEndGetWebServiceDataDelegate, this.onGetWebServiceDataCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Same request shape as GetWebServiceData, but the End half returns a JsonSerializedResult
        /// rather than a ListItemCollectionResult. Completion handlers of the two operations
        /// therefore deal with different result types.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetWebServiceDataInJSON(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetWebServiceDataInJSON(query, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.JsonSerializedResult DataServicesSoap.EndGetWebServiceDataInJSON(System.IAsyncResult result) {
            return base.Channel.EndGetWebServiceDataInJSON(result);
        }
        
        /// <summary>
        /// Identical unpacking to OnBeginGetWebServiceData. Only the interface method called
        /// differs, which selects the JSON-returning operation.
        /// </summary>
        private System.IAsyncResult OnBeginGetWebServiceDataInJSON(object[] inValues, System.AsyncCallback callback, object asyncState) {
            BELRELIO.PowerForms.Lib.WSData.WebServiceCall query = ((BELRELIO.PowerForms.Lib.WSData.WebServiceCall)(inValues[0]));
            return ((DataServicesSoap)(this)).BeginGetWebServiceDataInJSON(query, callback, asyncState);
        }
        
        /// <summary>
        /// The only difference from OnEndGetWebServiceData is the type of the result placed in the
        /// array.
        /// </summary>
        private object[] OnEndGetWebServiceDataInJSON(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.JsonSerializedResult retVal = ((DataServicesSoap)(this)).EndGetWebServiceDataInJSON(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises getWebServiceDataInJSONCompleted on the caller's captured context. Nothing is
        /// raised without subscribers.
        /// </summary>
        private void OnGetWebServiceDataInJSONCompleted(object state) {
            if ((this.getWebServiceDataInJSONCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getWebServiceDataInJSONCompleted(this, new GetWebServiceDataInJSONCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetWebServiceDataInJSONAsync(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query) {
            this.GetWebServiceDataInJSONAsync(query, null);
        }
        
        /// <summary>
        /// Lazily creates and caches the three delegates for this operation, then queues the query
        /// as the only array element.
        /// </summary>
        public void GetWebServiceDataInJSONAsync(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, object userState) {
            if ((this.onBeginGetWebServiceDataInJSONDelegate == null)) {
                this.onBeginGetWebServiceDataInJSONDelegate = new BeginOperationDelegate(this.OnBeginGetWebServiceDataInJSON);
            }
            if ((this.onEndGetWebServiceDataInJSONDelegate == null)) {
                this.onEndGetWebServiceDataInJSONDelegate = new EndOperationDelegate(this.OnEndGetWebServiceDataInJSON);
            }
            if ((this.onGetWebServiceDataInJSONCompletedDelegate == null)) {
                this.onGetWebServiceDataInJSONCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetWebServiceDataInJSONCompleted);
            }
            base.InvokeAsync(this.onBeginGetWebServiceDataInJSONDelegate, new object[] {
                        query}, this.onEndGetWebServiceDataInJSONDelegate, this.onGetWebServiceDataInJSONCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Begin half of storing a credential set. The five strings go to the channel in the order
        /// url, name, username, password, domain, and the End half yields a BoolResult.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginStoreCredentials(string url, string name, string username, string password, string domain, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginStoreCredentials(url, name, username, password, domain, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.BoolResult DataServicesSoap.EndStoreCredentials(System.IAsyncResult result) {
            return base.Channel.EndStoreCredentials(result);
        }
        
        /// <summary>
        /// The index order url, name, username, password, domain must match StoreCredentialsAsync.
        /// All five are strings, so a swapped slot still compiles and runs but sends the wrong
        /// field.
        /// </summary>
        private System.IAsyncResult OnBeginStoreCredentials(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string url = ((string)(inValues[0]));
            string name = ((string)(inValues[1]));
            string username = ((string)(inValues[2]));
            string password = ((string)(inValues[3]));
            string domain = ((string)(inValues[4]));
            return ((DataServicesSoap)(this)).BeginStoreCredentials(url, name, username, password, domain, callback, asyncState);
        }
        
        private object[] OnEndStoreCredentials(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.BoolResult retVal = ((DataServicesSoap)(this)).EndStoreCredentials(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises storeCredentialsCompleted with StoreCredentialsCompletedEventArgs built from the
        /// posted state. Without a handler, the BoolResult is not seen by anyone.
        /// </summary>
        private void OnStoreCredentialsCompleted(object state) {
            if ((this.storeCredentialsCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.storeCredentialsCompleted(this, new StoreCredentialsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void StoreCredentialsAsync(string url, string name, string username, string password, string domain) {
            this.StoreCredentialsAsync(url, name, username, password, domain, null);
        }
        
        /// <summary>
        /// When several store calls run at once, userState is the only way for a handler to know
        /// which url and name a BoolResult belongs to.
        /// </summary>
        public void StoreCredentialsAsync(string url, string name, string username, string password, string domain, object userState) {
            if ((this.onBeginStoreCredentialsDelegate == null)) {
                this.onBeginStoreCredentialsDelegate = new BeginOperationDelegate(this.OnBeginStoreCredentials);
            }
            if ((this.onEndStoreCredentialsDelegate == null)) {
                this.onEndStoreCredentialsDelegate = new EndOperationDelegate(this.OnEndStoreCredentials);
            }
            if ((this.onStoreCredentialsCompletedDelegate == null)) {
                this.onStoreCredentialsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnStoreCredentialsCompleted);
            }
            // The five values go into the array in exactly the order OnBeginStoreCredentials reads
            // them by index.
            base.InvokeAsync(this.onBeginStoreCredentialsDelegate, new object[] {
                        url,
                        name,
                        username,
                        password,
                        domain}, this.onEndStoreCredentialsDelegate, this.onStoreCredentialsCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Lookup keyed only by url. The End half returns a StringArrayResult.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetStoredCredentials(string url, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetStoredCredentials(url, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.StringArrayResult DataServicesSoap.EndGetStoredCredentials(System.IAsyncResult result) {
            return base.Channel.EndGetStoredCredentials(result);
        }
        
        /// <summary>
        /// One slot, the url at index 0, which may be null since the cast to string accepts it.
        /// </summary>
        private System.IAsyncResult OnBeginGetStoredCredentials(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string url = ((string)(inValues[0]));
            return ((DataServicesSoap)(this)).BeginGetStoredCredentials(url, callback, asyncState);
        }
        
        private object[] OnEndGetStoredCredentials(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.StringArrayResult retVal = ((DataServicesSoap)(this)).EndGetStoredCredentials(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises getStoredCredentialsCompleted on the caller's captured context. Nothing is raised
        /// without a handler.
        /// </summary>
        private void OnGetStoredCredentialsCompleted(object state) {
            if ((this.getStoredCredentialsCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getStoredCredentialsCompleted(this, new GetStoredCredentialsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetStoredCredentialsAsync(string url) {
            this.GetStoredCredentialsAsync(url, null);
        }
        
        /// <summary>
        /// Caches this operation's delegates on first use and queues the url as the only element of
        /// the argument array.
        /// </summary>
        public void GetStoredCredentialsAsync(string url, object userState) {
            if ((this.onBeginGetStoredCredentialsDelegate == null)) {
                this.onBeginGetStoredCredentialsDelegate = new BeginOperationDelegate(this.OnBeginGetStoredCredentials);
            }
            if ((this.onEndGetStoredCredentialsDelegate == null)) {
                this.onEndGetStoredCredentialsDelegate = new EndOperationDelegate(this.OnEndGetStoredCredentials);
            }
            if ((this.onGetStoredCredentialsCompletedDelegate == null)) {
                this.onGetStoredCredentialsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetStoredCredentialsCompleted);
            }
            base.InvokeAsync(this.onBeginGetStoredCredentialsDelegate, new object[] {
                        url}, this.onEndGetStoredCredentialsDelegate, this.onGetStoredCredentialsCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Begin half of the form-design fetch. Eight strings and the viewMode flag go straight to
        /// the channel, and the End half returns a FormTemplateResult.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetFormDesign(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetFormDesign(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult DataServicesSoap.EndGetFormDesign(System.IAsyncResult result) {
            return base.Channel.EndGetFormDesign(result);
        }
        
        /// <summary>
        /// Nine slots: indexes 0 to 7 are strings, confListUrl through parentListName, and index 8
        /// is the boxed viewMode. A shorter array throws IndexOutOfRangeException at the first
        /// missing index, before any request is sent.
        /// </summary>
        private System.IAsyncResult OnBeginGetFormDesign(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string confListUrl = ((string)(inValues[0]));
            string confListName = ((string)(inValues[1]));
            string url = ((string)(inValues[2]));
            string listName = ((string)(inValues[3]));
            string contentType = ((string)(inValues[4]));
            string id = ((string)(inValues[5]));
            string customizationId = ((string)(inValues[6]));
            string parentListName = ((string)(inValues[7]));
            bool viewMode = ((bool)(inValues[8]));
            return ((DataServicesSoap)(this)).BeginGetFormDesign(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, callback, asyncState);
        }
        
        private object[] OnEndGetFormDesign(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.FormTemplateResult retVal = ((DataServicesSoap)(this)).EndGetFormDesign(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises getFormDesignCompleted with GetFormDesignCompletedEventArgs built from the posted
        /// state.
        /// </summary>
        private void OnGetFormDesignCompleted(object state) {
            if ((this.getFormDesignCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getFormDesignCompleted(this, new GetFormDesignCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetFormDesignAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode) {
            this.GetFormDesignAsync(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, null);
        }
        
        public void GetFormDesignAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, object userState) {
            if ((this.onBeginGetFormDesignDelegate == null)) {
                this.onBeginGetFormDesignDelegate = new BeginOperationDelegate(this.OnBeginGetFormDesign);
            }
            if ((this.onEndGetFormDesignDelegate == null)) {
                this.onEndGetFormDesignDelegate = new EndOperationDelegate(this.OnEndGetFormDesign);
            }
            if ((this.onGetFormDesignCompletedDelegate == null)) {
                this.onGetFormDesignCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetFormDesignCompleted);
            }
            // The nine-element layout here is the one OnBeginGetFormDesign reads.
            // GetFormDesignInXMlAsync builds the same layout for a different operation.
            base.InvokeAsync(this.onBeginGetFormDesignDelegate, new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType,
                        id,
                        customizationId,
                        parentListName,
                        viewMode}, this.onEndGetFormDesignDelegate, this.onGetFormDesignCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Same nine parameters and FormTemplateResult as GetFormDesign. Only the service operation
        /// differs, so callers tell the two apart by which Completed event fires.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetFormDesignInXMl(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetFormDesignInXMl(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult DataServicesSoap.EndGetFormDesignInXMl(System.IAsyncResult result) {
            return base.Channel.EndGetFormDesignInXMl(result);
        }
        
        /// <summary>
        /// Reads the same nine-slot layout as OnBeginGetFormDesign, with viewMode as the boxed bool
        /// at index 8.
        /// </summary>
        private System.IAsyncResult OnBeginGetFormDesignInXMl(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string confListUrl = ((string)(inValues[0]));
            string confListName = ((string)(inValues[1]));
            string url = ((string)(inValues[2]));
            string listName = ((string)(inValues[3]));
            string contentType = ((string)(inValues[4]));
            string id = ((string)(inValues[5]));
            string customizationId = ((string)(inValues[6]));
            string parentListName = ((string)(inValues[7]));
            bool viewMode = ((bool)(inValues[8]));
            return ((DataServicesSoap)(this)).BeginGetFormDesignInXMl(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, callback, asyncState);
        }
        
        private object[] OnEndGetFormDesignInXMl(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.FormTemplateResult retVal = ((DataServicesSoap)(this)).EndGetFormDesignInXMl(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises getFormDesignInXMlCompleted. If no handler is attached, the FormTemplateResult is
        /// dropped.
        /// </summary>
        private void OnGetFormDesignInXMlCompleted(object state) {
            if ((this.getFormDesignInXMlCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getFormDesignInXMlCompleted(this, new GetFormDesignInXMlCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetFormDesignInXMlAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode) {
            this.GetFormDesignInXMlAsync(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, null);
        }
        
        public void GetFormDesignInXMlAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, object userState) {
            if ((this.onBeginGetFormDesignInXMlDelegate == null)) {
                this.onBeginGetFormDesignInXMlDelegate = new BeginOperationDelegate(this.OnBeginGetFormDesignInXMl);
            }
            if ((this.onEndGetFormDesignInXMlDelegate == null)) {
                this.onEndGetFormDesignInXMlDelegate = new EndOperationDelegate(this.OnEndGetFormDesignInXMl);
            }
            if ((this.onGetFormDesignInXMlCompletedDelegate == null)) {
                this.onGetFormDesignInXMlCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetFormDesignInXMlCompleted);
            }
            // The argument array matches GetFormDesignAsync in layout. Only the delegates differ,
            // and they route the result to getFormDesignInXMlCompleted.
            base.InvokeAsync(this.onBeginGetFormDesignInXMlDelegate, new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType,
                        id,
                        customizationId,
                        parentListName,
                        viewMode}, this.onEndGetFormDesignInXMlDelegate, this.onGetFormDesignInXMlCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Adds a tenth parameter, xml, to the GetFormDesign parameter list and passes it to the
        /// channel after viewMode.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetFormDesignInt(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, bool xml, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetFormDesignInt(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, xml, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.FormTemplateResult DataServicesSoap.EndGetFormDesignInt(System.IAsyncResult result) {
            return base.Channel.EndGetFormDesignInt(result);
        }
        
        /// <summary>
        /// Ten slots: the nine of OnBeginGetFormDesign plus the boxed xml bool at index 9. The
        /// array built for this operation has to supply that extra element.
        /// </summary>
        private System.IAsyncResult OnBeginGetFormDesignInt(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string confListUrl = ((string)(inValues[0]));
            string confListName = ((string)(inValues[1]));
            string url = ((string)(inValues[2]));
            string listName = ((string)(inValues[3]));
            string contentType = ((string)(inValues[4]));
            string id = ((string)(inValues[5]));
            string customizationId = ((string)(inValues[6]));
            string parentListName = ((string)(inValues[7]));
            bool viewMode = ((bool)(inValues[8]));
            bool xml = ((bool)(inValues[9]));
            return ((DataServicesSoap)(this)).BeginGetFormDesignInt(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, xml, callback, asyncState);
        }
        
        /// <summary>
        /// Same wrapping as the other form-design End steps. The result type is again
        /// FormTemplateResult.
        /// </summary>
        private object[] OnEndGetFormDesignInt(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.FormTemplateResult retVal = ((DataServicesSoap)(this)).EndGetFormDesignInt(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Checks and raises the GetFormDesignIntCompleted event field. If no handler is attached,
        /// the result is discarded.
        /// </summary>
        private void OnGetFormDesignIntCompleted(object state) {
            if ((this.GetFormDesignIntCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.GetFormDesignIntCompleted(this, new GetFormDesignIntCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload without a token. It forwards every argument, xml included, plus a null
        /// userState to the overload that takes userState.
        /// </summary>
        public void GetFormDesignIntAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, bool xml) {
            this.GetFormDesignIntAsync(confListUrl, confListName, url, listName, contentType, id, customizationId, parentListName, viewMode, xml, null);
        }
    }
}
