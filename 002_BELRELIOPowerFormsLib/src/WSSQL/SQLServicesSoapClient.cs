namespace BELRELIO.PowerForms.Lib.WSSQL {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class SQLServicesSoapClient : System.ServiceModel.ClientBase<SQLServicesSoap>, SQLServicesSoap {
        
        private BeginOperationDelegate onBeginLoadQueryDelegate;
        
        private EndOperationDelegate onEndLoadQueryDelegate;
        
        private System.Threading.SendOrPostCallback onLoadQueryCompletedDelegate;
        
        private BeginOperationDelegate onBeginOpenDelegate;
        
        private EndOperationDelegate onEndOpenDelegate;
        
        private System.Threading.SendOrPostCallback onOpenCompletedDelegate;
        
        private BeginOperationDelegate onBeginCloseDelegate;
        
        private EndOperationDelegate onEndCloseDelegate;
        
        private System.Threading.SendOrPostCallback onCloseCompletedDelegate;
        
        public SQLServicesSoapClient() {
        }
        
        public SQLServicesSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public SQLServicesSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public SQLServicesSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public SQLServicesSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public event System.EventHandler<LoadQueryCompletedEventArgs> LoadQueryCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> OpenCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> CloseCompleted;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult SQLServicesSoap.BeginLoadQueryByName(string queryListUrl, string queryListIdOrName, string queryName, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadQueryByName(queryListUrl, queryListIdOrName, queryName, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult SQLServicesSoap.EndLoadQueryByName(System.IAsyncResult result) {
            return base.Channel.EndLoadQueryByName(result);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult SQLServicesSoap.BeginLoadQuery(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadQuery(queryListUrl, queryListIdOrName, queryName, parameters, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult SQLServicesSoap.EndLoadQuery(System.IAsyncResult result) {
            return base.Channel.EndLoadQuery(result);
        }
        
        private System.IAsyncResult OnBeginLoadQuery(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string queryListUrl = ((string)(inValues[0]));
            string queryListIdOrName = ((string)(inValues[1]));
            string queryName = ((string)(inValues[2]));
            BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters = ((BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[])(inValues[3]));
            return ((SQLServicesSoap)(this)).BeginLoadQuery(queryListUrl, queryListIdOrName, queryName, parameters, callback, asyncState);
        }
        
        private object[] OnEndLoadQuery(System.IAsyncResult result) {
            ListItemCollectionResult retVal = ((SQLServicesSoap)(this)).EndLoadQuery(result);
            return new object[] {
                    retVal};
        }
        
        private void OnLoadQueryCompleted(object state) {
            if ((this.LoadQueryCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.LoadQueryCompleted(this, new LoadQueryCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void LoadQueryAsync(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters) {
            this.LoadQueryAsync(queryListUrl, queryListIdOrName, queryName, parameters, null);
        }
        
        public void LoadQueryAsync(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, object userState) {
            if ((this.onBeginLoadQueryDelegate == null)) {
                this.onBeginLoadQueryDelegate = new BeginOperationDelegate(this.OnBeginLoadQuery);
            }
            if ((this.onEndLoadQueryDelegate == null)) {
                this.onEndLoadQueryDelegate = new EndOperationDelegate(this.OnEndLoadQuery);
            }
            if ((this.onLoadQueryCompletedDelegate == null)) {
                this.onLoadQueryCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadQueryCompleted);
            }
            base.InvokeAsync(this.onBeginLoadQueryDelegate, new object[] {
                        queryListUrl,
                        queryListIdOrName,
                        queryName,
                        parameters}, this.onEndLoadQueryDelegate, this.onLoadQueryCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult SQLServicesSoap.BeginLoadAggregatedQuery(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, string[] GroupByFields, string[] SummaryFields, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadAggregatedQuery(queryListUrl, queryListIdOrName, queryName, parameters, GroupByFields, SummaryFields, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListItemCollectionResult SQLServicesSoap.EndLoadAggregatedQuery(System.IAsyncResult result) {
            return base.Channel.EndLoadAggregatedQuery(result);
        }
        
        private System.IAsyncResult OnBeginOpen(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginOpen(callback, asyncState);
        }
        
        private object[] OnEndOpen(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndOpen(result);
            return null;
        }
        
        private void OnOpenCompleted(object state) {
            if ((this.OpenCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.OpenCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void OpenAsync() {
            this.OpenAsync(null);
        }
        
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
        
        private System.IAsyncResult OnBeginClose(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginClose(callback, asyncState);
        }
        
        private object[] OnEndClose(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndClose(result);
            return null;
        }
        
        private void OnCloseCompleted(object state) {
            if ((this.CloseCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.CloseCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void CloseAsync() {
            this.CloseAsync(null);
        }
        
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
        
        protected override SQLServicesSoap CreateChannel() {
            return new SQLServicesSoapClientChannel(this);
        }
        
        private class SQLServicesSoapClientChannel : ChannelBase<SQLServicesSoap>, SQLServicesSoap {
            
            public SQLServicesSoapClientChannel(System.ServiceModel.ClientBase<SQLServicesSoap> client) : 
                    base(client) {
            }
            
            public System.IAsyncResult BeginLoadQueryByName(string queryListUrl, string queryListIdOrName, string queryName, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[3];
                _args[0] = queryListUrl;
                _args[1] = queryListIdOrName;
                _args[2] = queryName;
                System.IAsyncResult _result = base.BeginInvoke("LoadQueryByName", _args, callback, asyncState);
                return _result;
            }
            
            public ListItemCollectionResult EndLoadQueryByName(System.IAsyncResult result) {
                object[] _args = new object[0];
                ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadQueryByName", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginLoadQuery(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[4];
                _args[0] = queryListUrl;
                _args[1] = queryListIdOrName;
                _args[2] = queryName;
                _args[3] = parameters;
                System.IAsyncResult _result = base.BeginInvoke("LoadQuery", _args, callback, asyncState);
                return _result;
            }
            
            public ListItemCollectionResult EndLoadQuery(System.IAsyncResult result) {
                object[] _args = new object[0];
                ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadQuery", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginLoadAggregatedQuery(string queryListUrl, string queryListIdOrName, string queryName, BELRELIO.PowerForms.Lib.WSSQL.ListItemValue[] parameters, string[] GroupByFields, string[] SummaryFields, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[6];
                _args[0] = queryListUrl;
                _args[1] = queryListIdOrName;
                _args[2] = queryName;
                _args[3] = parameters;
                _args[4] = GroupByFields;
                _args[5] = SummaryFields;
                System.IAsyncResult _result = base.BeginInvoke("LoadAggregatedQuery", _args, callback, asyncState);
                return _result;
            }
            
            public ListItemCollectionResult EndLoadAggregatedQuery(System.IAsyncResult result) {
                object[] _args = new object[0];
                ListItemCollectionResult _result = ((ListItemCollectionResult)(base.EndInvoke("LoadAggregatedQuery", _args, result)));
                return _result;
            }
            
        }
    }
    
}
