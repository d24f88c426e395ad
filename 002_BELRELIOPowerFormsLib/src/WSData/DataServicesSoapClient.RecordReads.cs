/*
 * Provides event-based asynchronous wrappers for DataServicesSoap operations that load a record,
 * its attachments, field and record history, or a whole list view, and that add an attachment.
 * Each operation follows one chain. The public ...Async method packs its arguments into an object
 * array and hands three cached delegates to ClientBase.InvokeAsync. ClientBase then calls
 * OnBegin..., which unpacks the array by position and calls the explicit interface Begin... that
 * forwards to the WCF channel. When the reply arrives, OnEnd... wraps the End... result in a
 * one-element array, and On...Completed, posted back through the caller's synchronization context,
 * raises the matching ...Completed event.
 */
namespace BELRELIO.PowerForms.Lib.WSData {
    using System;

    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        
        public event System.EventHandler<GetFormDesignIntCompletedEventArgs> GetFormDesignIntCompleted;
        
        public event System.EventHandler<GetAllCustomizationsCompletedEventArgs> GetAllCustomizationsCompleted;
        
        public event System.EventHandler<ParseFormTemplateCompletedEventArgs> ParseFormTemplateCompleted;
        
        public event System.EventHandler<SaveFormDesignCompletedEventArgs> SaveFormDesignCompleted;
        
        public event System.EventHandler<GetFormDesignXMLCompletedEventArgs> GetFormDesignXMLCompleted;
        
        public event System.EventHandler<GetDashboardDesignCompletedEventArgs> GetDashboardDesignCompleted;
        
