namespace BELRELIO.PowerForms.Lib.WSPeopleAndGroups {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class UsersSoapClient : System.ServiceModel.ClientBase<UsersSoap>, UsersSoap {
        
        private BeginOperationDelegate onBeginLoadPeopleAndGroupsDelegate;
        
        private EndOperationDelegate onEndLoadPeopleAndGroupsDelegate;
        
        private System.Threading.SendOrPostCallback onLoadPeopleAndGroupsCompletedDelegate;
        
        private BeginOperationDelegate onBeginOpenDelegate;
        
        private EndOperationDelegate onEndOpenDelegate;
        
        private System.Threading.SendOrPostCallback onOpenCompletedDelegate;
        
        private BeginOperationDelegate onBeginCloseDelegate;
        
        private EndOperationDelegate onEndCloseDelegate;
        
        private System.Threading.SendOrPostCallback onCloseCompletedDelegate;
        
        public UsersSoapClient() {
        }
        
        public UsersSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public UsersSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public UsersSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public UsersSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public event System.EventHandler<LoadPeopleAndGroupsCompletedEventArgs> LoadPeopleAndGroupsCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> OpenCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> CloseCompleted;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UsersSoap.BeginLoadPeopleAndGroups(string listUrl, string nameFilter, bool PeopleOnly, string groupName, bool AD, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginLoadPeopleAndGroups(listUrl, nameFilter, PeopleOnly, groupName, AD, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PeopleCollectionResult UsersSoap.EndLoadPeopleAndGroups(System.IAsyncResult result) {
            return base.Channel.EndLoadPeopleAndGroups(result);
        }
        
        private System.IAsyncResult OnBeginLoadPeopleAndGroups(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string listUrl = ((string)(inValues[0]));
            string nameFilter = ((string)(inValues[1]));
            bool PeopleOnly = ((bool)(inValues[2]));
            string groupName = ((string)(inValues[3]));
            bool AD = ((bool)(inValues[4]));
            return ((UsersSoap)(this)).BeginLoadPeopleAndGroups(listUrl, nameFilter, PeopleOnly, groupName, AD, callback, asyncState);
        }
        
        private object[] OnEndLoadPeopleAndGroups(System.IAsyncResult result) {
            PeopleCollectionResult retVal = ((UsersSoap)(this)).EndLoadPeopleAndGroups(result);
            return new object[] {
                    retVal};
        }
        
        private void OnLoadPeopleAndGroupsCompleted(object state) {
            if ((this.LoadPeopleAndGroupsCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.LoadPeopleAndGroupsCompleted(this, new LoadPeopleAndGroupsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void LoadPeopleAndGroupsAsync(string listUrl, string nameFilter, bool PeopleOnly, string groupName, bool AD) {
            this.LoadPeopleAndGroupsAsync(listUrl, nameFilter, PeopleOnly, groupName, AD, null);
        }
        
        public void LoadPeopleAndGroupsAsync(string listUrl, string nameFilter, bool PeopleOnly, string groupName, bool AD, object userState) {
            if ((this.onBeginLoadPeopleAndGroupsDelegate == null)) {
                this.onBeginLoadPeopleAndGroupsDelegate = new BeginOperationDelegate(this.OnBeginLoadPeopleAndGroups);
            }
            if ((this.onEndLoadPeopleAndGroupsDelegate == null)) {
                this.onEndLoadPeopleAndGroupsDelegate = new EndOperationDelegate(this.OnEndLoadPeopleAndGroups);
            }
            if ((this.onLoadPeopleAndGroupsCompletedDelegate == null)) {
                this.onLoadPeopleAndGroupsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnLoadPeopleAndGroupsCompleted);
            }
            base.InvokeAsync(this.onBeginLoadPeopleAndGroupsDelegate, new object[] {
                        listUrl,
                        nameFilter,
                        PeopleOnly,
                        groupName,
                        AD}, this.onEndLoadPeopleAndGroupsDelegate, this.onLoadPeopleAndGroupsCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UsersSoap.BeginGetCurrentUser(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetCurrentUser(callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        UserResult UsersSoap.EndGetCurrentUser(System.IAsyncResult result) {
            return base.Channel.EndGetCurrentUser(result);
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
        
        protected override UsersSoap CreateChannel() {
            return new UsersSoapClientChannel(this);
        }
        
        private class UsersSoapClientChannel : ChannelBase<UsersSoap>, UsersSoap {
            
            public UsersSoapClientChannel(System.ServiceModel.ClientBase<UsersSoap> client) : 
                    base(client) {
            }
            
            public System.IAsyncResult BeginLoadPeopleAndGroups(string listUrl, string nameFilter, bool PeopleOnly, string groupName, bool AD, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[5];
                _args[0] = listUrl;
                _args[1] = nameFilter;
                _args[2] = PeopleOnly;
                _args[3] = groupName;
                _args[4] = AD;
                System.IAsyncResult _result = base.BeginInvoke("LoadPeopleAndGroups", _args, callback, asyncState);
                return _result;
            }
            
            public PeopleCollectionResult EndLoadPeopleAndGroups(System.IAsyncResult result) {
                object[] _args = new object[0];
                PeopleCollectionResult _result = ((PeopleCollectionResult)(base.EndInvoke("LoadPeopleAndGroups", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetCurrentUser(System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[0];
                System.IAsyncResult _result = base.BeginInvoke("GetCurrentUser", _args, callback, asyncState);
                return _result;
            }
            
            public UserResult EndGetCurrentUser(System.IAsyncResult result) {
                object[] _args = new object[0];
                UserResult _result = ((UserResult)(base.EndInvoke("GetCurrentUser", _args, result)));
                return _result;
            }
            
        }
    }
    
}
