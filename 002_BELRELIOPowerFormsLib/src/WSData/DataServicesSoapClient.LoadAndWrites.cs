/*
 * Wraps list loading, record writes and deletes, batch updates, document upload and term lookup of
 * the SOAP service in two call styles. The first style is explicit interface Begin and End pairs
 * that forward straight to the WCF channel. The second is event-style XxxAsync methods: each packs
 * its arguments into an object array, creates and caches three delegates on first use, and hands
 * them to ClientBase.InvokeAsync. The begin delegate unpacks the array by position and calls the
 * interface Begin method, the end delegate wraps the End result in a one-element array, and the
 * completion delegate raises the matching event. The array order in XxxAsync must match the
 * indices read in OnBeginXxx.
 */
namespace BELRELIO.PowerForms.Lib.WSData {
    
    
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>, BELRELIO.PowerForms.Lib.WSData.DataServicesSoap {
        
        /// <summary>
        /// Completion callback for LoadFolderItemsAsync. ClientBase posts it through the
        /// AsyncOperation created when the call started, so handlers run on the caller's
        /// synchronization context where one exists. With no subscriber, the outcome, including any
        /// error, is dropped.
        /// </summary>
        private void OnLoadFolderItemsCompleted(object state) {
            if ((this.loadFolderItemsCompleted != null)) {
                // The state passed to a completion callback by ClientBase is its
                // InvokeAsyncCompletedEventArgs, which carries the outcome of the call.
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                // Results is the array from the end delegate, or null when the begin or end step
                // threw. In that case Error holds the exception, and the args object surfaces it
                // to the handler.
                this.loadFolderItemsCompleted(this, new LoadFolderItemsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload for callers that need no user state. It passes null, so completions of
        /// overlapping calls made this way cannot be told apart by UserState.
        /// </summary>
        public void LoadFolderItemsAsync(string ListUrl, string ListIdOrName, string[] FieldNames, string folderIDs) {
            this.LoadFolderItemsAsync(ListUrl, ListIdOrName, FieldNames, folderIDs, null);
        }

        /// <summary>
        /// The three delegates are created on the first call and kept in fields, so every later
        /// call reuses the same instances instead of allocating new ones.
        /// </summary>
        public void LoadFolderItemsAsync(string ListUrl, string ListIdOrName, string[] FieldNames, string folderIDs, object userState) {
            if ((this.onBeginLoadFolderItemsDelegate == null)) {
                this.onBeginLoadFolderItemsDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginLoadFolderItems);
            }
            if ((this.onEndLoadFolderItemsDelegate == null)) {
                this.onEndLoadFolderItemsDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndLoadFolderItems);
            }
            if ((this.onLoadFolderItemsCompletedDelegate == null)) {
                this.onLoadFolderItemsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadFolderItemsCompleted);
            }
            // Positions 0 to 3 of this array are read back by index in the begin delegate for this
            // operation, so this order is part of the contract between the two.
            base.InvokeAsync(this.onBeginLoadFolderItemsDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        FieldNames,
                        folderIDs}, this.onEndLoadFolderItemsDelegate, this.onLoadFolderItemsCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Explicit interface implementation, reachable only through a DataServicesSoap reference.
        /// That is why OnBeginLoad casts this to the interface. It forwards every argument to the
        /// channel, which sends the request and returns the IAsyncResult that EndLoad consumes.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginLoad(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoad(ListUrl, ListIdOrName, Specs, FieldNames, viewIdOrName, sortField, sortAscending, rowLimit, callback, asyncState);
        }
        
        /// <summary>
        /// Must receive the IAsyncResult returned by BeginLoad on this client. It waits for the
        /// reply if it has not arrived yet, and rethrows any fault or communication error raised by
        /// the call.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndLoad(System.IAsyncResult result) {
            return base.Channel.EndLoad(result);
        }
        
