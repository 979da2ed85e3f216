namespace Draw_Cs.ServiceReference1 {

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    public class UpLoadFileSoapClient : System.ServiceModel.ClientBase<UpLoadFileSoap>, UpLoadFileSoap {

        #region UpLoadFileSoap

        #region TextCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginTextDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndTextDelegate;

        private System.Threading.SendOrPostCallback onTextCompletedDelegate;
        #endregion

        #region ConnectTextCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginConnectTextDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndConnectTextDelegate;

        private System.Threading.SendOrPostCallback onConnectTextCompletedDelegate;
        #endregion

        #region ReshSerCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginReshSerDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndReshSerDelegate;

        private System.Threading.SendOrPostCallback onReshSerCompletedDelegate;
        #endregion

        #region WriteFileCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginWriteFileDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndWriteFileDelegate;

        private System.Threading.SendOrPostCallback onWriteFileCompletedDelegate;
        #endregion

        #region GetTempFileCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginGetTempFileDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndGetTempFileDelegate;

        private System.Threading.SendOrPostCallback onGetTempFileCompletedDelegate;
        #endregion
        #region GetLastErrorCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginGetLastErrorDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndGetLastErrorDelegate;

        private System.Threading.SendOrPostCallback onGetLastErrorCompletedDelegate;
        #endregion

        #region UplondFileCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginUplondFileDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndUplondFileDelegate;

        private System.Threading.SendOrPostCallback onUplondFileCompletedDelegate;
        #endregion

        #region AddFileCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginAddFileDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndAddFileDelegate;

        private System.Threading.SendOrPostCallback onAddFileCompletedDelegate;
        #endregion

        #region TempImgCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginTempImgDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndTempImgDelegate;

        private System.Threading.SendOrPostCallback onTempImgCompletedDelegate;
        #endregion

        #region OpenCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginOpenDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndOpenDelegate;

        private System.Threading.SendOrPostCallback onOpenCompletedDelegate;
        #endregion

        #region CloseCompleted
        private System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate onBeginCloseDelegate;

        private System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate onEndCloseDelegate;

        private System.Threading.SendOrPostCallback onCloseCompletedDelegate;
        #endregion
        #endregion

        public UpLoadFileSoapClient() {
        }

        public UpLoadFileSoapClient(string endpointConfigurationName) :
                base(endpointConfigurationName) {
        }

        public UpLoadFileSoapClient(string endpointConfigurationName, string remoteAddress) :
                base(endpointConfigurationName, remoteAddress) {
        }

        public UpLoadFileSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
                base(endpointConfigurationName, remoteAddress) {
        }

        public UpLoadFileSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
                base(binding, remoteAddress) {
        }

        public System.Net.CookieContainer CookieContainer {
            get {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = ((System.ServiceModel.Channels.IChannel)(this.InnerChannel)).GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    return httpCookieContainerManager.CookieContainer;
                }
                else {
                    return null;
                }
            }
            set {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = ((System.ServiceModel.Channels.IChannel)(this.InnerChannel)).GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    httpCookieContainerManager.CookieContainer = value;
                }
                else {
                    throw new System.InvalidOperationException("无法设置 CookieContainer。请确保绑定包含 HttpCookieContainerBindingElement。");
                }
            }
        }

        #region UpLoadFileSoap.Text

        private event System.EventHandler<TextCompletedEventArgs> textCompletedEvent;
        public event System.EventHandler<TextCompletedEventArgs> TextCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.textCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.textCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginText(string a, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginText(a, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        string UpLoadFileSoap.EndText(System.IAsyncResult result) {
            return base.Channel.EndText(result);
        }

        private System.IAsyncResult OnBeginText(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string text = ((string)(inValues[0]));
            return ((UpLoadFileSoap)(this)).BeginText(text, callback, asyncState);
        }

        private object[] OnEndText(System.IAsyncResult result) {
            string retVal = ((UpLoadFileSoap)(this)).EndText(result);
            return new object[] {
                    retVal};
        }

        private void OnTextCompleted(object state) {
            if ((this.textCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.textCompletedEvent(this, new TextCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void TextAsync(string a) {
            this.TextAsync(a, null);
        }

        public void TextAsync(string a, object userState) {
            if ((this.onBeginTextDelegate == null)) {
                this.onBeginTextDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginText);
            }
            if ((this.onEndTextDelegate == null)) {
                this.onEndTextDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndText);
            }
            if ((this.onTextCompletedDelegate == null)) {
                this.onTextCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnTextCompleted);
            }
            base.InvokeAsync(this.onBeginTextDelegate, new object[] {
                        a}, this.onEndTextDelegate, this.onTextCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.ConnectText

        private event System.EventHandler<ConnectTextCompletedEventArgs> connectTextCompletedEvent;
        public event System.EventHandler<ConnectTextCompletedEventArgs> ConnectTextCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.connectTextCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.connectTextCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginConnectText(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginConnectText(callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        string UpLoadFileSoap.EndConnectText(System.IAsyncResult result) {
            return base.Channel.EndConnectText(result);
        }

        private System.IAsyncResult OnBeginConnectText(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((UpLoadFileSoap)(this)).BeginConnectText(callback, asyncState);
        }

        private object[] OnEndConnectText(System.IAsyncResult result) {
            string retVal = ((UpLoadFileSoap)(this)).EndConnectText(result);
            return new object[] {
                    retVal};
        }

        private void OnConnectTextCompleted(object state) {
            if ((this.connectTextCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.connectTextCompletedEvent(this, new ConnectTextCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void ConnectTextAsync() {
            this.ConnectTextAsync(null);
        }

        public void ConnectTextAsync(object userState) {
            if ((this.onBeginConnectTextDelegate == null)) {
                this.onBeginConnectTextDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginConnectText);
            }
            if ((this.onEndConnectTextDelegate == null)) {
                this.onEndConnectTextDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndConnectText);
            }
            if ((this.onConnectTextCompletedDelegate == null)) {
                this.onConnectTextCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnConnectTextCompleted);
            }
            base.InvokeAsync(this.onBeginConnectTextDelegate, null, this.onEndConnectTextDelegate, this.onConnectTextCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.ReshSer

        private event System.EventHandler<ReshSerCompletedEventArgs> reshSerCompletedEvent;
        public event System.EventHandler<ReshSerCompletedEventArgs> ReshSerCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.reshSerCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.reshSerCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginReshSer(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginReshSer(callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        bool UpLoadFileSoap.EndReshSer(System.IAsyncResult result) {
            return base.Channel.EndReshSer(result);
        }

        private System.IAsyncResult OnBeginReshSer(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((UpLoadFileSoap)(this)).BeginReshSer(callback, asyncState);
        }

        private object[] OnEndReshSer(System.IAsyncResult result) {
            bool retVal = ((UpLoadFileSoap)(this)).EndReshSer(result);
            return new object[] {
                    retVal};
        }

        private void OnReshSerCompleted(object state) {
            if ((this.reshSerCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.reshSerCompletedEvent(this, new ReshSerCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void ReshSerAsync() {
            this.ReshSerAsync(null);
        }

        public void ReshSerAsync(object userState) {
            if ((this.onBeginReshSerDelegate == null)) {
                this.onBeginReshSerDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginReshSer);
            }
            if ((this.onEndReshSerDelegate == null)) {
                this.onEndReshSerDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndReshSer);
            }
            if ((this.onReshSerCompletedDelegate == null)) {
                this.onReshSerCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnReshSerCompleted);
            }
            base.InvokeAsync(this.onBeginReshSerDelegate, null, this.onEndReshSerDelegate, this.onReshSerCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.WriteFile

        private event System.EventHandler<WriteFileCompletedEventArgs> writeFileCompletedEvent;
        public event System.EventHandler<WriteFileCompletedEventArgs> WriteFileCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.writeFileCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.writeFileCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginWriteFile(TempCat Tc, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginWriteFile(Tc, UserId, UserPsw, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        bool UpLoadFileSoap.EndWriteFile(System.IAsyncResult result) {
            return base.Channel.EndWriteFile(result);
        }

        private System.IAsyncResult OnBeginWriteFile(object[] inValues, System.AsyncCallback callback, object asyncState) {
            TempCat tc = ((TempCat)(inValues[0]));
            int userId = ((int)(inValues[1]));
            string userPsw = ((string)(inValues[2]));
            return ((UpLoadFileSoap)(this)).BeginWriteFile(tc, userId, userPsw, callback, asyncState);
        }

        private object[] OnEndWriteFile(System.IAsyncResult result) {
            bool retVal = ((UpLoadFileSoap)(this)).EndWriteFile(result);
            return new object[] {
                    retVal};
        }

        private void OnWriteFileCompleted(object state) {
            if ((this.writeFileCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.writeFileCompletedEvent(this, new WriteFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void WriteFileAsync(TempCat Tc, int UserId, string UserPsw) {
            this.WriteFileAsync(Tc, UserId, UserPsw, null);
        }

        public void WriteFileAsync(TempCat Tc, int UserId, string UserPsw, object userState) {
            if ((this.onBeginWriteFileDelegate == null)) {
                this.onBeginWriteFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginWriteFile);
            }
            if ((this.onEndWriteFileDelegate == null)) {
                this.onEndWriteFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndWriteFile);
            }
            if ((this.onWriteFileCompletedDelegate == null)) {
                this.onWriteFileCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnWriteFileCompleted);
            }
            base.InvokeAsync(this.onBeginWriteFileDelegate, new object[] {
                        Tc,
                        UserId,
                        UserPsw}, this.onEndWriteFileDelegate, this.onWriteFileCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.GetTempFile

        private event System.EventHandler<GetTempFileCompletedEventArgs> getTempFileCompletedEvent;
        public event System.EventHandler<GetTempFileCompletedEventArgs> GetTempFileCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.getTempFileCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.getTempFileCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginGetTempFile(TempCat Tc, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetTempFile(Tc, UserId, UserPsw, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ArrayOfXElement UpLoadFileSoap.EndGetTempFile(System.IAsyncResult result) {
            return base.Channel.EndGetTempFile(result);
        }

        private System.IAsyncResult OnBeginGetTempFile(object[] inValues, System.AsyncCallback callback, object asyncState) {
            TempCat tc = ((TempCat)(inValues[0]));
            int userId = ((int)(inValues[1]));
            string userPsw = ((string)(inValues[2]));
            return ((UpLoadFileSoap)(this)).BeginGetTempFile(tc, userId, userPsw, callback, asyncState);
        }

        private object[] OnEndGetTempFile(System.IAsyncResult result) {
            ArrayOfXElement retVal = ((UpLoadFileSoap)(this)).EndGetTempFile(result);
            return new object[] {
                    retVal};
        }

        private void OnGetTempFileCompleted(object state) {
            if ((this.getTempFileCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getTempFileCompletedEvent(this, new GetTempFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void GetTempFileAsync(TempCat Tc, int UserId, string UserPsw) {
            this.GetTempFileAsync(Tc, UserId, UserPsw, null);
        }

        public void GetTempFileAsync(TempCat Tc, int UserId, string UserPsw, object userState) {
            if ((this.onBeginGetTempFileDelegate == null)) {
                this.onBeginGetTempFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginGetTempFile);
            }
            if ((this.onEndGetTempFileDelegate == null)) {
                this.onEndGetTempFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndGetTempFile);
            }
            if ((this.onGetTempFileCompletedDelegate == null)) {
                this.onGetTempFileCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetTempFileCompleted);
            }
            base.InvokeAsync(this.onBeginGetTempFileDelegate, new object[] {
                        Tc,
                        UserId,
                        UserPsw}, this.onEndGetTempFileDelegate, this.onGetTempFileCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.GetLastError

        private event System.EventHandler<GetLastErrorCompletedEventArgs> getLastErrorCompletedEvent;
        public event System.EventHandler<GetLastErrorCompletedEventArgs> GetLastErrorCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.getLastErrorCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.getLastErrorCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginGetLastError(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetLastError(callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        string UpLoadFileSoap.EndGetLastError(System.IAsyncResult result) {
            return base.Channel.EndGetLastError(result);
        }

        private System.IAsyncResult OnBeginGetLastError(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((UpLoadFileSoap)(this)).BeginGetLastError(callback, asyncState);
        }

        private object[] OnEndGetLastError(System.IAsyncResult result) {
            string retVal = ((UpLoadFileSoap)(this)).EndGetLastError(result);
            return new object[] {
                    retVal};
        }

        private void OnGetLastErrorCompleted(object state) {
            if ((this.getLastErrorCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.getLastErrorCompletedEvent(this, new GetLastErrorCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void GetLastErrorAsync() {
            this.GetLastErrorAsync(null);
        }

        public void GetLastErrorAsync(object userState) {
            if ((this.onBeginGetLastErrorDelegate == null)) {
                this.onBeginGetLastErrorDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginGetLastError);
            }
            if ((this.onEndGetLastErrorDelegate == null)) {
                this.onEndGetLastErrorDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndGetLastError);
            }
            if ((this.onGetLastErrorCompletedDelegate == null)) {
                this.onGetLastErrorCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetLastErrorCompleted);
            }
            base.InvokeAsync(this.onBeginGetLastErrorDelegate, null, this.onEndGetLastErrorDelegate, this.onGetLastErrorCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.UplondFile

        private event System.EventHandler<UplondFileCompletedEventArgs> uplondFileCompletedEvent;
        public event System.EventHandler<UplondFileCompletedEventArgs> UplondFileCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.uplondFileCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.uplondFileCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginUplondFile(UplondFileRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginUplondFile(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private System.IAsyncResult BeginUplondFile(TempCat Tc, byte[] Bock, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
            UplondFileRequest inValue = new UplondFileRequest();
            inValue.Tc = Tc;
            inValue.Bock = Bock;
            inValue.UserId = UserId;
            inValue.UserPsw = UserPsw;
            return ((UpLoadFileSoap)(this)).BeginUplondFile(inValue, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        UplondFileResponse UpLoadFileSoap.EndUplondFile(System.IAsyncResult result) {
            return base.Channel.EndUplondFile(result);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private bool EndUplondFile(System.IAsyncResult result) {
            UplondFileResponse retVal = ((UpLoadFileSoap)(this)).EndUplondFile(result);
            return retVal.UplondFileResult;
        }

        private System.IAsyncResult OnBeginUplondFile(object[] inValues, System.AsyncCallback callback, object asyncState) {
            TempCat tc = ((TempCat)(inValues[0]));
            byte[] bock = ((byte[])(inValues[1]));
            int userId = ((int)(inValues[2]));
            string userPsw = ((string)(inValues[3]));
            return this.BeginUplondFile(tc, bock, userId, userPsw, callback, asyncState);
        }

        private object[] OnEndUplondFile(System.IAsyncResult result) {
            bool retVal = this.EndUplondFile(result);
            return new object[] {
                    retVal};
        }

        private void OnUplondFileCompleted(object state) {
            if ((this.uplondFileCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.uplondFileCompletedEvent(this, new UplondFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void UplondFileAsync(TempCat Tc, byte[] Bock, int UserId, string UserPsw) {
            this.UplondFileAsync(Tc, Bock, UserId, UserPsw, null);
        }

        public void UplondFileAsync(TempCat Tc, byte[] Bock, int UserId, string UserPsw, object userState) {
            if ((this.onBeginUplondFileDelegate == null)) {
                this.onBeginUplondFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginUplondFile);
            }
            if ((this.onEndUplondFileDelegate == null)) {
                this.onEndUplondFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndUplondFile);
            }
            if ((this.onUplondFileCompletedDelegate == null)) {
                this.onUplondFileCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnUplondFileCompleted);
            }
            base.InvokeAsync(this.onBeginUplondFileDelegate, new object[] {
                        Tc,
                        Bock,
                        UserId,
                        UserPsw}, this.onEndUplondFileDelegate, this.onUplondFileCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.AddFile

        private event System.EventHandler<AddFileCompletedEventArgs> addFileCompletedEvent;
        public event System.EventHandler<AddFileCompletedEventArgs> AddFileCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.addFileCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.addFileCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginAddFile(long toFolderId, string Path, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginAddFile(toFolderId, Path, UserId, UserPsw, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TempCat UpLoadFileSoap.EndAddFile(System.IAsyncResult result) {
            return base.Channel.EndAddFile(result);
        }

        private System.IAsyncResult OnBeginAddFile(object[] inValues, System.AsyncCallback callback, object asyncState) {
            long folderId = ((long)(inValues[0]));
            string path = ((string)(inValues[1]));
            int userId = ((int)(inValues[2]));
            string userPsw = ((string)(inValues[3]));
            return ((UpLoadFileSoap)(this)).BeginAddFile(folderId, path, userId, userPsw, callback, asyncState);
        }

        private object[] OnEndAddFile(System.IAsyncResult result) {
            TempCat retVal = ((UpLoadFileSoap)(this)).EndAddFile(result);
            return new object[] {
                    retVal};
        }

        private void OnAddFileCompleted(object state) {
            if ((this.addFileCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.addFileCompletedEvent(this, new AddFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void AddFileAsync(long toFolderId, string Path, int UserId, string UserPsw) {
            this.AddFileAsync(toFolderId, Path, UserId, UserPsw, null);
        }

        public void AddFileAsync(long toFolderId, string Path, int UserId, string UserPsw, object userState) {
            if ((this.onBeginAddFileDelegate == null)) {
                this.onBeginAddFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginAddFile);
            }
            if ((this.onEndAddFileDelegate == null)) {
                this.onEndAddFileDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndAddFile);
            }
            if ((this.onAddFileCompletedDelegate == null)) {
                this.onAddFileCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnAddFileCompleted);
            }
            base.InvokeAsync(this.onBeginAddFileDelegate, new object[] {
                        toFolderId,
                        Path,
                        UserId,
                        UserPsw}, this.onEndAddFileDelegate, this.onAddFileCompletedDelegate, userState);
        }
        #endregion

        #region UpLoadFileSoap.TempImg

        private event System.EventHandler<TempImgCompletedEventArgs> tempImgCompletedEvent;
        public event System.EventHandler<TempImgCompletedEventArgs> TempImgCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.tempImgCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.tempImgCompletedEvent -= value;
            }
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult UpLoadFileSoap.BeginTempImg(TempImgRequest request, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginTempImg(request, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private System.IAsyncResult BeginTempImg(byte[] buff, System.AsyncCallback callback, object asyncState) {
            TempImgRequest inValue = new TempImgRequest();
            inValue.buff = buff;
            return ((UpLoadFileSoap)(this)).BeginTempImg(inValue, callback, asyncState);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        TempImgResponse UpLoadFileSoap.EndTempImg(System.IAsyncResult result) {
            return base.Channel.EndTempImg(result);
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        private string EndTempImg(System.IAsyncResult result) {
            TempImgResponse retVal = ((UpLoadFileSoap)(this)).EndTempImg(result);
            return retVal.TempImgResult;
        }

        private System.IAsyncResult OnBeginTempImg(object[] inValues, System.AsyncCallback callback, object asyncState) {
            byte[] buff = ((byte[])(inValues[0]));
            return this.BeginTempImg(buff, callback, asyncState);
        }

        private object[] OnEndTempImg(System.IAsyncResult result) {
            string retVal = this.EndTempImg(result);
            return new object[] {
                    retVal};
        }

        private void OnTempImgCompleted(object state) {
            if ((this.tempImgCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.tempImgCompletedEvent(this, new TempImgCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }

        public void TempImgAsync(byte[] buff) {
            this.TempImgAsync(buff, null);
        }

        public void TempImgAsync(byte[] buff, object userState) {
            if ((this.onBeginTempImgDelegate == null)) {
                this.onBeginTempImgDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginTempImg);
            }
            if ((this.onEndTempImgDelegate == null)) {
                this.onEndTempImgDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndTempImg);
            }
            if ((this.onTempImgCompletedDelegate == null)) {
                this.onTempImgCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnTempImgCompleted);
            }
            base.InvokeAsync(this.onBeginTempImgDelegate, new object[] {
                        buff}, this.onEndTempImgDelegate, this.onTempImgCompletedDelegate, userState);
        }
        #endregion

        private System.IAsyncResult OnBeginOpen(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginOpen(callback, asyncState);
        }

        private object[] OnEndOpen(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndOpen(result);
            return null;
        }

        private void OnOpenCompleted(object state) {
            if ((this.openCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.openCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }

        public void OpenAsync() {
            this.OpenAsync(null);
        }

        public void OpenAsync(object userState) {
            if ((this.onBeginOpenDelegate == null)) {
                this.onBeginOpenDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginOpen);
            }
            if ((this.onEndOpenDelegate == null)) {
                this.onEndOpenDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndOpen);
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
            if ((this.closeCompletedEvent != null)) {
                System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs e = ((System.ServiceModel.ClientBase<UpLoadFileSoap>.InvokeAsyncCompletedEventArgs)(state));
                this.closeCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }

        public void CloseAsync() {
            this.CloseAsync(null);
        }

        public void CloseAsync(object userState) {
            if ((this.onBeginCloseDelegate == null)) {
                this.onBeginCloseDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.BeginOperationDelegate(this.OnBeginClose);
            }
            if ((this.onEndCloseDelegate == null)) {
                this.onEndCloseDelegate = new System.ServiceModel.ClientBase<UpLoadFileSoap>.EndOperationDelegate(this.OnEndClose);
            }
            if ((this.onCloseCompletedDelegate == null)) {
                this.onCloseCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCloseCompleted);
            }
            base.InvokeAsync(this.onBeginCloseDelegate, null, this.onEndCloseDelegate, this.onCloseCompletedDelegate, userState);
        }

        private event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> openCompletedEvent;
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> OpenCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.openCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.openCompletedEvent -= value;
            }
        }

        private event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> closeCompletedEvent;
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> CloseCompleted {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add {
                this.closeCompletedEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove {
                this.closeCompletedEvent -= value;
            }
        }

        protected override UpLoadFileSoap CreateChannel() {
            return new UpLoadFileSoapClientChannel(this);
        }

        private class UpLoadFileSoapClientChannel : ChannelBase<UpLoadFileSoap>, UpLoadFileSoap {

            public UpLoadFileSoapClientChannel(System.ServiceModel.ClientBase<UpLoadFileSoap> client) :
                    base(client) {
            }

            public System.IAsyncResult BeginText(string a, System.AsyncCallback callback, object asyncState) {
                object[] args = new object[] {
                        a};
                return base.BeginInvoke("Text", args, callback, asyncState);
            }

            public string EndText(System.IAsyncResult result) {
                return ((string)(base.EndInvoke("Text", new object[0], result)));
            }

            public System.IAsyncResult BeginConnectText(System.AsyncCallback callback, object asyncState) {
                return base.BeginInvoke("ConnectText", new object[0], callback, asyncState);
            }

            public string EndConnectText(System.IAsyncResult result) {
                return ((string)(base.EndInvoke("ConnectText", new object[0], result)));
            }

            public System.IAsyncResult BeginReshSer(System.AsyncCallback callback, object asyncState) {
                return base.BeginInvoke("ReshSer", new object[0], callback, asyncState);
            }

            public bool EndReshSer(System.IAsyncResult result) {
                return ((bool)(base.EndInvoke("ReshSer", new object[0], result)));
            }

            public System.IAsyncResult BeginWriteFile(TempCat Tc, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
                object[] args = new object[] {
                        Tc,
                        UserId,
                        UserPsw};
                return base.BeginInvoke("WriteFile", args, callback, asyncState);
            }

            public bool EndWriteFile(System.IAsyncResult result) {
                return ((bool)(base.EndInvoke("WriteFile", new object[0], result)));
            }

            public System.IAsyncResult BeginGetTempFile(TempCat Tc, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
                object[] args = new object[] {
                        Tc,
                        UserId,
                        UserPsw};
                return base.BeginInvoke("GetTempFile", args, callback, asyncState);
            }

            public ArrayOfXElement EndGetTempFile(System.IAsyncResult result) {
                return ((ArrayOfXElement)(base.EndInvoke("GetTempFile", new object[0], result)));
            }

            public System.IAsyncResult BeginGetLastError(System.AsyncCallback callback, object asyncState) {
                return base.BeginInvoke("GetLastError", new object[0], callback, asyncState);
            }

            public string EndGetLastError(System.IAsyncResult result) {
                return ((string)(base.EndInvoke("GetLastError", new object[0], result)));
            }

            public System.IAsyncResult BeginUplondFile(UplondFileRequest request, System.AsyncCallback callback, object asyncState) {
                object[] args = new object[] {
                        request};
                return base.BeginInvoke("UplondFile", args, callback, asyncState);
            }

            public UplondFileResponse EndUplondFile(System.IAsyncResult result) {
                return ((UplondFileResponse)(base.EndInvoke("UplondFile", new object[0], result)));
            }

            public System.IAsyncResult BeginAddFile(long toFolderId, string Path, int UserId, string UserPsw, System.AsyncCallback callback, object asyncState) {
                object[] args = new object[] {
                        toFolderId,
                        Path,
                        UserId,
                        UserPsw};
                return base.BeginInvoke("AddFile", args, callback, asyncState);
            }

            public TempCat EndAddFile(System.IAsyncResult result) {
                return ((TempCat)(base.EndInvoke("AddFile", new object[0], result)));
            }

            public System.IAsyncResult BeginTempImg(TempImgRequest request, System.AsyncCallback callback, object asyncState) {
                object[] args = new object[] {
                        request};
                return base.BeginInvoke("TempImg", args, callback, asyncState);
            }

            public TempImgResponse EndTempImg(System.IAsyncResult result) {
                return ((TempImgResponse)(base.EndInvoke("TempImg", new object[0], result)));
            }
        }
    }
}