        /// <summary>
        /// OpenCompleted and CloseCompleted use plain AsyncCompletedEventArgs, which carry only the
        /// error, cancellation flag and user state, with no result value.
        /// </summary>
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> OpenCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> CloseCompleted;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadRecord(string ListUrl, string ListIdOrName, string ID, int versionNo, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadRecord(ListUrl, ListIdOrName, ID, versionNo, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemResult DataServicesSoap.EndLoadRecord(System.IAsyncResult result) {
            return base.Channel.EndLoadRecord(result);
        }
        
        /// <summary>
        /// ClientBase calls this with the array built in LoadRecordAsync, so indexes 0 to 3 must
        /// match that array's order exactly. For example, LoadRecordAsync("u", "L", "7", 3) puts a
        /// boxed int 3 at inValues[3], which the (int) cast unboxes; a value of any other type in
        /// that slot would throw InvalidCastException.
        /// </summary>
        private System.IAsyncResult OnBeginLoadRecord(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string ID = ((string)(inValues[2]));
            int versionNo = ((int)(inValues[3]));
            return ((DataServicesSoap)(this)).BeginLoadRecord(ListUrl, ListIdOrName, ID, versionNo, callback, asyncState);
        }
        
        /// <summary>
        /// ClientBase keeps this array and later hands it to the completed event args as e.Results,
        /// so the record sits at position 0.
        /// </summary>
        private object[] OnEndLoadRecord(System.IAsyncResult result) {
            ListItemResult retVal = ((DataServicesSoap)(this)).EndLoadRecord(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// ClientBase posts this callback to the synchronization context captured when
        /// LoadRecordAsync was called, so in a UI application the handlers run on that thread. If
        /// no handler is attached, the result or error is dropped. When End threw, e.Error holds
        /// the exception and e.Results is null.
        /// </summary>
        private void OnLoadRecordCompleted(object state) {
            if ((this.LoadRecordCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadRecordCompleted(this, new LoadRecordCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that passes a null user state. Callers that must tell overlapping requests
        /// apart in the completed handler should use the overload that takes userState.
        /// </summary>
        public void LoadRecordAsync(string ListUrl, string ListIdOrName, string ID, int versionNo) {
            this.LoadRecordAsync(ListUrl, ListIdOrName, ID, versionNo, null);
        }
        
        public void LoadRecordAsync(string ListUrl, string ListIdOrName, string ID, int versionNo, object userState) {
            // The three delegates are created on first use and cached in fields, so later calls
            // reuse them instead of allocating new ones.
            if ((this.onBeginLoadRecordDelegate == null)) {
                this.onBeginLoadRecordDelegate = new BeginOperationDelegate(this.OnBeginLoadRecord);
            }
            if ((this.onEndLoadRecordDelegate == null)) {
                this.onEndLoadRecordDelegate = new EndOperationDelegate(this.OnEndLoadRecord);
            }
            if ((this.onLoadRecordCompletedDelegate == null)) {
                this.onLoadRecordCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadRecordCompleted);
            }
            // Packs the arguments in the order OnBeginLoadRecord reads them, and versionNo is
            // boxed here. InvokeAsync returns at once, and the outcome arrives only through
            // LoadRecordCompleted.
            base.InvokeAsync(this.onBeginLoadRecordDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        versionNo}, this.onEndLoadRecordDelegate, this.onLoadRecordCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadRecordAttachments(string ListUrl, string ListIdOrName, string ID, System.AsyncCallback callback, object asyncState) {
            // Forwards unchanged to the channel proxy; OnBeginLoadRecordAttachments reaches it
            // through the interface cast.
            return base.Channel.BeginLoadRecordAttachments(ListUrl, ListIdOrName, ID, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AttachmentsResult DataServicesSoap.EndLoadRecordAttachments(System.IAsyncResult result) {
            // Under the standard Begin/End pattern, any fault of the attachment query is thrown
            // here, and ClientBase turns it into the completed event's Error.
            return base.Channel.EndLoadRecordAttachments(result);
        }
        
        /// <summary>
        /// Reads indexes 0 to 2 in the order LoadRecordAttachmentsAsync packs them; all three are
        /// strings, so a null in any slot passes the cast unchanged.
        /// </summary>
        private System.IAsyncResult OnBeginLoadRecordAttachments(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string ID = ((string)(inValues[2]));
            return ((DataServicesSoap)(this)).BeginLoadRecordAttachments(ListUrl, ListIdOrName, ID, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the single AttachmentsResult so that it becomes Results[0] of the completed event
        /// args.
        /// </summary>
        private object[] OnEndLoadRecordAttachments(System.IAsyncResult result) {
            AttachmentsResult retVal = ((DataServicesSoap)(this)).EndLoadRecordAttachments(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Runs on the captured synchronization context; if nothing subscribed to
        /// LoadRecordAttachmentsCompleted, the result is silently discarded.
        /// </summary>
        private void OnLoadRecordAttachmentsCompleted(object state) {
            if ((this.LoadRecordAttachmentsCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadRecordAttachmentsCompleted(this, new LoadRecordAttachmentsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void LoadRecordAttachmentsAsync(string ListUrl, string ListIdOrName, string ID) {
            this.LoadRecordAttachmentsAsync(ListUrl, ListIdOrName, ID, null);
        }
        
        /// <summary>
        /// The caching and packing follow the same steps as LoadRecordAsync, with three arguments
        /// instead of four.
        /// </summary>
        public void LoadRecordAttachmentsAsync(string ListUrl, string ListIdOrName, string ID, object userState) {
            if ((this.onBeginLoadRecordAttachmentsDelegate == null)) {
                this.onBeginLoadRecordAttachmentsDelegate = new BeginOperationDelegate(this.OnBeginLoadRecordAttachments);
            }
            if ((this.onEndLoadRecordAttachmentsDelegate == null)) {
                this.onEndLoadRecordAttachmentsDelegate = new EndOperationDelegate(this.OnEndLoadRecordAttachments);
            }
            if ((this.onLoadRecordAttachmentsCompletedDelegate == null)) {
                this.onLoadRecordAttachmentsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadRecordAttachmentsCompleted);
            }
            // The array order here (ListUrl, ListIdOrName, ID) is the only contract with
            // OnBeginLoadRecordAttachments, so the two must change together.
            base.InvokeAsync(this.onBeginLoadRecordAttachmentsDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID}, this.onEndLoadRecordAttachmentsDelegate, this.onLoadRecordAttachmentsCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginAddRecordAttachment(AddRecordAttachmentRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginAddRecordAttachment(request, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private System.IAsyncResult BeginAddRecordAttachment(string ListUrl, string ListIdOrName, string ID, byte[] data, string filename, System.AsyncCallback callback, object asyncState) {
            AddRecordAttachmentRequest inValue = new AddRecordAttachmentRequest();
            inValue.ListUrl = ListUrl;
            inValue.ListIdOrName = ListIdOrName;
            inValue.ID = ID;
            inValue.data = data;
            inValue.filename = filename;
            // The cast is needed because the message-based Begin is an explicit interface member,
            // while this private overload shares its name.
            return ((DataServicesSoap)(this)).BeginAddRecordAttachment(inValue, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AddRecordAttachmentResponse DataServicesSoap.EndAddRecordAttachment(System.IAsyncResult result) {
            // Returns the whole response message; the private EndAddRecordAttachment below
            // extracts the payload.
            return base.Channel.EndAddRecordAttachment(result);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private VoidResult EndAddRecordAttachment(System.IAsyncResult result) {
            AddRecordAttachmentResponse retVal = ((DataServicesSoap)(this)).EndAddRecordAttachment(result);
            return retVal.AddRecordAttachmentResult;
        }
        
        /// <summary>
        /// Unpacks five values by position: strings at 0 to 2, the byte[] content at 3 and filename
        /// at 4. A swapped order between this method and AddRecordAttachmentAsync would fail the
        /// byte[] cast or silently swap string fields.
        /// </summary>
        private System.IAsyncResult OnBeginAddRecordAttachment(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string ID = ((string)(inValues[2]));
            byte[] data = ((byte[])(inValues[3]));
            string filename = ((string)(inValues[4]));
            // Calls the private loose-argument overload directly, since it is a class member and
            // not an interface member.
            return this.BeginAddRecordAttachment(ListUrl, ListIdOrName, ID, data, filename, callback, asyncState);
        }
        
        /// <summary>
        /// The VoidResult, not the response wrapper, becomes Results[0] for
        /// AddRecordAttachmentCompletedEventArgs.
        /// </summary>
        private object[] OnEndAddRecordAttachment(System.IAsyncResult result) {
            VoidResult retVal = this.EndAddRecordAttachment(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// When the call faulted, e.Results is null and e.Error carries the exception, so handlers
        /// should check Error before reading any result.
        /// </summary>
        private void OnAddRecordAttachmentCompleted(object state) {
            if ((this.AddRecordAttachmentCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.AddRecordAttachmentCompleted(this, new AddRecordAttachmentCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void AddRecordAttachmentAsync(string ListUrl, string ListIdOrName, string ID, byte[] data, string filename) {
            this.AddRecordAttachmentAsync(ListUrl, ListIdOrName, ID, data, filename, null);
        }
        
        /// <summary>
        /// Same lazy delegate caching as the other operations; the byte array travels through the
        /// object array by reference.
        /// </summary>
        public void AddRecordAttachmentAsync(string ListUrl, string ListIdOrName, string ID, byte[] data, string filename, object userState) {
            if ((this.onBeginAddRecordAttachmentDelegate == null)) {
                this.onBeginAddRecordAttachmentDelegate = new BeginOperationDelegate(this.OnBeginAddRecordAttachment);
            }
            if ((this.onEndAddRecordAttachmentDelegate == null)) {
                this.onEndAddRecordAttachmentDelegate = new EndOperationDelegate(this.OnEndAddRecordAttachment);
            }
            if ((this.onAddRecordAttachmentCompletedDelegate == null)) {
                this.onAddRecordAttachmentCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnAddRecordAttachmentCompleted);
            }
            // The order ListUrl, ListIdOrName, ID, data, filename must match the indexes in
            // OnBeginAddRecordAttachment.
            base.InvokeAsync(this.onBeginAddRecordAttachmentDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        data,
                        filename}, this.onEndAddRecordAttachmentDelegate, this.onAddRecordAttachmentCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginGetFieldValueHistory(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetFieldValueHistory(ListUrl, ListIdOrName, ID, fieldName, count, dateDescending, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemValueHistory[] DataServicesSoap.EndGetFieldValueHistory(System.IAsyncResult result) {
            // Returns an array; OnEndGetFieldValueHistory wraps that whole array as one element
            // rather than spreading its items.
            return base.Channel.EndGetFieldValueHistory(result);
        }
        
        /// <summary>
        /// For example, GetFieldValueHistoryAsync("u", "L", "7", "Status", 10, true) yields
        /// inValues[4] as a boxed int 10 and inValues[5] as a boxed true. Each is unboxed with an
        /// exact-type cast, so a long or a string in those slots would throw.
        /// </summary>
        private System.IAsyncResult OnBeginGetFieldValueHistory(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string ID = ((string)(inValues[2]));
            string fieldName = ((string)(inValues[3]));
            int count = ((int)(inValues[4]));
            bool dateDescending = ((bool)(inValues[5]));
            return ((DataServicesSoap)(this)).BeginGetFieldValueHistory(ListUrl, ListIdOrName, ID, fieldName, count, dateDescending, callback, asyncState);
        }
        
        /// <summary>
        /// Results becomes a one-element object array whose item 0 is the entire
        /// ListItemValueHistory[], so even an empty history array still gives Results a length of
        /// 1.
        /// </summary>
        private object[] OnEndGetFieldValueHistory(System.IAsyncResult result) {
            ListItemValueHistory[] retVal = ((DataServicesSoap)(this)).EndGetFieldValueHistory(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raised on the captured context. Cancelled and UserState are copied as ClientBase
        /// reported them, so handlers get back the userState passed to GetFieldValueHistoryAsync.
        /// </summary>
        private void OnGetFieldValueHistoryCompleted(object state) {
            if ((this.GetFieldValueHistoryCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.GetFieldValueHistoryCompleted(this, new GetFieldValueHistoryCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetFieldValueHistoryAsync(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending) {
            this.GetFieldValueHistoryAsync(ListUrl, ListIdOrName, ID, fieldName, count, dateDescending, null);
        }
        
        /// <summary>
        /// Caches the three delegates on first use, then queues the call; the method returns before
        /// any network traffic completes.
        /// </summary>
        public void GetFieldValueHistoryAsync(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending, object userState) {
            if ((this.onBeginGetFieldValueHistoryDelegate == null)) {
                this.onBeginGetFieldValueHistoryDelegate = new BeginOperationDelegate(this.OnBeginGetFieldValueHistory);
            }
            if ((this.onEndGetFieldValueHistoryDelegate == null)) {
                this.onEndGetFieldValueHistoryDelegate = new EndOperationDelegate(this.OnEndGetFieldValueHistory);
            }
            if ((this.onGetFieldValueHistoryCompletedDelegate == null)) {
                this.onGetFieldValueHistoryCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetFieldValueHistoryCompleted);
            }
            // The six values are packed in the order OnBeginGetFieldValueHistory reads them, and
            // count and dateDescending are boxed here.
            base.InvokeAsync(this.onBeginGetFieldValueHistoryDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        fieldName,
                        count,
                        dateDescending}, this.onEndGetFieldValueHistoryDelegate, this.onGetFieldValueHistoryCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadRecordHistory(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadRecordHistory(ListUrl, ListIdOrName, ID, fieldNames, count, dateDescending, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadRecordHistory(System.IAsyncResult result) {
            return base.Channel.EndLoadRecordHistory(result);
        }
        
        /// <summary>
        /// fieldNames at index 3 is cast to string[]; a null array passes the cast and is forwarded
        /// as null. Index 4 must hold an int and index 5 a bool, matching LoadRecordHistoryAsync.
        /// </summary>
        private System.IAsyncResult OnBeginLoadRecordHistory(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string ID = ((string)(inValues[2]));
            string[] fieldNames = ((string[])(inValues[3]));
            int count = ((int)(inValues[4]));
            bool dateDescending = ((bool)(inValues[5]));
            return ((DataServicesSoap)(this)).BeginLoadRecordHistory(ListUrl, ListIdOrName, ID, fieldNames, count, dateDescending, callback, asyncState);
        }
        
        /// <summary>
        /// The ListItemCollectionResult is wrapped as Results[0] for
        /// LoadRecordHistoryCompletedEventArgs.
        /// </summary>
        private object[] OnEndLoadRecordHistory(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadRecordHistory(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Without a LoadRecordHistoryCompleted subscriber, the history result and any error are
        /// both discarded.
        /// </summary>
        private void OnLoadRecordHistoryCompleted(object state) {
            if ((this.LoadRecordHistoryCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadRecordHistoryCompleted(this, new LoadRecordHistoryCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void LoadRecordHistoryAsync(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending) {
            this.LoadRecordHistoryAsync(ListUrl, ListIdOrName, ID, fieldNames, count, dateDescending, null);
        }
        
        /// <summary>
        /// Follows the shared pattern: create the delegates once, pack the arguments positionally,
        /// and let ClientBase drive begin, end and completion.
        /// </summary>
        public void LoadRecordHistoryAsync(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending, object userState) {
            if ((this.onBeginLoadRecordHistoryDelegate == null)) {
                this.onBeginLoadRecordHistoryDelegate = new BeginOperationDelegate(this.OnBeginLoadRecordHistory);
            }
            if ((this.onEndLoadRecordHistoryDelegate == null)) {
                this.onEndLoadRecordHistoryDelegate = new EndOperationDelegate(this.OnEndLoadRecordHistory);
            }
            if ((this.onLoadRecordHistoryCompletedDelegate == null)) {
                this.onLoadRecordHistoryCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadRecordHistoryCompleted);
            }
            base.InvokeAsync(this.onBeginLoadRecordHistoryDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        ID,
                        fieldNames,
                        count,
                        dateDescending}, this.onEndLoadRecordHistoryDelegate, this.onLoadRecordHistoryCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadAll(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadAll(ListUrl, ListIdOrName, viewIdOrName, sortField, sortAscending, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadAll(System.IAsyncResult result) {
            return base.Channel.EndLoadAll(result);
        }
        
        /// <summary>
        /// Reads viewIdOrName at 2, sortField at 3 and a bool sortAscending at 4; swapping
        /// sortField and viewIdOrName would pass the casts but query the wrong view.
        /// </summary>
        private System.IAsyncResult OnBeginLoadAll(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string viewIdOrName = ((string)(inValues[2]));
            string sortField = ((string)(inValues[3]));
            bool sortAscending = ((bool)(inValues[4]));
            return ((DataServicesSoap)(this)).BeginLoadAll(ListUrl, ListIdOrName, viewIdOrName, sortField, sortAscending, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the collection result so LoadAllCompletedEventArgs receives it at Results[0].
        /// </summary>
        private object[] OnEndLoadAll(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadAll(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Completion for LoadAll; e.Error is set and e.Results is null when EndLoadAll threw on
        /// the worker callback.
        /// </summary>
        private void OnLoadAllCompleted(object state) {
            if ((this.LoadAllCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadAllCompleted(this, new LoadAllCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void LoadAllAsync(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending) {
            this.LoadAllAsync(ListUrl, ListIdOrName, viewIdOrName, sortField, sortAscending, null);
        }
        
        /// <summary>
        /// Delegates are cached on first use, as in every other ...Async method in this class.
        /// </summary>
        public void LoadAllAsync(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending, object userState) {
            if ((this.onBeginLoadAllDelegate == null)) {
                this.onBeginLoadAllDelegate = new BeginOperationDelegate(this.OnBeginLoadAll);
            }
            if ((this.onEndLoadAllDelegate == null)) {
                this.onEndLoadAllDelegate = new EndOperationDelegate(this.OnEndLoadAll);
            }
            if ((this.onLoadAllCompletedDelegate == null)) {
                this.onLoadAllCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadAllCompleted);
            }
            // The argument order here defines the positions OnBeginLoadAll unpacks; sortAscending
            // is boxed as a bool and must stay last.
            base.InvokeAsync(this.onBeginLoadAllDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        viewIdOrName,
                        sortField,
                        sortAscending}, this.onEndLoadAllDelegate, this.onLoadAllCompletedDelegate, userState);
        }
    }
}
