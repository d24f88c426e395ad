/*
 * Carries out the asynchronous write, delete, batch, upload, term, external-data, credential and
 * form-design operations of the nested channel that CreateChannel hands to the client. Each Begin
 * method copies its arguments into an object array in the exact order of the contract's
 * parameters. It passes that array and the operation name to ChannelBase.BeginInvoke, which starts
 * the call and returns the IAsyncResult the caller keeps. The matching End method gives that
 * IAsyncResult and the same name to ChannelBase.EndInvoke and casts the reply to the declared
 * result type. These methods keep no field on the channel between the two calls; the IAsyncResult
 * is the only link.
 */
namespace BELRELIO.PowerForms.Lib.WSData {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System.ServiceModel;
    using System;
    
    
    public partial class DataServicesSoapClient : System.ServiceModel.ClientBase<DataServicesSoap>, BELRELIO.PowerForms.Lib.WSData.DataServicesSoap {
        private partial class DataServicesSoapClientChannel : System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>.ChannelBase<BELRELIO.PowerForms.Lib.WSData.DataServicesSoap>, BELRELIO.PowerForms.Lib.WSData.DataServicesSoap {
            /// <summary>
            /// Completes the LoadFolderItems call started by BeginLoadFolderItems, which sits with
            /// the channel's read operations. The empty array tells EndInvoke that the operation
            /// has no out or ref parameters to copy back. The reply object is cast to
            /// ListItemCollectionResult, so a reply of any other type would throw
            /// InvalidCastException here rather than reach the caller.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoadFolderItems(System.IAsyncResult result) {
                object[] _args = new object[0];
                // EndInvoke rethrows any fault or communication error raised during the call, so a
                // failed LoadFolderItems surfaces at this line and not in the Begin method.
                BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult)(base.EndInvoke("LoadFolderItems", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts a Load query. BeginInvoke matches the eight values to the operation's
            /// parameters by position, not by name: for example sortAscending = true lands boxed at
            /// index 6 and rowLimit = 100 at index 7, and swapping the two slots would hand each
            /// value to the wrong parameter. Nothing is checked here, so null Specs or FieldNames
            /// and a rowLimit of zero or below go out unchanged.
            /// </summary>
            public System.IAsyncResult BeginLoad(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string[] FieldNames, string viewIdOrName, string sortField, bool sortAscending, int rowLimit, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[8];
                _args[0] = ListUrl;
                _args[1] = ListIdOrName;
                _args[2] = Specs;
                _args[3] = FieldNames;
                _args[4] = viewIdOrName;
                _args[5] = sortField;
                _args[6] = sortAscending;
                _args[7] = rowLimit;
                // The callback runs when the call finishes and asyncState comes back as the
                // AsyncState of the returned IAsyncResult; that IAsyncResult must later be passed
                // to EndLoad.
                System.IAsyncResult _result = base.BeginInvoke("Load", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Finishes Load with the IAsyncResult from BeginLoad. Under the Begin/End pattern,
            /// calling it before the call has finished waits for completion, and any error from the
            /// call is thrown from here.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndLoad(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult)(base.EndInvoke("Load", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts InsertRecord with five positional values: the list location, the Item
            /// reference in slot 2, then FolderName and fsObjectType. Null strings, for instance no
            /// folder, are placed in the array as they are.
            /// </summary>
            public System.IAsyncResult BeginInsertRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, string FolderName, string fsObjectType, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[5];
                _args[0] = ListUrl;
                _args[1] = ListIdOrName;
                _args[2] = Item;
                _args[3] = FolderName;
                _args[4] = fsObjectType;
                System.IAsyncResult _result = base.BeginInvoke("InsertRecord", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns the single ListItemResult reply for InsertRecord; UpdateRecord below uses
            /// the same result type.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemResult EndInsertRecord(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemResult)(base.EndInvoke("InsertRecord", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts UpdateRecord. Unlike InsertRecord it sends only the list location and the
            /// item, three slots in all, so no folder or object type can be given.
            /// </summary>
            public System.IAsyncResult BeginUpdateRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[3];
                _args[0] = ListUrl;
                _args[1] = ListIdOrName;
                _args[2] = Item;
                System.IAsyncResult _result = base.BeginInvoke("UpdateRecord", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes UpdateRecord and returns its ListItemResult; the cast fails with
            /// InvalidCastException if the reply is of another type.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemResult EndUpdateRecord(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemResult)(base.EndInvoke("UpdateRecord", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts DeleteRecords, which takes the selection inputs of BeginLoad without
            /// FieldNames and with MaxCount in the last slot, index 6. The seven values are
            /// positional and passed on without checks.
            /// </summary>
            public System.IAsyncResult BeginDeleteRecords(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] Specs, string viewIdOrName, string sortField, bool sortAscending, int MaxCount, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[7];
                _args[0] = ListUrl;
                _args[1] = ListIdOrName;
                _args[2] = Specs;
                _args[3] = viewIdOrName;
                _args[4] = sortField;
                _args[5] = sortAscending;
                _args[6] = MaxCount;
                System.IAsyncResult _result = base.BeginInvoke("DeleteRecords", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes DeleteRecords. The VoidResult reply carries no list data and is returned
            /// as received.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.VoidResult EndDeleteRecords(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.VoidResult _result = ((BELRELIO.PowerForms.Lib.WSData.VoidResult)(base.EndInvoke("DeleteRecords", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts the delete against another site: sourceUrl, targetUrl and targetList lead,
            /// the selection arguments follow at indexes 3 to 7, and credentialsName closes the
            /// array at index 8. The array length of 9 has to match the number of assignments, or
            /// an index would fall outside it.
            /// </summary>
            public System.IAsyncResult BeginDeleteRecordsInAnotherFarm(string sourceUrl, string targetUrl, string targetList, BELRELIO.PowerForms.Lib.WSData.SearchSpec[] specs, string viewIdOrName, string sortField, bool sortAscending, int maxCount, string credentialsName, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[9];
                _args[0] = sourceUrl;
                _args[1] = targetUrl;
                _args[2] = targetList;
                _args[3] = specs;
                _args[4] = viewIdOrName;
                _args[5] = sortField;
                _args[6] = sortAscending;
                _args[7] = maxCount;
                _args[8] = credentialsName;
                System.IAsyncResult _result = base.BeginInvoke("DeleteRecordsInAnotherFarm", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes DeleteRecordsInAnotherFarm and returns its VoidResult; errors from the
            /// call are thrown here.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.VoidResult EndDeleteRecordsInAnotherFarm(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.VoidResult _result = ((BELRELIO.PowerForms.Lib.WSData.VoidResult)(base.EndInvoke("DeleteRecordsInAnotherFarm", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts a delete of the one item given by the ListItem in slot 2, as opposed to the
            /// search-based DeleteRecords above.
            /// </summary>
            public System.IAsyncResult BeginDeleteRecord(string ListUrl, string ListIdOrName, BELRELIO.PowerForms.Lib.WSData.ListItem Item, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[3];
                _args[0] = ListUrl;
                _args[1] = ListIdOrName;
                _args[2] = Item;
                System.IAsyncResult _result = base.BeginInvoke("DeleteRecord", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes DeleteRecord; like the other delete operations it replies with a
            /// VoidResult.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.VoidResult EndDeleteRecord(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.VoidResult _result = ((BELRELIO.PowerForms.Lib.WSData.VoidResult)(base.EndInvoke("DeleteRecord", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends a whole array of DataCommand objects as one call, with continueOnError boxed
            /// into slot 1. The commands array, null or empty included, is not inspected before
            /// sending.
            /// </summary>
            public System.IAsyncResult BeginUpdateBatch(BELRELIO.PowerForms.Lib.WSData.DataCommand[] commands, bool continueOnError, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[2];
                _args[0] = commands;
                _args[1] = continueOnError;
                System.IAsyncResult _result = base.BeginInvoke("UpdateBatch", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns an array of ListItemResult, cast directly from the reply object; it is the
            /// only End method in this group with an array result, so callers must handle a null or
            /// empty array as well as failures inside it.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemResult[] EndUpdateBatch(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemResult[] _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemResult[])(base.EndInvoke("UpdateBatch", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends a single UploadInDocumentLibraryRequest, so the array has one slot and the
            /// request object alone decides what goes out.
            /// </summary>
            public System.IAsyncResult BeginUploadInDocumentLibrary(BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryRequest request, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = request;
                System.IAsyncResult _result = base.BeginInvoke("UploadInDocumentLibrary", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns an UploadInDocumentLibraryResponse, the reply type paired with the request
            /// type, instead of one of the Result types used elsewhere.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryResponse EndUploadInDocumentLibrary(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryResponse _result = ((BELRELIO.PowerForms.Lib.WSData.UploadInDocumentLibraryResponse)(base.EndInvoke("UploadInDocumentLibrary", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts a term lookup within one term set: eight slots, with maxTerms boxed at index
            /// 5 and the two boolean filters at 6 and 7. GetAllTerms below takes the same inputs
            /// minus termSetIdOrName and anchorId.
            /// </summary>
            public System.IAsyncResult BeginGetTermsByTermSet(string siteUrl, string termStoreName, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[8];
                _args[0] = siteUrl;
                _args[1] = termStoreName;
                _args[2] = termSetIdOrName;
                _args[3] = anchorId;
                _args[4] = termString;
                _args[5] = maxTerms;
                _args[6] = exactMatch;
                _args[7] = onlyTermsAvailableForTagging;
                System.IAsyncResult _result = base.BeginInvoke("GetTermsByTermSet", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Term results come back as the same ListItemCollectionResult type used for list
            /// queries.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetTermsByTermSet(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult)(base.EndInvoke("GetTermsByTermSet", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Same inputs as BeginGetTermsByTermSet without the term-set and anchor slots, so
            /// maxTerms moves from index 5 to index 3 and the two booleans from 6 and 7 to 4 and 5.
            /// </summary>
            public System.IAsyncResult BeginGetAllTerms(string siteUrl, string termStoreName, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[6];
                _args[0] = siteUrl;
                _args[1] = termStoreName;
                _args[2] = termString;
                _args[3] = maxTerms;
                _args[4] = exactMatch;
                _args[5] = onlyTermsAvailableForTagging;
                System.IAsyncResult _result = base.BeginInvoke("GetAllTerms", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes GetAllTerms and returns its ListItemCollectionResult.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetAllTerms(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult)(base.EndInvoke("GetAllTerms", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends three strings in the order BDCApplication, BDCEntity, EntityNamespace; none is
            /// checked for null or empty.
            /// </summary>
            public System.IAsyncResult BeginGetBDCData(string BDCApplication, string BDCEntity, string EntityNamespace, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[3];
                _args[0] = BDCApplication;
                _args[1] = BDCEntity;
                _args[2] = EntityNamespace;
                System.IAsyncResult _result = base.BeginInvoke("GetBDCData", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes GetBDCData; its reply uses the same collection result type as the list
            /// queries.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetBDCData(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult)(base.EndInvoke("GetBDCData", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends a single WebServiceCall describing the query. GetWebServiceDataInJSON takes
            /// the identical argument and differs only in operation name and result type.
            /// </summary>
            public System.IAsyncResult BeginGetWebServiceData(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = query;
                System.IAsyncResult _result = base.BeginInvoke("GetWebServiceData", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes GetWebServiceData and returns a ListItemCollectionResult.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult EndGetWebServiceData(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSData.ListItemCollectionResult)(base.EndInvoke("GetWebServiceData", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Same one-slot array as BeginGetWebServiceData, but the name string selects the JSON
            /// operation.
            /// </summary>
            public System.IAsyncResult BeginGetWebServiceDataInJSON(BELRELIO.PowerForms.Lib.WSData.WebServiceCall query, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = query;
                System.IAsyncResult _result = base.BeginInvoke("GetWebServiceDataInJSON", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns a JsonSerializedResult, the only result type in this group for the JSON form
            /// of the query.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.JsonSerializedResult EndGetWebServiceDataInJSON(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.JsonSerializedResult _result = ((BELRELIO.PowerForms.Lib.WSData.JsonSerializedResult)(base.EndInvoke("GetWebServiceDataInJSON", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends url, name, username, password and domain as five positional strings; their
            /// order must match the operation's parameters exactly.
            /// </summary>
            public System.IAsyncResult BeginStoreCredentials(string url, string name, string username, string password, string domain, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[5];
                _args[0] = url;
                _args[1] = name;
                _args[2] = username;
                _args[3] = password;
                _args[4] = domain;
                System.IAsyncResult _result = base.BeginInvoke("StoreCredentials", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes StoreCredentials and returns its BoolResult reply.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.BoolResult EndStoreCredentials(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.BoolResult _result = ((BELRELIO.PowerForms.Lib.WSData.BoolResult)(base.EndInvoke("StoreCredentials", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Asks for stored credentials by url alone, a one-slot array.
            /// </summary>
            public System.IAsyncResult BeginGetStoredCredentials(string url, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = url;
                System.IAsyncResult _result = base.BeginInvoke("GetStoredCredentials", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns a StringArrayResult; the result object is a single reply, not a bare string
            /// array.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.StringArrayResult EndGetStoredCredentials(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.StringArrayResult _result = ((BELRELIO.PowerForms.Lib.WSData.StringArrayResult)(base.EndInvoke("GetStoredCredentials", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Starts GetFormDesign with nine positional values: confListUrl and confListName
            /// first, then url, listName, contentType, id, customizationId, parentListName and the
            /// viewMode flag at index 8. GetFormDesignInXMl uses the identical layout.
            /// </summary>
            public System.IAsyncResult BeginGetFormDesign(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[9];
                _args[0] = confListUrl;
                _args[1] = confListName;
                _args[2] = url;
                _args[3] = listName;
                _args[4] = contentType;
                _args[5] = id;
                _args[6] = customizationId;
                _args[7] = parentListName;
                _args[8] = viewMode;
                System.IAsyncResult _result = base.BeginInvoke("GetFormDesign", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes GetFormDesign and returns its FormTemplateResult.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetFormDesign(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.FormTemplateResult _result = ((BELRELIO.PowerForms.Lib.WSData.FormTemplateResult)(base.EndInvoke("GetFormDesign", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Builds the same array as BeginGetFormDesign; only the operation name differs, and
            /// that string must stay spelled exactly as InXMl for BeginInvoke to find the
            /// operation.
            /// </summary>
            public System.IAsyncResult BeginGetFormDesignInXMl(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[9];
                _args[0] = confListUrl;
                _args[1] = confListName;
                _args[2] = url;
                _args[3] = listName;
                _args[4] = contentType;
                _args[5] = id;
                _args[6] = customizationId;
                _args[7] = parentListName;
                _args[8] = viewMode;
                System.IAsyncResult _result = base.BeginInvoke("GetFormDesignInXMl", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// The name string here must match the one in BeginGetFormDesignInXMl or EndInvoke is
            /// asked to end a different operation.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetFormDesignInXMl(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.FormTemplateResult _result = ((BELRELIO.PowerForms.Lib.WSData.FormTemplateResult)(base.EndInvoke("GetFormDesignInXMl", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Takes the nine values of BeginGetFormDesign plus the xml flag at index 9, which
            /// makes the array length 10. GetFormDesignIntAsync on the client packs the same ten
            /// values in this order.
            /// </summary>
            public System.IAsyncResult BeginGetFormDesignInt(string confListUrl, string confListName, string url, string listName, string contentType, string id, string customizationId, string parentListName, bool viewMode, bool xml, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[10];
                _args[0] = confListUrl;
                _args[1] = confListName;
                _args[2] = url;
                _args[3] = listName;
                _args[4] = contentType;
                _args[5] = id;
                _args[6] = customizationId;
                _args[7] = parentListName;
                _args[8] = viewMode;
                _args[9] = xml;
                System.IAsyncResult _result = base.BeginInvoke("GetFormDesignInt", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes GetFormDesignInt; its reply type is the same FormTemplateResult as the
            /// other form-design reads.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetFormDesignInt(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.FormTemplateResult _result = ((BELRELIO.PowerForms.Lib.WSData.FormTemplateResult)(base.EndInvoke("GetFormDesignInt", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends the first five values of the GetFormDesign layout, without item,
            /// customization, parent or view settings.
            /// </summary>
            public System.IAsyncResult BeginGetAllCustomizations(string confListUrl, string confListName, string url, string listName, string contentType, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[5];
                _args[0] = confListUrl;
                _args[1] = confListName;
                _args[2] = url;
                _args[3] = listName;
                _args[4] = contentType;
                System.IAsyncResult _result = base.BeginInvoke("GetAllCustomizations", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns an AllCustomizationsResult, the only reply type of this kind in the group.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.AllCustomizationsResult EndGetAllCustomizations(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.AllCustomizationsResult _result = ((BELRELIO.PowerForms.Lib.WSData.AllCustomizationsResult)(base.EndInvoke("GetAllCustomizations", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends a single xml string to be read into a form template.
            /// </summary>
            public System.IAsyncResult BeginParseFormTemplate(string xml, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = xml;
                System.IAsyncResult _result = base.BeginInvoke("ParseFormTemplate", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns the same FormTemplateResult type that GetFormDesign produces.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndParseFormTemplate(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.FormTemplateResult _result = ((BELRELIO.PowerForms.Lib.WSData.FormTemplateResult)(base.EndInvoke("ParseFormTemplate", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends the confListUrl and confListName pair followed by the FormTemplate in slot 2.
            /// </summary>
            public System.IAsyncResult BeginSaveFormDesign(string confListUrl, string confListName, BELRELIO.PowerForms.Lib.WSData.FormTemplate template, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[3];
                _args[0] = confListUrl;
                _args[1] = confListName;
                _args[2] = template;
                System.IAsyncResult _result = base.BeginInvoke("SaveFormDesign", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes SaveFormDesign; its reply is again a FormTemplateResult.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndSaveFormDesign(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.FormTemplateResult _result = ((BELRELIO.PowerForms.Lib.WSData.FormTemplateResult)(base.EndInvoke("SaveFormDesign", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Takes a FormTemplate where ParseFormTemplate takes a string, one slot in all.
            /// </summary>
            public System.IAsyncResult BeginGetFormDesignXML(BELRELIO.PowerForms.Lib.WSData.FormTemplate template, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = template;
                System.IAsyncResult _result = base.BeginInvoke("GetFormDesignXML", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Returns a StringResult, the reverse of ParseFormTemplate's string-in, template-out
            /// shape.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.StringResult EndGetFormDesignXML(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.StringResult _result = ((BELRELIO.PowerForms.Lib.WSData.StringResult)(base.EndInvoke("GetFormDesignXML", _args, result)));
                return _result;
            }
            
            /// <summary>
            /// Sends confListUrl, confListName and a name, three positional strings.
            /// </summary>
            public System.IAsyncResult BeginGetDashboardDesign(string confListUrl, string confListName, string name, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[3];
                _args[0] = confListUrl;
                _args[1] = confListName;
                _args[2] = name;
                System.IAsyncResult _result = base.BeginInvoke("GetDashboardDesign", _args, callback, asyncState);
                return _result;
            }
            
            /// <summary>
            /// Completes GetDashboardDesign; the reply shares the FormTemplateResult type of the
            /// form-design operations.
            /// </summary>
            public BELRELIO.PowerForms.Lib.WSData.FormTemplateResult EndGetDashboardDesign(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSData.FormTemplateResult _result = ((BELRELIO.PowerForms.Lib.WSData.FormTemplateResult)(base.EndInvoke("GetDashboardDesign", _args, result)));
                return _result;
            }
        }
    }
}
