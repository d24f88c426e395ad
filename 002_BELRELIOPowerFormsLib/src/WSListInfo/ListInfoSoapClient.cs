namespace BELRELIO.PowerForms.Lib.WSListInfo {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ListInfoSoapClient : System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>, BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap {
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate onBeginGetListInfoDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate onEndGetListInfoDelegate;
        
        private System.Threading.SendOrPostCallback onGetListInfoCompletedDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate onBeginGetListInfoByContentTypeDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate onEndGetListInfoByContentTypeDelegate;
        
        private System.Threading.SendOrPostCallback onGetListInfoByContentTypeCompletedDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate onBeginGetListsShortDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate onEndGetListsShortDelegate;
        
        private System.Threading.SendOrPostCallback onGetListsShortCompletedDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate onBeginOpenDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate onEndOpenDelegate;
        
        private System.Threading.SendOrPostCallback onOpenCompletedDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate onBeginCloseDelegate;
        
        private System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate onEndCloseDelegate;
        
        private System.Threading.SendOrPostCallback onCloseCompletedDelegate;

        private System.EventHandler<BELRELIO.PowerForms.Lib.WSListInfo.GetListInfoCompletedEventArgs> getListInfoCompleted;

        private System.EventHandler<BELRELIO.PowerForms.Lib.WSListInfo.GetListInfoByContentTypeCompletedEventArgs> getListInfoByContentTypeCompleted;

        private System.EventHandler<BELRELIO.PowerForms.Lib.WSListInfo.GetListsShortCompletedEventArgs> getListsShortCompleted;

        private System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> openCompleted;

        private System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> closeCompleted;

        public ListInfoSoapClient() {
        }
        
        public ListInfoSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ListInfoSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ListInfoSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ListInfoSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public System.Net.CookieContainer CookieContainer {
            get {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = this.InnerChannel.GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    return httpCookieContainerManager.CookieContainer;
                }
                else {
                    return null;
                }
            }
            set {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = this.InnerChannel.GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    httpCookieContainerManager.CookieContainer = value;
                }
                else {
                    throw new System.InvalidOperationException("Unable to set the CookieContainer. Please make sure the binding contains an HttpCookieContainerBindingElement.");
                }
            }
        }
        
        public event System.EventHandler<GetListInfoCompletedEventArgs> GetListInfoCompleted {
            add {
                System.EventHandler<GetListInfoCompletedEventArgs> current = this.getListInfoCompleted;
                System.EventHandler<GetListInfoCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.getListInfoCompleted, ((System.EventHandler<GetListInfoCompletedEventArgs>)(System.Delegate.Combine(current, value))), comparand);
                } while ((current != comparand));
            }
            remove {
                System.EventHandler<GetListInfoCompletedEventArgs> current = this.getListInfoCompleted;
                System.EventHandler<GetListInfoCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.getListInfoCompleted, ((System.EventHandler<GetListInfoCompletedEventArgs>)(System.Delegate.Remove(current, value))), comparand);
                } while ((current != comparand));
            }
        }
        
        public event System.EventHandler<GetListInfoByContentTypeCompletedEventArgs> GetListInfoByContentTypeCompleted {
            add {
                System.EventHandler<GetListInfoByContentTypeCompletedEventArgs> current = this.getListInfoByContentTypeCompleted;
                System.EventHandler<GetListInfoByContentTypeCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.getListInfoByContentTypeCompleted, ((System.EventHandler<GetListInfoByContentTypeCompletedEventArgs>)(System.Delegate.Combine(current, value))), comparand);
                } while ((current != comparand));
            }
            remove {
                System.EventHandler<GetListInfoByContentTypeCompletedEventArgs> current = this.getListInfoByContentTypeCompleted;
                System.EventHandler<GetListInfoByContentTypeCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.getListInfoByContentTypeCompleted, ((System.EventHandler<GetListInfoByContentTypeCompletedEventArgs>)(System.Delegate.Remove(current, value))), comparand);
                } while ((current != comparand));
            }
        }
        
        public event System.EventHandler<GetListsShortCompletedEventArgs> GetListsShortCompleted {
            add {
                System.EventHandler<GetListsShortCompletedEventArgs> current = this.getListsShortCompleted;
                System.EventHandler<GetListsShortCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.getListsShortCompleted, ((System.EventHandler<GetListsShortCompletedEventArgs>)(System.Delegate.Combine(current, value))), comparand);
                } while ((current != comparand));
            }
            remove {
                System.EventHandler<GetListsShortCompletedEventArgs> current = this.getListsShortCompleted;
                System.EventHandler<GetListsShortCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.getListsShortCompleted, ((System.EventHandler<GetListsShortCompletedEventArgs>)(System.Delegate.Remove(current, value))), comparand);
                } while ((current != comparand));
            }
        }
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> OpenCompleted {
            add {
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> current = this.openCompleted;
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.openCompleted, ((System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs>)(System.Delegate.Combine(current, value))), comparand);
                } while ((current != comparand));
            }
            remove {
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> current = this.openCompleted;
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.openCompleted, ((System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs>)(System.Delegate.Remove(current, value))), comparand);
                } while ((current != comparand));
            }
        }
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> CloseCompleted {
            add {
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> current = this.closeCompleted;
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.closeCompleted, ((System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs>)(System.Delegate.Combine(current, value))), comparand);
                } while ((current != comparand));
            }
            remove {
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> current = this.closeCompleted;
                System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> comparand;
                do {
                    comparand = current;
                current = System.Threading.Interlocked.CompareExchange(ref this.closeCompleted, ((System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs>)(System.Delegate.Remove(current, value))), comparand);
                } while ((current != comparand));
            }
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult ListInfoSoap.BeginGetListInfo(string ListUrl, string ListIdOrName, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetListInfo(ListUrl, ListIdOrName, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSListInfo.ListResult ListInfoSoap.EndGetListInfo(System.IAsyncResult result) {
            return base.Channel.EndGetListInfo(result);
        }
        
        private System.IAsyncResult OnBeginGetListInfo(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListIdOrName = ((string)(inValues[1]));
            return ((ListInfoSoap)(this)).BeginGetListInfo(ListUrl, ListIdOrName, callback, asyncState);
        }
        
        private object[] OnEndGetListInfo(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSListInfo.ListResult retVal = ((ListInfoSoap)(this)).EndGetListInfo(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetListInfoCompleted(object state) {
            if ((this.getListInfoCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getListInfoCompleted(this, new GetListInfoCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetListInfoAsync(string ListUrl, string ListIdOrName) {
            this.GetListInfoAsync(ListUrl, ListIdOrName, null);
        }
        
        public void GetListInfoAsync(string ListUrl, string ListIdOrName, object userState) {
            if ((this.onBeginGetListInfoDelegate == null)) {
                this.onBeginGetListInfoDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate(this.OnBeginGetListInfo);
            }
            if ((this.onEndGetListInfoDelegate == null)) {
                this.onEndGetListInfoDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate(this.OnEndGetListInfo);
            }
            if ((this.onGetListInfoCompletedDelegate == null)) {
                this.onGetListInfoCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetListInfoCompleted);
            }
            base.InvokeAsync(this.onBeginGetListInfoDelegate, new object[] {
                        ListUrl,
                        ListIdOrName}, this.onEndGetListInfoDelegate, this.onGetListInfoCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult ListInfoSoap.BeginGetListInfoByContentType(string ListUrl, string ListDisplayName, string ContentTypeIdOrName, string ConfListUrl, string ConfListName, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetListInfoByContentType(ListUrl, ListDisplayName, ContentTypeIdOrName, ConfListUrl, ConfListName, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSListInfo.ListResult ListInfoSoap.EndGetListInfoByContentType(System.IAsyncResult result) {
            return base.Channel.EndGetListInfoByContentType(result);
        }
        
        private System.IAsyncResult OnBeginGetListInfoByContentType(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string ListUrl = ((string)(inValues[0]));
            string ListDisplayName = ((string)(inValues[1]));
            string ContentTypeIdOrName = ((string)(inValues[2]));
            string ConfListUrl = ((string)(inValues[3]));
            string ConfListName = ((string)(inValues[4]));
            return ((ListInfoSoap)(this)).BeginGetListInfoByContentType(ListUrl, ListDisplayName, ContentTypeIdOrName, ConfListUrl, ConfListName, callback, asyncState);
        }
        
        private object[] OnEndGetListInfoByContentType(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSListInfo.ListResult retVal = ((ListInfoSoap)(this)).EndGetListInfoByContentType(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetListInfoByContentTypeCompleted(object state) {
            if ((this.getListInfoByContentTypeCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getListInfoByContentTypeCompleted(this, new GetListInfoByContentTypeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetListInfoByContentTypeAsync(string ListUrl, string ListDisplayName, string ContentTypeIdOrName, string ConfListUrl, string ConfListName) {
            this.GetListInfoByContentTypeAsync(ListUrl, ListDisplayName, ContentTypeIdOrName, ConfListUrl, ConfListName, null);
        }
        
        public void GetListInfoByContentTypeAsync(string ListUrl, string ListDisplayName, string ContentTypeIdOrName, string ConfListUrl, string ConfListName, object userState) {
            if ((this.onBeginGetListInfoByContentTypeDelegate == null)) {
                this.onBeginGetListInfoByContentTypeDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate(this.OnBeginGetListInfoByContentType);
            }
            if ((this.onEndGetListInfoByContentTypeDelegate == null)) {
                this.onEndGetListInfoByContentTypeDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate(this.OnEndGetListInfoByContentType);
            }
            if ((this.onGetListInfoByContentTypeCompletedDelegate == null)) {
                this.onGetListInfoByContentTypeCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetListInfoByContentTypeCompleted);
            }
            base.InvokeAsync(this.onBeginGetListInfoByContentTypeDelegate, new object[] {
                        ListUrl,
                        ListDisplayName,
                        ContentTypeIdOrName,
                        ConfListUrl,
                        ConfListName}, this.onEndGetListInfoByContentTypeDelegate, this.onGetListInfoByContentTypeCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult ListInfoSoap.BeginGetListsShort(string Url, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetListsShort(Url, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BELRELIO.PowerForms.Lib.WSListInfo.ListCollectionResult ListInfoSoap.EndGetListsShort(System.IAsyncResult result) {
            return base.Channel.EndGetListsShort(result);
        }
        
        private System.IAsyncResult OnBeginGetListsShort(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string Url = ((string)(inValues[0]));
            return ((ListInfoSoap)(this)).BeginGetListsShort(Url, callback, asyncState);
        }
        
        private object[] OnEndGetListsShort(System.IAsyncResult result) {
            BELRELIO.PowerForms.Lib.WSListInfo.ListCollectionResult retVal = ((ListInfoSoap)(this)).EndGetListsShort(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetListsShortCompleted(object state) {
            if ((this.getListsShortCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getListsShortCompleted(this, new GetListsShortCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetListsShortAsync(string Url) {
            this.GetListsShortAsync(Url, null);
        }
        
        public void GetListsShortAsync(string Url, object userState) {
            if ((this.onBeginGetListsShortDelegate == null)) {
                this.onBeginGetListsShortDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate(this.OnBeginGetListsShort);
            }
            if ((this.onEndGetListsShortDelegate == null)) {
                this.onEndGetListsShortDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate(this.OnEndGetListsShort);
            }
            if ((this.onGetListsShortCompletedDelegate == null)) {
                this.onGetListsShortCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetListsShortCompleted);
            }
            base.InvokeAsync(this.onBeginGetListsShortDelegate, new object[] {
                        Url}, this.onEndGetListsShortDelegate, this.onGetListsShortCompletedDelegate, userState);
        }
        
        private System.IAsyncResult OnBeginOpen(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginOpen(callback, asyncState);
        }
        
        private object[] OnEndOpen(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndOpen(result);
            return null;
        }
        
        private void OnOpenCompleted(object state) {
            if ((this.openCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.openCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void OpenAsync() {
            this.OpenAsync(null);
        }
        
        public void OpenAsync(object userState) {
            if ((this.onBeginOpenDelegate == null)) {
                this.onBeginOpenDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate(this.OnBeginOpen);
            }
            if ((this.onEndOpenDelegate == null)) {
                this.onEndOpenDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate(this.OnEndOpen);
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
            if ((this.closeCompleted != null)) {
                System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.closeCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void CloseAsync() {
            this.CloseAsync(null);
        }
        
        public void CloseAsync(object userState) {
            if ((this.onBeginCloseDelegate == null)) {
                this.onBeginCloseDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.BeginOperationDelegate(this.OnBeginClose);
            }
            if ((this.onEndCloseDelegate == null)) {
                this.onEndCloseDelegate = new System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.EndOperationDelegate(this.OnEndClose);
            }
            if ((this.onCloseCompletedDelegate == null)) {
                this.onCloseCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCloseCompleted);
            }
            base.InvokeAsync(this.onBeginCloseDelegate, null, this.onEndCloseDelegate, this.onCloseCompletedDelegate, userState);
        }

        protected override BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap CreateChannel() {
            return new ListInfoSoapClientChannel(this);
        }
        
        private class ListInfoSoapClientChannel : System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>.ChannelBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap>, BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap {
            
            public ListInfoSoapClientChannel(System.ServiceModel.ClientBase<BELRELIO.PowerForms.Lib.WSListInfo.ListInfoSoap> client) : 
                    base(client) {
            }
            
            public System.IAsyncResult BeginGetListInfo(string ListUrl, string ListIdOrName, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[2];
                _args[0] = ListUrl;
                _args[1] = ListIdOrName;
                System.IAsyncResult _result = base.BeginInvoke("GetListInfo", _args, callback, asyncState);
                return _result;
            }
            
            public BELRELIO.PowerForms.Lib.WSListInfo.ListResult EndGetListInfo(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSListInfo.ListResult _result = ((BELRELIO.PowerForms.Lib.WSListInfo.ListResult)(base.EndInvoke("GetListInfo", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetListInfoByContentType(string ListUrl, string ListDisplayName, string ContentTypeIdOrName, string ConfListUrl, string ConfListName, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[5];
                _args[0] = ListUrl;
                _args[1] = ListDisplayName;
                _args[2] = ContentTypeIdOrName;
                _args[3] = ConfListUrl;
                _args[4] = ConfListName;
                System.IAsyncResult _result = base.BeginInvoke("GetListInfoByContentType", _args, callback, asyncState);
                return _result;
            }
            
            public BELRELIO.PowerForms.Lib.WSListInfo.ListResult EndGetListInfoByContentType(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSListInfo.ListResult _result = ((BELRELIO.PowerForms.Lib.WSListInfo.ListResult)(base.EndInvoke("GetListInfoByContentType", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetListsShort(string Url, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = Url;
                System.IAsyncResult _result = base.BeginInvoke("GetListsShort", _args, callback, asyncState);
                return _result;
            }
            
            public BELRELIO.PowerForms.Lib.WSListInfo.ListCollectionResult EndGetListsShort(System.IAsyncResult result) {
                object[] _args = new object[0];
                BELRELIO.PowerForms.Lib.WSListInfo.ListCollectionResult _result = ((BELRELIO.PowerForms.Lib.WSListInfo.ListCollectionResult)(base.EndInvoke("GetListsShort", _args, result)));
                return _result;
            }
        }
    }
}
