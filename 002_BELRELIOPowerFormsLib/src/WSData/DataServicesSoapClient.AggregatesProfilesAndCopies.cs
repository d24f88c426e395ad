/*
 * Exposes a SOAP data service's operations for aggregated and counted list loads, user profiles,
 * file and item copies, attachment deletion and folder item loads through a WCF ClientBase client.
 * The explicit DataServicesSoap Begin/End members pass their arguments straight to base.Channel.
 * The event-based XxxAsync methods pack their arguments into an object array and give
 * ClientBase.InvokeAsync three cached delegates. The first is an OnBegin adapter that unpacks the
 * array by position and calls the Begin member. The second is an OnEnd adapter that calls the End
 * member and wraps its typed result in a one-element array. The third is an OnCompleted handler
 * that turns ClientBase's completion arguments into an operation-specific event-args object and
 * raises the matching event. The delegate fields and events are instance state shared by these
 * methods, and the array order written in an XxxAsync method must match the indexes its OnBegin
 * adapter reads.
 */
namespace BELRELIO.PowerForms.Lib.WSData {
    
    
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        
        /// <summary>
        /// An explicit interface member, so callers reach it only through a DataServicesSoap
        /// reference. It forwards all eight request values plus callback and asyncState unchanged
        /// to base.Channel, which ClientBase creates on first access. The attribute only hides the
        /// member from default IntelliSense listings.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadAggregated(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadAggregated(ListUrl, ListIdOrName, Specs, GroupByFields, SummaryFields, viewIdOrName, sortField, sortAscending, callback, asyncState);
        }
        
        /// <summary>
        /// Must receive the IAsyncResult returned by BeginLoadAggregated on this client. The
        /// channel finishes the call here and returns the ListItemCollectionResult, and a service
        /// or transport fault surfaces as an exception from this End call, not from Begin.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadAggregated(System.IAsyncResult result) {
            return base.Channel.EndLoadAggregated(result);
        }
        
        /// <summary>
        /// Begin adapter passed to InvokeAsync. It reads inValues by fixed position, so the array
        /// built in LoadAggregatedAsync must keep the same order, for example Specs at index 2 and
        /// the boxed sortAscending at index 7. If sortField and sortAscending were swapped in the
        /// array, the (bool) unbox of a string would throw InvalidCastException.
        /// </summary>
        private System.IAsyncResult OnBeginLoadAggregated(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            SearchSpec[] Specs = ((SearchSpec[])(inValues[2]));
            string[] GroupByFields = ((string[])(inValues[3]));
            string[] SummaryFields = ((string[])(inValues[4]));
            string viewIdOrName = ((string)(inValues[5]));
            string sortField = ((string)(inValues[6]));
            bool sortAscending = ((bool)(inValues[7]));
            // Calls through the interface cast, so the request goes through the explicit Begin
            // member above rather than reaching base.Channel from two places.
            return ((DataServicesSoap)(this)).BeginLoadAggregated(ListUrl, ListIdOrName, Specs, GroupByFields, SummaryFields, viewIdOrName, sortField, sortAscending, callback, asyncState);
        }
        
        /// <summary>
        /// End adapter that InvokeAsync calls after the begin call signals completion. The
        /// one-element array it returns becomes e.Results in OnLoadAggregatedCompleted. An
        /// exception thrown by EndLoadAggregated is caught by ClientBase and reported as e.Error
        /// instead of propagating to the caller.
        /// </summary>
        private object[] OnEndLoadAggregated(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadAggregated(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Runs as the SendOrPostCallback that ClientBase posts through the AsyncOperation created
        /// when InvokeAsync was called. With a UI synchronization context, it therefore runs on the
        /// thread that started the call. The state argument is cast to ClientBase's
        /// InvokeAsyncCompletedEventArgs.
        /// </summary>
        private void OnLoadAggregatedCompleted(object state) {
            // With no subscriber, the result is dropped without notice, including any error or
            // cancellation flag.
            if ((this.LoadAggregatedCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadAggregatedCompleted(this, new LoadAggregatedCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void LoadAggregatedAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending) {
            // Convenience overload that passes a null userState. The completed event then reports
            // null in UserState, so results from overlapping calls cannot be matched by UserState.
            this.LoadAggregatedAsync(ListUrl, ListIdOrName, Specs, GroupByFields, SummaryFields, viewIdOrName, sortField, sortAscending, null);
        }
        
        /// <remarks/>
        public void LoadAggregatedAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending, object userState) {
            // The three delegates are created on the first call and kept in fields, so later calls
            // reuse the same instances instead of allocating new ones.
            if ((this.onBeginLoadAggregatedDelegate == null)) {
                this.onBeginLoadAggregatedDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginLoadAggregated);
            }
            if ((this.onEndLoadAggregatedDelegate == null)) {
                this.onEndLoadAggregatedDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndLoadAggregated);
            }
            if ((this.onLoadAggregatedCompletedDelegate == null)) {
                this.onLoadAggregatedCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadAggregatedCompleted);
            }
            // Boxes sortAscending into the object array, and the order here defines the indexes
            // OnBeginLoadAggregated reads. InvokeAsync returns at once, and the outcome arrives
            // only through the LoadAggregatedCompleted event.
            base.InvokeAsync(this.onBeginLoadAggregatedDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        GroupByFields,
                        SummaryFields,
                        viewIdOrName,
                        sortField,
                        sortAscending}, this.onEndLoadAggregatedDelegate, this.onLoadAggregatedCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Same shape as BeginLoadAggregated but without SummaryFields. Each later value moves one
        /// position down in the packed array used by the event-based path below.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadCountByFieldNameAndValue(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadCountByFieldNameAndValue(ListUrl, ListIdOrName, Specs, GroupByFields, viewIdOrName, sortField, sortAscending, callback, asyncState);
        }
        
        /// <summary>
        /// Pairs with BeginLoadCountByFieldNameAndValue and yields a ListItemCollectionResult, like
        /// the aggregated load. Faults from the call are thrown here.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadCountByFieldNameAndValue(System.IAsyncResult result) {
            return base.Channel.EndLoadCountByFieldNameAndValue(result);
        }
        
        /// <summary>
        /// Unpacks seven values, with sortAscending at index 6 instead of 7 because SummaryFields
        /// is absent. If this adapter reused OnBeginLoadAggregated's indexes, it would read
        /// sortAscending as a string, throwing InvalidCastException, and would then read past the
        /// array's end at index 7.
        /// </summary>
        private System.IAsyncResult OnBeginLoadCountByFieldNameAndValue(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            SearchSpec[] Specs = ((SearchSpec[])(inValues[2]));
            string[] GroupByFields = ((string[])(inValues[3]));
            string viewIdOrName = ((string)(inValues[4]));
            string sortField = ((string)(inValues[5]));
            bool sortAscending = ((bool)(inValues[6]));
            return ((DataServicesSoap)(this)).BeginLoadCountByFieldNameAndValue(ListUrl, ListIdOrName, Specs, GroupByFields, viewIdOrName, sortField, sortAscending, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the typed result in a one-element array for ClientBase.
        /// LoadCountByFieldNameAndValueCompletedEventArgs receives that array as its results.
        /// </summary>
        private object[] OnEndLoadCountByFieldNameAndValue(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadCountByFieldNameAndValue(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Converts ClientBase's completion arguments into the operation's own event-args type,
        /// passing Results, Error, Cancelled and UserState in that order. It is skipped when
        /// nothing is subscribed.
        /// </summary>
        private void OnLoadCountByFieldNameAndValueCompleted(object state) {
            if ((this.LoadCountByFieldNameAndValueCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadCountByFieldNameAndValueCompleted(this, new LoadCountByFieldNameAndValueCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void LoadCountByFieldNameAndValueAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending) {
            // Null userState overload. Completion is reported only through
            // LoadCountByFieldNameAndValueCompleted.
            this.LoadCountByFieldNameAndValueAsync(ListUrl, ListIdOrName, Specs, GroupByFields, viewIdOrName, sortField, sortAscending, null);
        }
        
        /// <remarks/>
        public void LoadCountByFieldNameAndValueAsync(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending, object userState) {
            // Lazily creates the begin, end and completion delegates for this operation. The
            // fields persist on the client instance, so only the first call allocates them.
            if ((this.onBeginLoadCountByFieldNameAndValueDelegate == null)) {
                this.onBeginLoadCountByFieldNameAndValueDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginLoadCountByFieldNameAndValue);
            }
            if ((this.onEndLoadCountByFieldNameAndValueDelegate == null)) {
                this.onEndLoadCountByFieldNameAndValueDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndLoadCountByFieldNameAndValue);
            }
            if ((this.onLoadCountByFieldNameAndValueCompletedDelegate == null)) {
                this.onLoadCountByFieldNameAndValueCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadCountByFieldNameAndValueCompleted);
            }
            // Seven-entry array whose positions 0 through 6 match the casts in
            // OnBeginLoadCountByFieldNameAndValue.
            base.InvokeAsync(this.onBeginLoadCountByFieldNameAndValueDelegate, new object[] {
                        ListUrl,
                        ListIdOrName,
                        Specs,
                        GroupByFields,
                        viewIdOrName,
                        sortField,
                        sortAscending}, this.onEndLoadCountByFieldNameAndValueDelegate, this.onLoadCountByFieldNameAndValueCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Takes a SiteUrl instead of a list URL and list identifier, and forwards it with Specs
        /// and FieldNames as given.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadUserProfiles(string SiteUrl, SearchSpec[] Specs, string[] FieldNames, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadUserProfiles(SiteUrl, Specs, FieldNames, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadUserProfiles(System.IAsyncResult result) {
            return base.Channel.EndLoadUserProfiles(result);
        }
        
        /// <summary>
        /// Three-slot unpack: SiteUrl at 0, Specs at 1 and FieldNames at 2. Casting a null entry to
        /// these reference types gives null without error, so absent filters or field lists pass
        /// through this adapter unchecked.
        /// </summary>
        private System.IAsyncResult OnBeginLoadUserProfiles(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string SiteUrl = ((string)(inValues[0]));
            SearchSpec[] Specs = ((SearchSpec[])(inValues[1]));
            string[] FieldNames = ((string[])(inValues[2]));
            return ((DataServicesSoap)(this)).BeginLoadUserProfiles(SiteUrl, Specs, FieldNames, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the End result in a one-element array, the form ClientBase expects from an end
        /// delegate.
        /// </summary>
        private object[] OnEndLoadUserProfiles(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadUserProfiles(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises LoadUserProfilesCompleted on the context captured at call time. The event args
        /// are built here from the four ClientBase completion fields.
        /// </summary>
        private void OnLoadUserProfilesCompleted(object state) {
            if ((this.LoadUserProfilesCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.LoadUserProfilesCompleted(this, new LoadUserProfilesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void LoadUserProfilesAsync(string SiteUrl, SearchSpec[] Specs, string[] FieldNames) {
            // Null userState overload of LoadUserProfilesAsync.
            this.LoadUserProfilesAsync(SiteUrl, Specs, FieldNames, null);
        }
        
        /// <remarks/>
        public void LoadUserProfilesAsync(string SiteUrl, SearchSpec[] Specs, string[] FieldNames, object userState) {
            // Creates the three delegates for this operation on the first call and reuses them
            // afterwards.
            if ((this.onBeginLoadUserProfilesDelegate == null)) {
                this.onBeginLoadUserProfilesDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginLoadUserProfiles);
            }
            if ((this.onEndLoadUserProfilesDelegate == null)) {
                this.onEndLoadUserProfilesDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndLoadUserProfiles);
            }
            if ((this.onLoadUserProfilesCompletedDelegate == null)) {
                this.onLoadUserProfilesCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadUserProfilesCompleted);
            }
            // The order SiteUrl, Specs, FieldNames must match the indexes in
            // OnBeginLoadUserProfiles.
            base.InvokeAsync(this.onBeginLoadUserProfilesDelegate, new object[] {
                        SiteUrl,
                        Specs,
                        FieldNames}, this.onEndLoadUserProfilesDelegate, this.onLoadUserProfilesCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Single-profile lookup that forwards both AccountName and UserID as given. This code does
        /// not require either of them to be set.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadUserProfile(string SiteUrl, string AccountName, string UserID, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadUserProfile(SiteUrl, AccountName, UserID, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadUserProfile(System.IAsyncResult result) {
            return base.Channel.EndLoadUserProfile(result);
        }
        
        /// <summary>
        /// Unpacks three strings by position. Swapping AccountName and UserID in the packing array
        /// would not throw, since both are strings, and would silently send them in the wrong
        /// parameters.
        /// </summary>
        private System.IAsyncResult OnBeginLoadUserProfile(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string SiteUrl = ((string)(inValues[0]));
            string AccountName = ((string)(inValues[1]));
            string UserID = ((string)(inValues[2]));
            return ((DataServicesSoap)(this)).BeginLoadUserProfile(SiteUrl, AccountName, UserID, callback, asyncState);
        }
        
        /// <summary>
        /// End adapter. A fault from EndLoadUserProfile is captured by ClientBase as the completion
        /// error.
        /// </summary>
        private object[] OnEndLoadUserProfile(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadUserProfile(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// The member checked and invoked here is loadUserProfileCompleted, with a lower-case
        /// initial, unlike the list operations above. A rename must change both the null check and
        /// the invocation together.
        /// </summary>
        private void OnLoadUserProfileCompleted(object state) {
            if ((this.loadUserProfileCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.loadUserProfileCompleted(this, new LoadUserProfileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void LoadUserProfileAsync(string SiteUrl, string AccountName, string UserID) {
            // Null userState overload of LoadUserProfileAsync.
            this.LoadUserProfileAsync(SiteUrl, AccountName, UserID, null);
        }
        
        /// <remarks/>
        public void LoadUserProfileAsync(string SiteUrl, string AccountName, string UserID, object userState) {
            // Creates the begin, end and completion delegates for this operation on the first call
            // only.
            if ((this.onBeginLoadUserProfileDelegate == null)) {
                this.onBeginLoadUserProfileDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginLoadUserProfile);
            }
            if ((this.onEndLoadUserProfileDelegate == null)) {
                this.onEndLoadUserProfileDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndLoadUserProfile);
            }
            if ((this.onLoadUserProfileCompletedDelegate == null)) {
                this.onLoadUserProfileCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadUserProfileCompleted);
            }
            // Packs SiteUrl, AccountName and UserID at indexes 0, 1 and 2, as read by
            // OnBeginLoadUserProfile.
            base.InvokeAsync(this.onBeginLoadUserProfileDelegate, new object[] {
                        SiteUrl,
                        AccountName,
                        UserID}, this.onEndLoadUserProfileDelegate, this.onLoadUserProfileCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Forwards nine request values, including the ListItem attributes object and the overwrite
        /// flag, to the channel unchanged. The End side yields a ListItemResult, a single item
        /// rather than a collection.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginCopyFile(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginCopyFile(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemResult DataServicesSoap.EndCopyFile(System.IAsyncResult result) {
            return base.Channel.EndCopyFile(result);
        }
        
        /// <summary>
        /// Unpacks nine values. attributes at index 7 is cast to ListItem, and overwrite at index 8
        /// is unboxed to bool; a null in slot 8 would make that unbox throw NullReferenceException.
        /// </summary>
        private System.IAsyncResult OnBeginCopyFile(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string sourceUrl = ((string)(inValues[0]));
            string sourceList = ((string)(inValues[1]));
            string docID = ((string)(inValues[2]));
            string targetUrl = ((string)(inValues[3]));
            string targetList = ((string)(inValues[4]));
            string targetFolder = ((string)(inValues[5]));
            string targetFileName = ((string)(inValues[6]));
            ListItem attributes = ((ListItem)(inValues[7]));
            bool overwrite = ((bool)(inValues[8]));
            return ((DataServicesSoap)(this)).BeginCopyFile(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, callback, asyncState);
        }
        
        /// <summary>
        /// End adapter that wraps the ListItemResult in a one-element array for ClientBase.
        /// </summary>
        private object[] OnEndCopyFile(System.IAsyncResult result) {
            ListItemResult retVal = ((DataServicesSoap)(this)).EndCopyFile(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises copyFileCompleted through CopyFileCompletedEventArgs. It does nothing if that
        /// member is null.
        /// </summary>
        private void OnCopyFileCompleted(object state) {
            if ((this.copyFileCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.copyFileCompleted(this, new CopyFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void CopyFileAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite) {
            // Null userState overload of CopyFileAsync.
            this.CopyFileAsync(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, null);
        }
        
        /// <remarks/>
        public void CopyFileAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, object userState) {
            // Creates the begin, end and completion delegates on the first CopyFileAsync call and
            // keeps them for reuse.
            if ((this.onBeginCopyFileDelegate == null)) {
                this.onBeginCopyFileDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginCopyFile);
            }
            if ((this.onEndCopyFileDelegate == null)) {
                this.onEndCopyFileDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndCopyFile);
            }
            if ((this.onCopyFileCompletedDelegate == null)) {
                this.onCopyFileCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCopyFileCompleted);
            }
            // Nine entries, with overwrite boxed last at index 8, matching OnBeginCopyFile.
            base.InvokeAsync(this.onBeginCopyFileDelegate, new object[] {
                        sourceUrl,
                        sourceList,
                        docID,
                        targetUrl,
                        targetList,
                        targetFolder,
                        targetFileName,
                        attributes,
                        overwrite}, this.onEndCopyFileDelegate, this.onCopyFileCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Adds matchingFieldName, matchingFieldValue and credentialsName to a copy request. This
        /// client passes them through without checking them.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginCopyListItemWithAttachmentsToAnotherFarmSite(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginCopyListItemWithAttachmentsToAnotherFarmSite(sourceUrl, sourceList, itemID, targetUrl, targetList, attributes, matchingFieldName, matchingFieldValue, credentialsName, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemResult DataServicesSoap.EndCopyListItemWithAttachmentsToAnotherFarmSite(System.IAsyncResult result) {
            return base.Channel.EndCopyListItemWithAttachmentsToAnotherFarmSite(result);
        }
        
        /// <summary>
        /// Unlike the file copy adapters, attributes sits at index 5 here, and the last three slots
        /// are all strings. No value is unboxed in this adapter, so a misordered array fails only
        /// if a string and the ListItem change places.
        /// </summary>
        private System.IAsyncResult OnBeginCopyListItemWithAttachmentsToAnotherFarmSite(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string sourceUrl = ((string)(inValues[0]));
            string sourceList = ((string)(inValues[1]));
            string itemID = ((string)(inValues[2]));
            string targetUrl = ((string)(inValues[3]));
            string targetList = ((string)(inValues[4]));
            ListItem attributes = ((ListItem)(inValues[5]));
            string matchingFieldName = ((string)(inValues[6]));
            string matchingFieldValue = ((string)(inValues[7]));
            string credentialsName = ((string)(inValues[8]));
            return ((DataServicesSoap)(this)).BeginCopyListItemWithAttachmentsToAnotherFarmSite(sourceUrl, sourceList, itemID, targetUrl, targetList, attributes, matchingFieldName, matchingFieldValue, credentialsName, callback, asyncState);
        }
        
        /// <summary>
        /// End adapter. Its ListItemResult reaches subscribers as the single entry of e.Results.
        /// </summary>
        private object[] OnEndCopyListItemWithAttachmentsToAnotherFarmSite(System.IAsyncResult result) {
            ListItemResult retVal = ((DataServicesSoap)(this)).EndCopyListItemWithAttachmentsToAnotherFarmSite(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises copyListItemWithAttachmentsToAnotherFarmSiteCompleted if it is set. Without a
        /// subscriber, the outcome and any error are dropped.
        /// </summary>
        private void OnCopyListItemWithAttachmentsToAnotherFarmSiteCompleted(object state) {
            if ((this.copyListItemWithAttachmentsToAnotherFarmSiteCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.copyListItemWithAttachmentsToAnotherFarmSiteCompleted(this, new CopyListItemWithAttachmentsToAnotherFarmSiteCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void CopyListItemWithAttachmentsToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName) {
            // Null userState overload of CopyListItemWithAttachmentsToAnotherFarmSiteAsync.
            this.CopyListItemWithAttachmentsToAnotherFarmSiteAsync(sourceUrl, sourceList, itemID, targetUrl, targetList, attributes, matchingFieldName, matchingFieldValue, credentialsName, null);
        }
        
        /// <remarks/>
        public void CopyListItemWithAttachmentsToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName, object userState) {
            // Creates the three delegates for this operation once and stores them in fields for
            // later calls.
            if ((this.onBeginCopyListItemWithAttachmentsToAnotherFarmSiteDelegate == null)) {
                this.onBeginCopyListItemWithAttachmentsToAnotherFarmSiteDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginCopyListItemWithAttachmentsToAnotherFarmSite);
            }
            if ((this.onEndCopyListItemWithAttachmentsToAnotherFarmSiteDelegate == null)) {
                this.onEndCopyListItemWithAttachmentsToAnotherFarmSiteDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndCopyListItemWithAttachmentsToAnotherFarmSite);
            }
            if ((this.onCopyListItemWithAttachmentsToAnotherFarmSiteCompletedDelegate == null)) {
                this.onCopyListItemWithAttachmentsToAnotherFarmSiteCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCopyListItemWithAttachmentsToAnotherFarmSiteCompleted);
            }
            // Nine entries in the order read by
            // OnBeginCopyListItemWithAttachmentsToAnotherFarmSite, with attributes at index 5 and
            // credentialsName last.
            base.InvokeAsync(this.onBeginCopyListItemWithAttachmentsToAnotherFarmSiteDelegate, new object[] {
                        sourceUrl,
                        sourceList,
                        itemID,
                        targetUrl,
                        targetList,
                        attributes,
                        matchingFieldName,
                        matchingFieldValue,
                        credentialsName}, this.onEndCopyListItemWithAttachmentsToAnotherFarmSiteDelegate, this.onCopyListItemWithAttachmentsToAnotherFarmSiteCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Identifies the attachment by sourceUrl, sourceList, itemID and filename. The End side
        /// returns BoolResult, the only operation in this file with that result type.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginDeleteAttachment(string sourceUrl, string sourceList, string itemID, string filename, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginDeleteAttachment(sourceUrl, sourceList, itemID, filename, callback, asyncState);
        }
        
        /// <summary>
        /// Completes the delete call and returns its BoolResult. Faults are thrown from this call.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BoolResult DataServicesSoap.EndDeleteAttachment(System.IAsyncResult result) {
            return base.Channel.EndDeleteAttachment(result);
        }
        
        /// <summary>
        /// Unpacks four strings at indexes 0 to 3. Any reordering of them in DeleteAttachmentAsync
        /// would go unnoticed here, because every cast is to string.
        /// </summary>
        private System.IAsyncResult OnBeginDeleteAttachment(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string sourceUrl = ((string)(inValues[0]));
            string sourceList = ((string)(inValues[1]));
            string itemID = ((string)(inValues[2]));
            string filename = ((string)(inValues[3]));
            return ((DataServicesSoap)(this)).BeginDeleteAttachment(sourceUrl, sourceList, itemID, filename, callback, asyncState);
        }
        
        /// <summary>
        /// Boxes the BoolResult into a one-element array for ClientBase.
        /// </summary>
        private object[] OnEndDeleteAttachment(System.IAsyncResult result) {
            BoolResult retVal = ((DataServicesSoap)(this)).EndDeleteAttachment(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises deleteAttachmentCompleted with DeleteAttachmentCompletedEventArgs built from
        /// ClientBase's completion data.
        /// </summary>
        private void OnDeleteAttachmentCompleted(object state) {
            if ((this.deleteAttachmentCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.deleteAttachmentCompleted(this, new DeleteAttachmentCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void DeleteAttachmentAsync(string sourceUrl, string sourceList, string itemID, string filename) {
            // Null userState overload of DeleteAttachmentAsync.
            this.DeleteAttachmentAsync(sourceUrl, sourceList, itemID, filename, null);
        }
        
        /// <remarks/>
        public void DeleteAttachmentAsync(string sourceUrl, string sourceList, string itemID, string filename, object userState) {
            // Creates the begin, end and completion delegates for the delete operation on the
            // first call.
            if ((this.onBeginDeleteAttachmentDelegate == null)) {
                this.onBeginDeleteAttachmentDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginDeleteAttachment);
            }
            if ((this.onEndDeleteAttachmentDelegate == null)) {
                this.onEndDeleteAttachmentDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndDeleteAttachment);
            }
            if ((this.onDeleteAttachmentCompletedDelegate == null)) {
                this.onDeleteAttachmentCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnDeleteAttachmentCompleted);
            }
            // Packs sourceUrl, sourceList, itemID and filename in the order
            // OnBeginDeleteAttachment reads them.
            base.InvokeAsync(this.onBeginDeleteAttachmentDelegate, new object[] {
                        sourceUrl,
                        sourceList,
                        itemID,
                        filename}, this.onEndDeleteAttachmentDelegate, this.onDeleteAttachmentCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Same parameters as BeginCopyFile with credentialsName added after overwrite, making ten
        /// values before callback and asyncState.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginCopyFileToAnotherFarmSite(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginCopyFileToAnotherFarmSite(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, credentialsName, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemResult DataServicesSoap.EndCopyFileToAnotherFarmSite(System.IAsyncResult result) {
            return base.Channel.EndCopyFileToAnotherFarmSite(result);
        }
        
        /// <summary>
        /// credentialsName is read from index 9, after the boxed overwrite at index 8. The array in
        /// CopyFileToAnotherFarmSiteAsync must keep this order, or the bool unbox throws.
        /// </summary>
        private System.IAsyncResult OnBeginCopyFileToAnotherFarmSite(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string sourceUrl = ((string)(inValues[0]));
            string sourceList = ((string)(inValues[1]));
            string docID = ((string)(inValues[2]));
            string targetUrl = ((string)(inValues[3]));
            string targetList = ((string)(inValues[4]));
            string targetFolder = ((string)(inValues[5]));
            string targetFileName = ((string)(inValues[6]));
            ListItem attributes = ((ListItem)(inValues[7]));
            bool overwrite = ((bool)(inValues[8]));
            string credentialsName = ((string)(inValues[9]));
            return ((DataServicesSoap)(this)).BeginCopyFileToAnotherFarmSite(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, credentialsName, callback, asyncState);
        }
        
        /// <summary>
        /// End adapter that wraps the ListItemResult in a one-element array.
        /// </summary>
        private object[] OnEndCopyFileToAnotherFarmSite(System.IAsyncResult result) {
            ListItemResult retVal = ((DataServicesSoap)(this)).EndCopyFileToAnotherFarmSite(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises copyFileToAnotherFarmSiteCompleted if it is set. Error and Cancelled are passed
        /// through so subscribers can check them before reading results.
        /// </summary>
        private void OnCopyFileToAnotherFarmSiteCompleted(object state) {
            if ((this.copyFileToAnotherFarmSiteCompleted != null)) {
                System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<DataServicesSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.copyFileToAnotherFarmSiteCompleted(this, new CopyFileToAnotherFarmSiteCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <remarks/>
        public void CopyFileToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName) {
            // Null userState overload of CopyFileToAnotherFarmSiteAsync.
            this.CopyFileToAnotherFarmSiteAsync(sourceUrl, sourceList, docID, targetUrl, targetList, targetFolder, targetFileName, attributes, overwrite, credentialsName, null);
        }
        
        /// <remarks/>
        public void CopyFileToAnotherFarmSiteAsync(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName, object userState) {
            // Creates the three delegates for this operation on the first call and reuses them
            // afterwards.
            if ((this.onBeginCopyFileToAnotherFarmSiteDelegate == null)) {
                this.onBeginCopyFileToAnotherFarmSiteDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.BeginOperationDelegate(this.OnBeginCopyFileToAnotherFarmSite);
            }
            if ((this.onEndCopyFileToAnotherFarmSiteDelegate == null)) {
                this.onEndCopyFileToAnotherFarmSiteDelegate = new System.ServiceModel.ClientBase<DataServicesSoap>.EndOperationDelegate(this.OnEndCopyFileToAnotherFarmSite);
            }
            if ((this.onCopyFileToAnotherFarmSiteCompletedDelegate == null)) {
                this.onCopyFileToAnotherFarmSiteCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCopyFileToAnotherFarmSiteCompleted);
            }
            // Ten entries ending with overwrite then credentialsName, matching indexes 8 and 9 in
            // OnBeginCopyFileToAnotherFarmSite.
            base.InvokeAsync(this.onBeginCopyFileToAnotherFarmSiteDelegate, new object[] {
                        sourceUrl,
                        sourceList,
                        docID,
                        targetUrl,
                        targetList,
                        targetFolder,
                        targetFileName,
                        attributes,
                        overwrite,
                        credentialsName}, this.onEndCopyFileToAnotherFarmSiteDelegate, this.onCopyFileToAnotherFarmSiteCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Takes folderIDs as one string rather than an array, alongside the FieldNames array. This
        /// client does not interpret the string's format.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult DataServicesSoap.BeginLoadFolderItems(string ListUrl, string ListIdOrName, string[] FieldNames, string folderIDs, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadFolderItems(ListUrl, ListIdOrName, FieldNames, folderIDs, callback, asyncState);
        }
        
        /// <summary>
        /// Completes the folder load and returns a ListItemCollectionResult. Faults are thrown from
        /// this call.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult DataServicesSoap.EndLoadFolderItems(System.IAsyncResult result) {
            return base.Channel.EndLoadFolderItems(result);
        }
        
        /// <summary>
        /// Begin adapter with four slots. folderIDs at index 3 is cast to string, so putting a
        /// string array in that slot would throw InvalidCastException.
        /// </summary>
        private System.IAsyncResult OnBeginLoadFolderItems(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            string[] FieldNames = ((string[])(inValues[2]));
            string folderIDs = ((string)(inValues[3]));
            return ((DataServicesSoap)(this)).BeginLoadFolderItems(ListUrl, ListIdOrName, FieldNames, folderIDs, callback, asyncState);
        }
        
        /// <summary>
        /// End adapter for LoadFolderItems. It returns the result in a one-element array, the form
        /// InvokeAsync expects from an end delegate.
        /// </summary>
        private object[] OnEndLoadFolderItems(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((DataServicesSoap)(this)).EndLoadFolderItems(result);
            return new object[] {
                    retVal};
        }
    }
}
