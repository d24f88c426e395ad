#pragma warning disable 1591

namespace BELRELIO.PowerForms.Lib.WSData {
    
    
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, DataServicesSoap {
        
    private partial class DataServicesSoapClientChannel : ChannelBase<DataServicesSoap>, DataServicesSoap {

        /// <summary>
        /// Hands the owning client to ChannelBase, through which BeginInvoke and EndInvoke reach
        /// that client's connection; CreateChannel below calls it with the client itself.
        /// </summary>
        public DataServicesSoapClientChannel(System.ServiceModel.ClientBase<DataServicesSoap> client) : 
                base(client) {
        }

        /// <summary>
        /// Starts LoadRecord with four slots; the item ID goes as a string at index 2 and versionNo
        /// is boxed at index 3. No value is checked before sending.
        /// </summary>
        public System.IAsyncResult BeginLoadRecord(string ListUrl, string ListIdOrName, string ID, int versionNo, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[4];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = ID;
            _args[3] = versionNo;
            System.IAsyncResult _result = base.BeginInvoke("LoadRecord", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes LoadRecord and returns a ListItemResult, the single-item reply type also used
        /// by the insert and update operations.
        /// </summary>
        public ListItemResult EndLoadRecord(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemResult _result = ((ListItemResult)(base.EndInvoke("LoadRecord", _args, result)));
            return _result;
        }

        /// <summary>
        /// Sends the list location and the item ID, three strings, to fetch that item's
        /// attachments.
        /// </summary>
        public System.IAsyncResult BeginLoadRecordAttachments(string ListUrl, string ListIdOrName, string ID, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[3];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = ID;
            System.IAsyncResult _result = base.BeginInvoke("LoadRecordAttachments", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Returns an AttachmentsResult; a reply of any other type makes the cast throw
        /// InvalidCastException.
        /// </summary>
        public AttachmentsResult EndLoadRecordAttachments(System.IAsyncResult result) {
            object[] _args = new object[0];
            AttachmentsResult _result = ((AttachmentsResult)(base.EndInvoke("LoadRecordAttachments", _args, result)));
            return _result;
        }

        /// <summary>
        /// Wraps all inputs in one AddRecordAttachmentRequest, so the array has a single slot.
        /// </summary>
        public System.IAsyncResult BeginAddRecordAttachment(AddRecordAttachmentRequest request, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[1];
            _args[0] = request;
            System.IAsyncResult _result = base.BeginInvoke("AddRecordAttachment", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Returns the paired AddRecordAttachmentResponse rather than a Result type.
        /// </summary>
        public AddRecordAttachmentResponse EndAddRecordAttachment(System.IAsyncResult result) {
            object[] _args = new object[0];
            AddRecordAttachmentResponse _result = ((AddRecordAttachmentResponse)(base.EndInvoke("AddRecordAttachment", _args, result)));
            return _result;
        }

        /// <summary>
        /// Starts GetFieldValueHistory with six slots: list location, item ID, one fieldName at
        /// index 3, count boxed at index 4 and dateDescending at index 5.
        /// </summary>
        public System.IAsyncResult BeginGetFieldValueHistory(string ListUrl, string ListIdOrName, string ID, string fieldName, int count, bool dateDescending, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[6];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = ID;
            _args[3] = fieldName;
            _args[4] = count;
            _args[5] = dateDescending;
            System.IAsyncResult _result = base.BeginInvoke("GetFieldValueHistory", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Returns an array of ListItemValueHistory directly instead of a wrapping result object,
        /// so a caller gets a null or empty array rather than a result with a status.
        /// </summary>
        public ListItemValueHistory[] EndGetFieldValueHistory(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemValueHistory[] _result = ((ListItemValueHistory[])(base.EndInvoke("GetFieldValueHistory", _args, result)));
            return _result;
        }

        /// <summary>
        /// Uses the same layout as BeginGetFieldValueHistory except that slot 3 holds a string
        /// array of field names instead of one name.
        /// </summary>
        public System.IAsyncResult BeginLoadRecordHistory(string ListUrl, string ListIdOrName, string ID, string[] fieldNames, int count, bool dateDescending, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[6];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = ID;
            _args[3] = fieldNames;
            _args[4] = count;
            _args[5] = dateDescending;
            System.IAsyncResult _result = base.BeginInvoke("LoadRecordHistory", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes LoadRecordHistory; unlike GetFieldValueHistory its reply is a
        /// ListItemCollectionResult.
        /// </summary>
        public ListItemCollectionResult EndLoadRecordHistory(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadRecordHistory", _args, result)));
            return _result;
        }

        /// <summary>
        /// Starts LoadAll with five slots: no search specs and no row limit, only view and sort
        /// settings.
        /// </summary>
        public System.IAsyncResult BeginLoadAll(string ListUrl, string ListIdOrName, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[5];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = viewIdOrName;
            _args[3] = sortField;
            _args[4] = sortAscending;
            System.IAsyncResult _result = base.BeginInvoke("LoadAll", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes LoadAll and returns the collection reply.
        /// </summary>
        public ListItemCollectionResult EndLoadAll(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadAll", _args, result)));
            return _result;
        }

        /// <summary>
        /// Starts LoadAggregated with eight slots: Specs at 2, GroupByFields at 3, SummaryFields at
        /// 4, then view and sort settings at 5 to 7.
        /// </summary>
        public System.IAsyncResult BeginLoadAggregated(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string[] SummaryFields, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[8];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = Specs;
            _args[3] = GroupByFields;
            _args[4] = SummaryFields;
            _args[5] = viewIdOrName;
            _args[6] = sortField;
            _args[7] = sortAscending;
            System.IAsyncResult _result = base.BeginInvoke("LoadAggregated", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes LoadAggregated; grouped results use the same collection type as plain loads.
        /// </summary>
        public ListItemCollectionResult EndLoadAggregated(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadAggregated", _args, result)));
            return _result;
        }

        /// <summary>
        /// Takes the LoadAggregated inputs without SummaryFields, so the array shrinks to seven and
        /// viewIdOrName shifts from index 5 to 4.
        /// </summary>
        public System.IAsyncResult BeginLoadCountByFieldNameAndValue(string ListUrl, string ListIdOrName, SearchSpec[] Specs, string[] GroupByFields, string viewIdOrName, string sortField, bool sortAscending, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[7];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = Specs;
            _args[3] = GroupByFields;
            _args[4] = viewIdOrName;
            _args[5] = sortField;
            _args[6] = sortAscending;
            System.IAsyncResult _result = base.BeginInvoke("LoadCountByFieldNameAndValue", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes LoadCountByFieldNameAndValue and returns its ListItemCollectionResult.
        /// </summary>
        public ListItemCollectionResult EndLoadCountByFieldNameAndValue(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadCountByFieldNameAndValue", _args, result)));
            return _result;
        }

        /// <summary>
        /// Searches profiles by SiteUrl rather than by list, with Specs at 1 and FieldNames at 2.
        /// </summary>
        public System.IAsyncResult BeginLoadUserProfiles(string SiteUrl, SearchSpec[] Specs, string[] FieldNames, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[3];
            _args[0] = SiteUrl;
            _args[1] = Specs;
            _args[2] = FieldNames;
            System.IAsyncResult _result = base.BeginInvoke("LoadUserProfiles", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes LoadUserProfiles; profiles come back as a ListItemCollectionResult.
        /// </summary>
        public ListItemCollectionResult EndLoadUserProfiles(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadUserProfiles", _args, result)));
            return _result;
        }

        /// <summary>
        /// Sends both AccountName and UserID, null or not, alongside SiteUrl.
        /// </summary>
        public System.IAsyncResult BeginLoadUserProfile(string SiteUrl, string AccountName, string UserID, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[3];
            _args[0] = SiteUrl;
            _args[1] = AccountName;
            _args[2] = UserID;
            System.IAsyncResult _result = base.BeginInvoke("LoadUserProfile", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Even this single-profile operation replies with a ListItemCollectionResult, so the
        /// caller reads the profile out of a collection.
        /// </summary>
        public ListItemCollectionResult EndLoadUserProfile(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadUserProfile", _args, result)));
            return _result;
        }

        /// <summary>
        /// Starts CopyFile with nine slots: source site, list and docID, then target site, list,
        /// folder and file name, the attributes ListItem at 7 and overwrite at 8.
        /// </summary>
        public System.IAsyncResult BeginCopyFile(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[9];
            _args[0] = sourceUrl;
            _args[1] = sourceList;
            _args[2] = docID;
            _args[3] = targetUrl;
            _args[4] = targetList;
            _args[5] = targetFolder;
            _args[6] = targetFileName;
            _args[7] = attributes;
            _args[8] = overwrite;
            System.IAsyncResult _result = base.BeginInvoke("CopyFile", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes CopyFile and returns a ListItemResult for the copied item.
        /// </summary>
        public ListItemResult EndCopyFile(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemResult _result = ((ListItemResult)(base.EndInvoke("CopyFile", _args, result)));
            return _result;
        }

        /// <summary>
        /// Nine slots again, but matchingFieldName and matchingFieldValue sit at 6 and 7 and
        /// credentialsName at 8 where CopyFile has no credentials.
        /// </summary>
        public System.IAsyncResult BeginCopyListItemWithAttachmentsToAnotherFarmSite(string sourceUrl, string sourceList, string itemID, string targetUrl, string targetList, ListItem attributes, string matchingFieldName, string matchingFieldValue, string credentialsName, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[9];
            _args[0] = sourceUrl;
            _args[1] = sourceList;
            _args[2] = itemID;
            _args[3] = targetUrl;
            _args[4] = targetList;
            _args[5] = attributes;
            _args[6] = matchingFieldName;
            _args[7] = matchingFieldValue;
            _args[8] = credentialsName;
            System.IAsyncResult _result = base.BeginInvoke("CopyListItemWithAttachmentsToAnotherFarmSite", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes CopyListItemWithAttachmentsToAnotherFarmSite; the reply type matches that of
        /// CopyFile.
        /// </summary>
        public ListItemResult EndCopyListItemWithAttachmentsToAnotherFarmSite(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemResult _result = ((ListItemResult)(base.EndInvoke("CopyListItemWithAttachmentsToAnotherFarmSite", _args, result)));
            return _result;
        }

        /// <summary>
        /// Sends four strings naming the site, list, item and attachment filename.
        /// </summary>
        public System.IAsyncResult BeginDeleteAttachment(string sourceUrl, string sourceList, string itemID, string filename, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[4];
            _args[0] = sourceUrl;
            _args[1] = sourceList;
            _args[2] = itemID;
            _args[3] = filename;
            System.IAsyncResult _result = base.BeginInvoke("DeleteAttachment", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes DeleteAttachment and returns a BoolResult.
        /// </summary>
        public BoolResult EndDeleteAttachment(System.IAsyncResult result) {
            object[] _args = new object[0];
            BoolResult _result = ((BoolResult)(base.EndInvoke("DeleteAttachment", _args, result)));
            return _result;
        }

        /// <summary>
        /// Takes CopyFile's nine values in the same order and appends credentialsName at index 9,
        /// for an array of ten.
        /// </summary>
        public System.IAsyncResult BeginCopyFileToAnotherFarmSite(string sourceUrl, string sourceList, string docID, string targetUrl, string targetList, string targetFolder, string targetFileName, ListItem attributes, bool overwrite, string credentialsName, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[10];
            _args[0] = sourceUrl;
            _args[1] = sourceList;
            _args[2] = docID;
            _args[3] = targetUrl;
            _args[4] = targetList;
            _args[5] = targetFolder;
            _args[6] = targetFileName;
            _args[7] = attributes;
            _args[8] = overwrite;
            _args[9] = credentialsName;
            System.IAsyncResult _result = base.BeginInvoke("CopyFileToAnotherFarmSite", _args, callback, asyncState);
            return _result;
        }
        
        /// <summary>
        /// Completes CopyFileToAnotherFarmSite and returns its ListItemResult.
        /// </summary>
        public ListItemResult EndCopyFileToAnotherFarmSite(System.IAsyncResult result) {
            object[] _args = new object[0];
            ListItemResult _result = ((ListItemResult)(base.EndInvoke("CopyFileToAnotherFarmSite", _args, result)));
            return _result;
        }

        /// <summary>
        /// Starts LoadFolderItems; folderIDs is one string, not an array. Its End method,
        /// EndLoadFolderItems, sits with the write operations.
        /// </summary>
        public System.IAsyncResult BeginLoadFolderItems(string ListUrl, string ListIdOrName, string[] FieldNames, string folderIDs, System.AsyncCallback callback, object asyncState) {
            object[] _args = new object[4];
            _args[0] = ListUrl;
            _args[1] = ListIdOrName;
            _args[2] = FieldNames;
            _args[3] = folderIDs;
            System.IAsyncResult _result = base.BeginInvoke("LoadFolderItems", _args, callback, asyncState);
            return _result;
        }
    }
        
        /// <summary>
        /// Event-based form of GetFormDesignInt. On first use it creates the begin, end and
        /// completed delegates and keeps them in fields, so later calls reuse them.
        /// ClientBase.InvokeAsync then runs the begin delegate with the packed values and the end
        /// delegate when the call finishes. It posts the completed callback, carrying userState, to
        /// the synchronization context current at this call. Results and errors arrive through that
        /// callback, not as a return value or thrown exception.
        /// </summary>
        public void GetFormDesignIntAsync(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, bool xml, object userState) {
            if ((this.onBeginGetFormDesignIntDelegate == null)) {
                this.onBeginGetFormDesignIntDelegate = new BeginOperationDelegate(this.OnBeginGetFormDesignInt);
            }
            if ((this.onEndGetFormDesignIntDelegate == null)) {
                this.onEndGetFormDesignIntDelegate = new EndOperationDelegate(this.OnEndGetFormDesignInt);
            }
            if ((this.onGetFormDesignIntCompletedDelegate == null)) {
                this.onGetFormDesignIntCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetFormDesignIntCompleted);
            }
            // The ten values follow the order of BeginGetFormDesignInt's array, ending with
            // viewMode and xml.
            base.InvokeAsync(this.onBeginGetFormDesignIntDelegate, new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType,
                        id,
                        customizationId,
                        parentListName,
                        viewMode,
                        xml}, this.onEndGetFormDesignIntDelegate, this.onGetFormDesignIntCompletedDelegate, userState);
        }

        /// <summary>
        /// Explicit contract implementation that forwards to the channel. Being explicit, it is
        /// reachable only through a DataServicesSoap reference, which is why
        /// OnBeginGetAllCustomizations casts this to the interface.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginGetAllCustomizations(string confListUrl, string confListName, string url, string listName, string contentType, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetAllCustomizations(confListUrl, confListName, url, listName, contentType, callback, asyncState);
        }

        /// <summary>
        /// Forwards the IAsyncResult to the channel's EndGetAllCustomizations, where EndInvoke
        /// completes the call and throws any error.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        AllCustomizationsResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndGetAllCustomizations(System.IAsyncResult result) {
            return base.Channel.EndGetAllCustomizations(result);
        }
        
        /// <summary>
        /// Begin delegate for InvokeAsync: reads the five strings from inValues by position, so it
        /// relies on GetAllCustomizationsAsync building the array in the same order. A non-string
        /// element would throw InvalidCastException here; a null element passes through as null.
        /// </summary>
        private System.IAsyncResult OnBeginGetAllCustomizations(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string confListUrl = ((string)(inValues[0]));
            string confListName = ((string)(inValues[1]));
            string url = ((string)(inValues[2]));
            string listName = ((string)(inValues[3]));
            string contentType = ((string)(inValues[4]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginGetAllCustomizations(confListUrl, confListName, url, listName, contentType, callback, asyncState);
        }
        
        /// <summary>
        /// End delegate: completes the call and wraps the single reply in a one-element array,
        /// which InvokeAsync hands back as the Results of the completed event args.
        /// </summary>
        private object[] OnEndGetAllCustomizations(System.IAsyncResult result) {
            AllCustomizationsResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndGetAllCustomizations(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Runs through the posted callback. With no subscriber to GetAllCustomizationsCompleted
        /// the outcome, any error included, is dropped; otherwise Results, Error, Cancelled and
        /// UserState are copied into the typed event args.
        /// </summary>
        private void OnGetAllCustomizationsCompleted(object state) {
            if ((this.GetAllCustomizationsCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetAllCustomizationsCompleted(this, new GetAllCustomizationsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Convenience overload that passes a null userState.
        /// </summary>
        public void GetAllCustomizationsAsync(string confListUrl, string confListName, string url, string listName, string contentType) {
            this.GetAllCustomizationsAsync(confListUrl, confListName, url, listName, contentType, null);
        }
        
        /// <summary>
        /// Same lazy delegate setup as GetFormDesignIntAsync: each delegate is built only while its
        /// field is null and reused afterwards.
        /// </summary>
        public void GetAllCustomizationsAsync(string confListUrl, string confListName, string url, string listName, string contentType, object userState) {
            if ((this.onBeginGetAllCustomizationsDelegate == null)) {
                this.onBeginGetAllCustomizationsDelegate = new BeginOperationDelegate(this.OnBeginGetAllCustomizations);
            }
            if ((this.onEndGetAllCustomizationsDelegate == null)) {
                this.onEndGetAllCustomizationsDelegate = new EndOperationDelegate(this.OnEndGetAllCustomizations);
            }
            if ((this.onGetAllCustomizationsCompletedDelegate == null)) {
                this.onGetAllCustomizationsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetAllCustomizationsCompleted);
            }
            // Packs the five strings in the order OnBeginGetAllCustomizations reads them back.
            base.InvokeAsync(this.onBeginGetAllCustomizationsDelegate, new object[] {
                        confListUrl,
                        confListName,
                        url,
                        listName,
                        contentType}, this.onEndGetAllCustomizationsDelegate, this.onGetAllCustomizationsCompletedDelegate, userState);
        }

        /// <summary>
        /// Explicit implementation used through the interface cast in OnBeginParseFormTemplate; it
        /// only forwards to the channel.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginParseFormTemplate(string xml, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginParseFormTemplate(xml, callback, asyncState);
        }

        /// <summary>
        /// Forwards to the channel's EndParseFormTemplate; errors from the call are thrown from
        /// there.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        FormTemplateResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndParseFormTemplate(System.IAsyncResult result) {
            return base.Channel.EndParseFormTemplate(result);
        }
        
        /// <summary>
        /// Reads the single xml string from inValues[0].
        /// </summary>
        private System.IAsyncResult OnBeginParseFormTemplate(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string xml = ((string)(inValues[0]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginParseFormTemplate(xml, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the FormTemplateResult as the only element of the results array.
        /// </summary>
        private object[] OnEndParseFormTemplate(System.IAsyncResult result) {
            FormTemplateResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndParseFormTemplate(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises ParseFormTemplateCompleted only when it has a subscriber, passing the results,
        /// error, cancellation flag and userState on.
        /// </summary>
        private void OnParseFormTemplateCompleted(object state) {
            if ((this.ParseFormTemplateCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.ParseFormTemplateCompleted(this, new ParseFormTemplateCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload with no userState; null is passed on.
        /// </summary>
        public void ParseFormTemplateAsync(string xml) {
            this.ParseFormTemplateAsync(xml, null);
        }
        
        /// <summary>
        /// Creates the three delegates on first use, then hands the one-element array to
        /// InvokeAsync.
        /// </summary>
        public void ParseFormTemplateAsync(string xml, object userState) {
            if ((this.onBeginParseFormTemplateDelegate == null)) {
                this.onBeginParseFormTemplateDelegate = new BeginOperationDelegate(this.OnBeginParseFormTemplate);
            }
            if ((this.onEndParseFormTemplateDelegate == null)) {
                this.onEndParseFormTemplateDelegate = new EndOperationDelegate(this.OnEndParseFormTemplate);
            }
            if ((this.onParseFormTemplateCompletedDelegate == null)) {
                this.onParseFormTemplateCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnParseFormTemplateCompleted);
            }
            base.InvokeAsync(this.onBeginParseFormTemplateDelegate, new object[] {
                        xml}, this.onEndParseFormTemplateDelegate, this.onParseFormTemplateCompletedDelegate, userState);
        }

        /// <summary>
        /// Forwards BeginSaveFormDesign to the channel; reached through the interface cast in
        /// OnBeginSaveFormDesign.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginSaveFormDesign(string confListUrl, string confListName, FormTemplate template, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginSaveFormDesign(confListUrl, confListName, template, callback, asyncState);
        }

        /// <summary>
        /// Forwards the end of SaveFormDesign to the channel.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        FormTemplateResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndSaveFormDesign(System.IAsyncResult result) {
            return base.Channel.EndSaveFormDesign(result);
        }
        
        /// <summary>
        /// Unpacks the two strings and the FormTemplate from slots 0 to 2; a value of the wrong
        /// type in any slot makes its cast throw.
        /// </summary>
        private System.IAsyncResult OnBeginSaveFormDesign(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string confListUrl = ((string)(inValues[0]));
            string confListName = ((string)(inValues[1]));
            FormTemplate template = ((FormTemplate)(inValues[2]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginSaveFormDesign(confListUrl, confListName, template, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the FormTemplateResult reply in a one-element results array.
        /// </summary>
        private object[] OnEndSaveFormDesign(System.IAsyncResult result) {
            FormTemplateResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndSaveFormDesign(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Repackages the completed state as SaveFormDesignCompletedEventArgs, and only if
        /// SaveFormDesignCompleted has a subscriber.
        /// </summary>
        private void OnSaveFormDesignCompleted(object state) {
            if ((this.SaveFormDesignCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.SaveFormDesignCompleted(this, new SaveFormDesignCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that passes a null userState.
        /// </summary>
        public void SaveFormDesignAsync(string confListUrl, string confListName, FormTemplate template) {
            this.SaveFormDesignAsync(confListUrl, confListName, template, null);
        }
        
        /// <summary>
        /// Lazily builds and caches the begin, end and completed delegates, then starts the call.
        /// </summary>
        public void SaveFormDesignAsync(string confListUrl, string confListName, FormTemplate template, object userState) {
            if ((this.onBeginSaveFormDesignDelegate == null)) {
                this.onBeginSaveFormDesignDelegate = new BeginOperationDelegate(this.OnBeginSaveFormDesign);
            }
            if ((this.onEndSaveFormDesignDelegate == null)) {
                this.onEndSaveFormDesignDelegate = new EndOperationDelegate(this.OnEndSaveFormDesign);
            }
            if ((this.onSaveFormDesignCompletedDelegate == null)) {
                this.onSaveFormDesignCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnSaveFormDesignCompleted);
            }
            // Array order must match the slot indexes read in OnBeginSaveFormDesign.
            base.InvokeAsync(this.onBeginSaveFormDesignDelegate, new object[] {
                        confListUrl,
                        confListName,
                        template}, this.onEndSaveFormDesignDelegate, this.onSaveFormDesignCompletedDelegate, userState);
        }

        /// <summary>
        /// Forwards to the channel; the explicit form is reached through the interface cast in
        /// OnBeginGetFormDesignXML.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginGetFormDesignXML(FormTemplate template, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetFormDesignXML(template, callback, asyncState);
        }

        /// <summary>
        /// Forwards the end of GetFormDesignXML to the channel and returns its StringResult.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        StringResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndGetFormDesignXML(System.IAsyncResult result) {
            return base.Channel.EndGetFormDesignXML(result);
        }
        
        /// <summary>
        /// Reads the FormTemplate from the only slot of inValues.
        /// </summary>
        private System.IAsyncResult OnBeginGetFormDesignXML(object[] inValues, System.AsyncCallback callback, object asyncState) {
            FormTemplate template = ((FormTemplate)(inValues[0]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginGetFormDesignXML(template, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the StringResult as the single element of the results array.
        /// </summary>
        private object[] OnEndGetFormDesignXML(System.IAsyncResult result) {
            StringResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndGetFormDesignXML(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Builds GetFormDesignXMLCompletedEventArgs from the completed state when the event has a
        /// subscriber.
        /// </summary>
        private void OnGetFormDesignXMLCompleted(object state) {
            if ((this.GetFormDesignXMLCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetFormDesignXMLCompleted(this, new GetFormDesignXMLCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that passes a null userState.
        /// </summary>
        public void GetFormDesignXMLAsync(FormTemplate template) {
            this.GetFormDesignXMLAsync(template, null);
        }
        
        /// <summary>
        /// Creates the delegates on first use and starts the call with the template as the only
        /// value.
        /// </summary>
        public void GetFormDesignXMLAsync(FormTemplate template, object userState) {
            if ((this.onBeginGetFormDesignXMLDelegate == null)) {
                this.onBeginGetFormDesignXMLDelegate = new BeginOperationDelegate(this.OnBeginGetFormDesignXML);
            }
            if ((this.onEndGetFormDesignXMLDelegate == null)) {
                this.onEndGetFormDesignXMLDelegate = new EndOperationDelegate(this.OnEndGetFormDesignXML);
            }
            if ((this.onGetFormDesignXMLCompletedDelegate == null)) {
                this.onGetFormDesignXMLCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetFormDesignXMLCompleted);
            }
            base.InvokeAsync(this.onBeginGetFormDesignXMLDelegate, new object[] {
                        template}, this.onEndGetFormDesignXMLDelegate, this.onGetFormDesignXMLCompletedDelegate, userState);
        }

        /// <summary>
        /// Forwards to the channel; reached through the interface cast in
        /// OnBeginGetDashboardDesign.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.BeginGetDashboardDesign(string confListUrl, string confListName, string name, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetDashboardDesign(confListUrl, confListName, name, callback, asyncState);
        }

        /// <summary>
        /// Forwards the end of GetDashboardDesign to the channel.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        FormTemplateResult BELRELIO.PowerForms.Lib.WSData.DataServicesSoap.EndGetDashboardDesign(System.IAsyncResult result) {
            return base.Channel.EndGetDashboardDesign(result);
        }
        
        /// <summary>
        /// Unpacks confListUrl, confListName and name from slots 0, 1 and 2.
        /// </summary>
        private System.IAsyncResult OnBeginGetDashboardDesign(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string confListUrl = ((string)(inValues[0]));
            string confListName = ((string)(inValues[1]));
            string name = ((string)(inValues[2]));
            return ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).BeginGetDashboardDesign(confListUrl, confListName, name, callback, asyncState);
        }
        
        /// <summary>
        /// Wraps the FormTemplateResult in a one-element results array.
        /// </summary>
        private object[] OnEndGetDashboardDesign(System.IAsyncResult result) {
            FormTemplateResult retVal = ((BELRELIO.PowerForms.Lib.WSData.DataServicesSoap)(this)).EndGetDashboardDesign(result);
            return new object[] {
                    retVal};
        }
        
        /// <summary>
        /// Raises GetDashboardDesignCompleted with the typed event args, only when it has a
        /// subscriber.
        /// </summary>
        private void OnGetDashboardDesignCompleted(object state) {
            if ((this.GetDashboardDesignCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetDashboardDesignCompleted(this, new GetDashboardDesignCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that passes a null userState.
        /// </summary>
        public void GetDashboardDesignAsync(string confListUrl, string confListName, string name) {
            this.GetDashboardDesignAsync(confListUrl, confListName, name, null);
        }
        
        /// <summary>
        /// Creates the three delegates on first use, then packs the three strings in the order
        /// OnBeginGetDashboardDesign reads them.
        /// </summary>
        public void GetDashboardDesignAsync(string confListUrl, string confListName, string name, object userState) {
            if ((this.onBeginGetDashboardDesignDelegate == null)) {
                this.onBeginGetDashboardDesignDelegate = new BeginOperationDelegate(this.OnBeginGetDashboardDesign);
            }
            if ((this.onEndGetDashboardDesignDelegate == null)) {
                this.onEndGetDashboardDesignDelegate = new EndOperationDelegate(this.OnEndGetDashboardDesign);
            }
            if ((this.onGetDashboardDesignCompletedDelegate == null)) {
                this.onGetDashboardDesignCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetDashboardDesignCompleted);
            }
            base.InvokeAsync(this.onBeginGetDashboardDesignDelegate, new object[] {
                        confListUrl,
                        confListName,
                        name}, this.onEndGetDashboardDesignDelegate, this.onGetDashboardDesignCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Begin delegate for OpenAsync; inValues is unused because OpenAsync passes null.
        /// ClientBase implements ICommunicationObject explicitly, so the cast is needed to reach
        /// BeginOpen.
        /// </summary>
        private System.IAsyncResult OnBeginOpen(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginOpen(callback, asyncState);
        }
        
        /// <summary>
        /// Completes the open and returns null, since opening has no result to put in Results.
        /// </summary>
        private object[] OnEndOpen(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndOpen(result);
            return null;
        }
        
        /// <summary>
        /// Uses plain AsyncCompletedEventArgs because there are no results, and raises
        /// OpenCompleted only when it has a subscriber.
        /// </summary>
        private void OnOpenCompleted(object state) {
            if ((this.OpenCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.OpenCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that passes a null userState.
        /// </summary>
        public void OpenAsync() {
            this.OpenAsync(null);
        }
        
        /// <summary>
        /// Same lazy delegate caching as the operation methods, but with null in place of the
        /// argument array.
        /// </summary>
        public void OpenAsync(object userState) {
            if ((this.onBeginOpenDelegate == null)) {
                this.onBeginOpenDelegate = new BeginOperationDelegate(this.OnBeginOpen);
            }
            if ((this.onEndOpenDelegate == null)) {
                this.onEndOpenDelegate = new EndOperationDelegate(this.OnEndOpen);
            }
            if ((this.onOpenCompletedDelegate == null)) {
                this.onOpenCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnOpenCompleted);
            }
            base.InvokeAsync(this.onBeginOpenDelegate, null, this.onEndOpenDelegate, this.onOpenCompletedDelegate, userState);
        }
        
        /// <summary>
        /// Begin delegate for CloseAsync; like OnBeginOpen it ignores inValues and reaches
        /// BeginClose through the ICommunicationObject cast.
        /// </summary>
        private System.IAsyncResult OnBeginClose(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginClose(callback, asyncState);
        }
        
        /// <summary>
        /// Completes the close and returns null, as closing yields no result.
        /// </summary>
        private object[] OnEndClose(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndClose(result);
            return null;
        }
        
        /// <summary>
        /// Reports only the error, cancellation flag and userState through CloseCompleted, and only
        /// when it has a subscriber.
        /// </summary>
        private void OnCloseCompleted(object state) {
            if ((this.CloseCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.CloseCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Overload that passes a null userState.
        /// </summary>
        public void CloseAsync() {
            this.CloseAsync(null);
        }
        
        /// <summary>
        /// Caches the close delegates on first use and starts the close with no argument array.
        /// </summary>
        public void CloseAsync(object userState) {
            if ((this.onBeginCloseDelegate == null)) {
                this.onBeginCloseDelegate = new BeginOperationDelegate(this.OnBeginClose);
            }
            if ((this.onEndCloseDelegate == null)) {
                this.onEndCloseDelegate = new EndOperationDelegate(this.OnEndClose);
            }
            if ((this.onCloseCompletedDelegate == null)) {
                this.onCloseCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCloseCompleted);
            }
            base.InvokeAsync(this.onBeginCloseDelegate, null, this.onEndCloseDelegate, this.onCloseCompletedDelegate, userState);
        }
        
        /// <summary>
        /// ClientBase calls this when it needs its channel. Returning the nested
        /// DataServicesSoapClientChannel sends every base.Channel call above through its
        /// BeginInvoke and EndInvoke wrappers, and passing this ties that channel to this client.
        /// </summary>
        protected override DataServicesSoap CreateChannel() {
            return new DataServicesSoapClientChannel(this);
        }
    }
}

#pragma warning restore 1591