        /// <summary>
        /// Begin delegate given to InvokeAsync. It unpacks the eight values that LoadAsync packed,
        /// in the same order. The callback and asyncState here are supplied by ClientBase and are
        /// not the caller's userState.
        /// </summary>
        private System.IAsyncResult OnBeginLoad(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs = ((BELRELIO.PowerForms.Lib.WSData.SearchSpec[])(inValues[2]));
            string[] FieldNames = ((string[])(inValues[3]));
            string viewIdOrName = ((string)(inValues[4]));
            string sortField = ((string)(inValues[5]));
            // These are unboxing casts: index 6 must hold a boxed bool and index 7 a boxed int. If
            // LoadAsync swapped their positions, the cast would fail before any request was sent,
            // and ClientBase would report the exception as the completion's Error.
            bool sortAscending = ((bool)(inValues[6]));
            int rowLimit = ((int)(inValues[7]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginLoad(ListUrl, ListIdOrName, Specs, FieldNames, viewIdOrName, sortField, sortAscending, rowLimit, callback, asyncState);
        }
        
        /// <summary>
        /// End delegate. It stores the ListItemCollectionResult as the only element of the array
        /// that becomes Results. An exception from EndLoad propagates to ClientBase, which turns it
        /// into Error with null Results.
        /// </summary>
        private object[] OnEndLoad(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndLoad(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises LoadCompleted with typed args built from the four parts of the completion state.
        /// Nothing happens if no handler is attached.
        /// </summary>
        private void OnLoadCompleted(object state) {
            if ((this.loadCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.loadCompleted(this, new LoadCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Delegates to the full overload with a null user state. The eight operation arguments
        /// pass through unchanged.
        /// </summary>
        public void LoadAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit) {
            this.LoadAsync(ListUrl, ListIdOrName, Specs, FieldNames, viewIdOrName, sortField, sortAscending, rowLimit, null);
        }
        
        /// <summary>
        /// Starts the call and returns at once. The outcome arrives only through LoadCompleted, so
        /// a caller that has not subscribed before calling never learns whether the load succeeded.
        /// </summary>
        public void LoadAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit, object userState) {
            if ((this.onBeginLoadDelegate == null)) {
                this.onBeginLoadDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginLoad);
            }
            if ((this.onEndLoadDelegate == null)) {
                this.onEndLoadDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndLoad);
            }
            if ((this.onLoadCompletedDelegate == null)) {
                this.onLoadCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadCompleted);
            }
            // sortAscending and rowLimit are boxed into positions 6 and 7 here. Their order must
            // stay in step with the casts in OnBeginLoad.
            base.InvokeAsync(this.onBeginLoadDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        FieldNames,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        rowLimit}, this.onEndLoadDelegate, this.onLoadCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards the five insert arguments, plus the callback and state, to the channel. No
        /// argument is checked on the client side.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginInsertRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, string FolderName, string fsObjectType, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginInsertRecord(ListUrl, ListIdOrName, Item, FolderName, fsObjectType, callback, asyncState);
        }
        
        /// <summary>
        /// Completes an insert started by BeginInsertRecord and returns the ListItemResult from the
        /// reply, or throws the call's fault.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndInsertRecord(System.IAsyncResult result) {
            return base.Channel.EndInsertRecord(result);
        }
        
        /// <summary>
        /// Reads indices 0 to 4 in the order InsertRecordAsync wrote them. A null Item or
        /// FolderName passes through these reference casts unchanged and is sent as is.
        /// </summary>
        private System.IAsyncResult OnBeginInsertRecord(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            BELRELIO.PowerForms.Lib.WSData.ListItem Item = ((BELRELIO.PowerForms.Lib.WSData.ListItem)(inValues[2]));
            string FolderName = ((string)(inValues[3]));
            string fsObjectType = ((string)(inValues[4]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginInsertRecord(ListUrl, ListIdOrName, Item, FolderName, fsObjectType, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the single ListItemResult so the completion args receive a one-element Results
        /// array.
        /// </summary>
        private object[] OnEndInsertRecord(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndInsertRecord(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises InsertRecordCompleted with the completion outcome, or does nothing when no
        /// handler is attached.
        /// </summary>
        private void OnInsertRecordCompleted(object state) {
            if ((this.insertRecordCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.insertRecordCompleted(this, new InsertRecordCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload with a null user state. It is otherwise identical to the full form below.
        /// </summary>
        public void InsertRecordAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, string FolderName, string fsObjectType) {
            this.InsertRecordAsync(ListUrl, ListIdOrName, Item, FolderName, fsObjectType, null);
        }
        
        /// <summary>
        /// Same pattern as LoadAsync, with five values. fsObjectType sits at index 4 and must stay
        /// last to match OnBeginInsertRecord.
        /// </summary>
        public void InsertRecordAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, string FolderName, string fsObjectType, object userState) {
            if ((this.onBeginInsertRecordDelegate == null)) {
                this.onBeginInsertRecordDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginInsertRecord);
            }
            if ((this.onEndInsertRecordDelegate == null)) {
                this.onEndInsertRecordDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndInsertRecord);
            }
            if ((this.onInsertRecordCompletedDelegate == null)) {
                this.onInsertRecordCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnInsertRecordCompleted);
            }
            base.InvokeAsync(this.onBeginInsertRecordDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item,
                        FolderName,
                        fsObjectType}, this.onEndInsertRecordDelegate, this.onInsertRecordCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards an update of one list item to the channel. It takes only the list location and
        /// the item, with no folder or object type as insert has.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginUpdateRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginUpdateRecord(ListUrl, ListIdOrName, Item, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ListItemResult of the update, or throws the fault the service returned.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndUpdateRecord(System.IAsyncResult result) {
            return base.Channel.EndUpdateRecord(result);
        }
        
        /// <summary>
        /// Three values: list URL, list id or name, and the item. These match the array built in
        /// UpdateRecordAsync.
        /// </summary>
        private System.IAsyncResult OnBeginUpdateRecord(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            BELRELIO.PowerForms.Lib.WSData.ListItem Item = ((BELRELIO.PowerForms.Lib.WSData.ListItem)(inValues[2]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginUpdateRecord(ListUrl, ListIdOrName, Item, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the update result as the sole element of Results.
        /// </summary>
        private object[] OnEndUpdateRecord(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndUpdateRecord(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises UpdateRecordCompleted when at least one handler is attached.
        /// </summary>
        private void OnUpdateRecordCompleted(object state) {
            if ((this.updateRecordCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.updateRecordCompleted(this, new UpdateRecordCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that supplies a null user state to the full UpdateRecordAsync.
        /// </summary>
        public void UpdateRecordAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item) {
            this.UpdateRecordAsync(ListUrl, ListIdOrName, Item, null);
        }
        
        /// <summary>
        /// Caches the three update delegates on first use, then queues the call through InvokeAsync
        /// with the caller's user state.
        /// </summary>
        public void UpdateRecordAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, object userState) {
            if ((this.onBeginUpdateRecordDelegate == null)) {
                this.onBeginUpdateRecordDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginUpdateRecord);
            }
            if ((this.onEndUpdateRecordDelegate == null)) {
                this.onEndUpdateRecordDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndUpdateRecord);
            }
            if ((this.onUpdateRecordCompletedDelegate == null)) {
                this.onUpdateRecordCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnUpdateRecordCompleted);
            }
            base.InvokeAsync(this.onBeginUpdateRecordDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item}, this.onEndUpdateRecordDelegate, this.onUpdateRecordCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards a criteria-based delete to the channel. Specs, view, sort and MaxCount reach
        /// the service unchanged, with no range check on MaxCount here.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginDeleteRecords(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginDeleteRecords(ListUrl, ListIdOrName, Specs, viewIdOrName, sortField, sortAscending, MaxCount, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoidResult for the delete, or throws the call's fault.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.VoidResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndDeleteRecords(System.IAsyncResult result) {
            return base.Channel.EndDeleteRecords(result);
        }
        
        /// <summary>
        /// Seven values, with the bool at index 5 and the int at 6. That is one position earlier
        /// than in OnBeginLoad, because this operation has no FieldNames argument.
        /// </summary>
        private System.IAsyncResult OnBeginDeleteRecords(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs = ((BELRELIO.PowerForms.Lib.WSData.SearchSpec[])(inValues[2]));
            string viewIdOrName = ((string)(inValues[3]));
            string sortField = ((string)(inValues[4]));
            bool sortAscending = ((bool)(inValues[5]));
            int MaxCount = ((int)(inValues[6]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginDeleteRecords(ListUrl, ListIdOrName, Specs, viewIdOrName, sortField, sortAscending, MaxCount, callback, asyncState);
        }
        
        /// <summary>
        /// Even a VoidResult is wrapped in a one-element array, so Results is never empty on
        /// success.
        /// </summary>
        private object[] OnEndDeleteRecords(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.VoidResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndDeleteRecords(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises DeleteRecordsCompleted with args built from the completion state.
        /// </summary>
        private void OnDeleteRecordsCompleted(object state) {
            if ((this.deleteRecordsCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.deleteRecordsCompleted(this, new DeleteRecordsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Passes a null user state to the full DeleteRecordsAsync overload.
        /// </summary>
        public void DeleteRecordsAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount) {
            this.DeleteRecordsAsync(ListUrl, ListIdOrName, Specs, viewIdOrName, sortField, sortAscending, MaxCount, null);
        }
        
        /// <summary>
        /// Packs seven values in the order OnBeginDeleteRecords reads them, then starts the call
        /// without waiting for its result.
        /// </summary>
        public void DeleteRecordsAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount, object userState) {
            if ((this.onBeginDeleteRecordsDelegate == null)) {
                this.onBeginDeleteRecordsDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginDeleteRecords);
            }
            if ((this.onEndDeleteRecordsDelegate == null)) {
                this.onEndDeleteRecordsDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndDeleteRecords);
            }
            if ((this.onDeleteRecordsCompletedDelegate == null)) {
                this.onDeleteRecordsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnDeleteRecordsCompleted);
            }
            base.InvokeAsync(this.onBeginDeleteRecordsDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        MaxCount}, this.onEndDeleteRecordsDelegate, this.onDeleteRecordsCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards a delete against another farm to the channel. Source and target URLs, the
        /// target list and a credentials name travel alongside the search criteria.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginDeleteRecordsInAnotherFarm(string sourceUrl, string targetUrl, string targetList, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] specs, string viewIdOrName, string sortField, bool sortAscending, int maxCount, string credentialsName, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginDeleteRecordsInAnotherFarm(sourceUrl, targetUrl, targetList, specs, viewIdOrName, sortField, sortAscending, maxCount, credentialsName, callback, asyncState);
        }
        
        /// <summary>
        /// Completes the cross-farm delete and returns its VoidResult, or throws the call's fault.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.VoidResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndDeleteRecordsInAnotherFarm(System.IAsyncResult result) {
            return base.Channel.EndDeleteRecordsInAnotherFarm(result);
        }
        
        /// <summary>
        /// Nine values, ending with credentialsName at index 8. Adding a parameter means appending
        /// it after credentialsName in DeleteRecordsInAnotherFarmAsync and reading index 9 here.
        /// </summary>
        private System.IAsyncResult OnBeginDeleteRecordsInAnotherFarm(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string sourceUrl = ((string)(inValues[0]));
            string targetUrl = ((string)(inValues[1]));
            string targetList = ((string)(inValues[2]));
            BELRELIO.PowerForms.Lib.WSData.SearchSpec[] specs = ((BELRELIO.PowerForms.Lib.WSData.SearchSpec[])(inValues[3]));
            string viewIdOrName = ((string)(inValues[4]));
            string sortField = ((string)(inValues[5]));
            bool sortAscending = ((bool)(inValues[6]));
            int maxCount = ((int)(inValues[7]));
            string credentialsName = ((string)(inValues[8]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginDeleteRecordsInAnotherFarm(sourceUrl, targetUrl, targetList, specs, viewIdOrName, sortField, sortAscending, maxCount, credentialsName, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the cross-farm VoidResult as the single element of Results.
        /// </summary>
        private object[] OnEndDeleteRecordsInAnotherFarm(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.VoidResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndDeleteRecordsInAnotherFarm(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises DeleteRecordsInAnotherFarmCompleted, kept separate from the same-farm
        /// DeleteRecordsCompleted event.
        /// </summary>
        private void OnDeleteRecordsInAnotherFarmCompleted(object state) {
            if ((this.deleteRecordsInAnotherFarmCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.deleteRecordsInAnotherFarmCompleted(this, new DeleteRecordsInAnotherFarmCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Convenience form that supplies a null user state.
        /// </summary>
        public void DeleteRecordsInAnotherFarmAsync(string sourceUrl, string targetUrl, string targetList, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] specs, string viewIdOrName, string sortField, bool sortAscending, int maxCount, string credentialsName) {
            this.DeleteRecordsInAnotherFarmAsync(sourceUrl, targetUrl, targetList, specs, viewIdOrName, sortField, sortAscending, maxCount, credentialsName, null);
        }
        
        /// <summary>
        /// Builds the nine-value array, with maxCount boxed at index 7 and credentialsName at 8,
        /// then queues the call through InvokeAsync.
        /// </summary>
        public void DeleteRecordsInAnotherFarmAsync(string sourceUrl, string targetUrl, string targetList, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] specs, string viewIdOrName, string sortField, bool sortAscending, int maxCount, string credentialsName, object userState) {
            if ((this.onBeginDeleteRecordsInAnotherFarmDelegate == null)) {
                this.onBeginDeleteRecordsInAnotherFarmDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginDeleteRecordsInAnotherFarm);
            }
            if ((this.onEndDeleteRecordsInAnotherFarmDelegate == null)) {
                this.onEndDeleteRecordsInAnotherFarmDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndDeleteRecordsInAnotherFarm);
            }
            if ((this.onDeleteRecordsInAnotherFarmCompletedDelegate == null)) {
                this.onDeleteRecordsInAnotherFarmCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnDeleteRecordsInAnotherFarmCompleted);
            }
            base.InvokeAsync(this.onBeginDeleteRecordsInAnotherFarmDelegate, new object[] {
                        sourceUrl,
                        targetUrl,
                        targetList,
                        specs,
                        viewIdOrName,
                        sortField,
                        sortAscending,
                        maxCount,
                        credentialsName}, this.onEndDeleteRecordsInAnotherFarmDelegate, this.onDeleteRecordsInAnotherFarmCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards deletion of a single item to the channel, identified by the ListItem passed in.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginDeleteRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginDeleteRecord(ListUrl, ListIdOrName, Item, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoidResult for the single-item delete, or throws the call's fault.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.VoidResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndDeleteRecord(System.IAsyncResult result) {
            return base.Channel.EndDeleteRecord(result);
        }
        
        /// <summary>
        /// Three values, in the same layout as OnBeginUpdateRecord: URL, list id or name, item.
        /// </summary>
        private System.IAsyncResult OnBeginDeleteRecord(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            BELRELIO.PowerForms.Lib.WSData.ListItem Item = ((BELRELIO.PowerForms.Lib.WSData.ListItem)(inValues[2]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginDeleteRecord(ListUrl, ListIdOrName, Item, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the VoidResult so Results has one element.
        /// </summary>
        private object[] OnEndDeleteRecord(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.VoidResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndDeleteRecord(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises DeleteRecordCompleted, distinct from the DeleteRecordsCompleted event of the
        /// criteria-based delete.
        /// </summary>
        private void OnDeleteRecordCompleted(object state) {
            if ((this.deleteRecordCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.deleteRecordCompleted(this, new DeleteRecordCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void DeleteRecordAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item) {
            this.DeleteRecordAsync(ListUrl, ListIdOrName, Item, null);
        }
        
        /// <summary>
        /// Caches the delete-record delegates on the first call and reuses them afterwards.
        /// </summary>
        public void DeleteRecordAsync(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, object userState) {
            if ((this.onBeginDeleteRecordDelegate == null)) {
                this.onBeginDeleteRecordDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginDeleteRecord);
            }
            if ((this.onEndDeleteRecordDelegate == null)) {
                this.onEndDeleteRecordDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndDeleteRecord);
            }
            if ((this.onDeleteRecordCompletedDelegate == null)) {
                this.onDeleteRecordCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnDeleteRecordCompleted);
            }
            base.InvokeAsync(this.onBeginDeleteRecordDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Item}, this.onEndDeleteRecordDelegate, this.onDeleteRecordCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards an array of commands and the continueOnError flag to the channel as one
        /// request.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginUpdateBatch(BELRELIO.PowerForms.Lib.WSData.DataCommand[] commands, bool continueOnError, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginUpdateBatch(commands, continueOnError, callback, asyncState);
        }
        
        /// <summary>
        /// Returns one array of ListItemResult for the whole batch, or throws the call's fault.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemResult[] BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndUpdateBatch(System.IAsyncResult result) {
            return base.Channel.EndUpdateBatch(result);
        }
        
        /// <summary>
        /// Two values: the command array at index 0 and the boxed bool at index 1.
        /// </summary>
        private System.IAsyncResult OnBeginUpdateBatch(object[] inValues, System.AsyncCallback callback, object asyncState) {
            BELRELIO.PowerForms.Lib.WSData.DataCommand[] commands = ((BELRELIO.PowerForms.Lib.WSData.DataCommand[])(inValues[0]));
            bool continueOnError = ((bool)(inValues[1]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginUpdateBatch(commands, continueOnError, callback, asyncState);
        }
        
        /// <summary>
        /// The returned array is stored as a single element, not spread out, so Results has length
        /// one whatever the batch size. For example, three results still give a Results array of
        /// one element.
        /// </summary>
        private object[] OnEndUpdateBatch(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemResult[] retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndUpdateBatch(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises UpdateBatchCompleted once for the whole batch.
        /// </summary>
        private void OnUpdateBatchCompleted(object state) {
            if ((this.updateBatchCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.updateBatchCompleted(this, new UpdateBatchCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void UpdateBatchAsync(BELRELIO.PowerForms.Lib.WSData.DataCommand[] commands, bool continueOnError) {
            this.UpdateBatchAsync(commands, continueOnError, null);
        }
        
        /// <summary>
        /// Packs the command array and flag, then queues one InvokeAsync call for the entire batch.
        /// </summary>
        public void UpdateBatchAsync(BELRELIO.PowerForms.Lib.WSData.DataCommand[] commands, bool continueOnError, object userState) {
            if ((this.onBeginUpdateBatchDelegate == null)) {
                this.onBeginUpdateBatchDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginUpdateBatch);
            }
            if ((this.onEndUpdateBatchDelegate == null)) {
                this.onEndUpdateBatchDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndUpdateBatch);
            }
            if ((this.onUpdateBatchCompletedDelegate == null)) {
                this.onUpdateBatchCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnUpdateBatchCompleted);
            }
            base.InvokeAsync(this.onBeginUpdateBatchDelegate, new object[] {
                        commands,
                        continueOnError}, this.onEndUpdateBatchDelegate, this.onUpdateBatchCompletedDelegate, userState);
        }
        
        /// <summary>
        /// This interface method takes the whole request message, not separate arguments. Inside
        /// the class it is reached only through the interface cast in the private overload below.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginUploadInDocumentLibrary(BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginUploadInDocumentLibrary(request, callback, asyncState);
        }
        
        /// <summary>
        /// Private flat overload. It copies the seven arguments into a new request object field by
        /// field, then starts the call through the interface method. The contents array is stored
        /// by reference, not copied.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private System.IAsyncResult BeginUploadInDocumentLibrary(string siteUrl, string listIdOrName, string folderName, string fileName, byte[] contents, BELRELIO.PowerForms.Lib.WSData.ListItem attributes, bool overwrite, System.AsyncCallback callback, object asyncState) {
            BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryRequest inValue = new BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryRequest();
            inValue.siteUrl = siteUrl;
            inValue.listIdOrName = listIdOrName;
            inValue.folderName = folderName;
            inValue.fileName = fileName;
            inValue.contents = contents;
            inValue.attributes = attributes;
            inValue.overwrite = overwrite;
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginUploadInDocumentLibrary(inValue, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the response wrapper, which still has to be unwrapped to reach the item result.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryResponse BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndUploadInDocumentLibrary(System.IAsyncResult result) {
            return base.Channel.EndUploadInDocumentLibrary(result);
        }
        
        /// <summary>
        /// Private counterpart of the interface End method. A call to EndUploadInDocumentLibrary on
        /// this resolves here, because the explicit interface member is not reachable by name
        /// through this.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private BELRELIO.PowerForms.Lib.WSData.ListItemResult EndUploadInDocumentLibrary(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryResponse retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndUploadInDocumentLibrary(result);
            // Only the inner ListItemResult is passed on; the response wrapper never reaches the
            // completion args.
            return retVal.UploadInDocumentLibraryResult;
        }
        
        /// <summary>
        /// Unlike the other begin delegates, this one calls the private flat overload on this
        /// instead of casting to the interface, because the interface method expects a request
        /// object.
        /// </summary>
        private System.IAsyncResult OnBeginUploadInDocumentLibrary(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string siteUrl = ((string)(inValues[0]));
            string listIdOrName = ((string)(inValues[1]));
            string folderName = ((string)(inValues[2]));
            string fileName = ((string)(inValues[3]));
            byte[] contents = ((byte[])(inValues[4]));
            BELRELIO.PowerForms.Lib.WSData.ListItem attributes = ((BELRELIO.PowerForms.Lib.WSData.ListItem)(inValues[5]));
            // overwrite is the last value, unboxed from index 6, so its position must match
            // UploadInDocumentLibraryAsync.
            bool overwrite = ((bool)(inValues[6]));
            return this.BeginUploadInDocumentLibrary(siteUrl, listIdOrName, folderName, fileName, contents, attributes, overwrite, callback, asyncState);
        }
        
        /// <summary>
        /// Calls the private End overload, so Results holds the unwrapped ListItemResult rather
        /// than the response wrapper.
        /// </summary>
        private object[] OnEndUploadInDocumentLibrary(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSData.ListItemResult retVal = this.EndUploadInDocumentLibrary(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises UploadInDocumentLibraryCompleted with the unwrapped result, or does nothing when
        /// no handler is attached.
        /// </summary>
        private void OnUploadInDocumentLibraryCompleted(object state) {
            if ((this.uploadInDocumentLibraryCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.uploadInDocumentLibraryCompleted(this, new UploadInDocumentLibraryCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Supplies a null user state to the full upload overload.
        /// </summary>
        public void UploadInDocumentLibraryAsync(string siteUrl, string listIdOrName, string folderName, string fileName, byte[] contents, BELRELIO.PowerForms.Lib.WSData.ListItem attributes, bool overwrite) {
            this.UploadInDocumentLibraryAsync(siteUrl, listIdOrName, folderName, fileName, contents, attributes, overwrite, null);
        }
        
        /// <summary>
        /// Packs the seven upload values, including the byte array, and queues the call. The
        /// contents array is handed on by reference.
        /// </summary>
        public void UploadInDocumentLibraryAsync(string siteUrl, string listIdOrName, string folderName, string fileName, byte[] contents, BELRELIO.PowerForms.Lib.WSData.ListItem attributes, bool overwrite, object userState) {
            if ((this.onBeginUploadInDocumentLibraryDelegate == null)) {
                this.onBeginUploadInDocumentLibraryDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.BeginOperationDelegate(this.OnBeginUploadInDocumentLibrary);
            }
            if ((this.onEndUploadInDocumentLibraryDelegate == null)) {
                this.onEndUploadInDocumentLibraryDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.EndOperationDelegate(this.OnEndUploadInDocumentLibrary);
            }
            if ((this.onUploadInDocumentLibraryCompletedDelegate == null)) {
                this.onUploadInDocumentLibraryCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnUploadInDocumentLibraryCompleted);
            }
            base.InvokeAsync(this.onBeginUploadInDocumentLibraryDelegate, new object[] {
                        siteUrl,
                        listIdOrName,
                        folderName,
                        fileName,
                        contents,
                        attributes,
                        overwrite}, this.onEndUploadInDocumentLibraryDelegate, this.onUploadInDocumentLibraryCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards the eight term query arguments, including the maxTerms limit and both matching
        /// flags, straight to the channel.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginGetTermsByTermSet(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetTermsByTermSet(siteUrl, termStoreName, termSetIdOrName, anchorId, termString, maxTerms, exactMatch, onlyTermsAvailableForTagging, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ListItemCollectionResult of the term query, or throws the fault the service
        /// returned.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndGetTermsByTermSet(System.IAsyncResult result) {
            return base.Channel.EndGetTermsByTermSet(result);
        }
    }
}
