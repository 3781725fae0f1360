namespace Welvoro.RSFLib {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="MsgApiSoapBinding", Namespace="http://soap.coolsimsoftware.com/")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(NVParameter))]
    public class MsgApiService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        private System.Threading.SendOrPostCallback connectOperationCompleted;
        
        private System.Threading.SendOrPostCallback getAuthenticationKeyOperationCompleted;
        
        private System.Threading.SendOrPostCallback checkSessionOperationCompleted;
        
        private System.Threading.SendOrPostCallback disconnectOperationCompleted;
        
        private System.Threading.SendOrPostCallback getAccountBalanceOperationCompleted;
        
        private System.Threading.SendOrPostCallback getSiteCpuCountOperationCompleted;
        
        private System.Threading.SendOrPostCallback projectCreateOperationCompleted;
        
        private System.Threading.SendOrPostCallback projectRenameOperationCompleted;
        
        private System.Threading.SendOrPostCallback projectDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback projectFindOperationCompleted;
        
        private System.Threading.SendOrPostCallback projectListOperationCompleted;
        
        private System.Threading.SendOrPostCallback projectList2OperationCompleted;
        
        private System.Threading.SendOrPostCallback fileDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback fileListOperationCompleted;
        
        private System.Threading.SendOrPostCallback fileRenameOperationCompleted;
        
        private System.Threading.SendOrPostCallback fileUploadOperationCompleted;
        
        private System.Threading.SendOrPostCallback fileDownloadOperationCompleted;
        
        private System.Threading.SendOrPostCallback fileInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback fileReadOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobCreateOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobKillOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobSubmitOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobListOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobInfo2OperationCompleted;
        
        private System.Threading.SendOrPostCallback jobGetParamsOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobSetParamsOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobSetUserInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback queueFindOperationCompleted;
        
        private System.Threading.SendOrPostCallback queueListOperationCompleted;
        
        private System.Threading.SendOrPostCallback queueInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback queueInfo2OperationCompleted;
        
        private System.Threading.SendOrPostCallback toolFindOperationCompleted;
        
        private System.Threading.SendOrPostCallback toolListOperationCompleted;
        
        private System.Threading.SendOrPostCallback toolInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback toolInfo2OperationCompleted;
        
        private System.Threading.SendOrPostCallback userFindOperationCompleted;
        
        private System.Threading.SendOrPostCallback userInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback userInfo2OperationCompleted;
        
        /// <remarks/>
        public event connectCompletedEventHandler connectCompleted;
        
        /// <remarks/>
        public event getAuthenticationKeyCompletedEventHandler getAuthenticationKeyCompleted;
        
        /// <remarks/>
        public event checkSessionCompletedEventHandler checkSessionCompleted;
        
        /// <remarks/>
        public event disconnectCompletedEventHandler disconnectCompleted;
        
        /// <remarks/>
        public event getAccountBalanceCompletedEventHandler getAccountBalanceCompleted;
        
        /// <remarks/>
        public event getSiteCpuCountCompletedEventHandler getSiteCpuCountCompleted;
        
        /// <remarks/>
        public event projectCreateCompletedEventHandler projectCreateCompleted;
        
        /// <remarks/>
        public event projectRenameCompletedEventHandler projectRenameCompleted;
        
        /// <remarks/>
        public event projectDeleteCompletedEventHandler projectDeleteCompleted;
        
        /// <remarks/>
        public event projectFindCompletedEventHandler projectFindCompleted;
        
        /// <remarks/>
        public event projectListCompletedEventHandler projectListCompleted;
        
        /// <remarks/>
        public event projectList2CompletedEventHandler projectList2Completed;
        
        /// <remarks/>
        public event fileDeleteCompletedEventHandler fileDeleteCompleted;
        
        /// <remarks/>
        public event fileListCompletedEventHandler fileListCompleted;
        
        /// <remarks/>
        public event fileRenameCompletedEventHandler fileRenameCompleted;
        
        /// <remarks/>
        public event fileUploadCompletedEventHandler fileUploadCompleted;
        
        /// <remarks/>
        public event fileDownloadCompletedEventHandler fileDownloadCompleted;
        
        /// <remarks/>
        public event fileInfoCompletedEventHandler fileInfoCompleted;
        
        /// <remarks/>
        public event fileReadCompletedEventHandler fileReadCompleted;
        
        /// <remarks/>
        public event jobCreateCompletedEventHandler jobCreateCompleted;
        
        /// <remarks/>
        public event jobKillCompletedEventHandler jobKillCompleted;
        
        /// <remarks/>
        public event jobSubmitCompletedEventHandler jobSubmitCompleted;
        
        /// <remarks/>
        public event jobListCompletedEventHandler jobListCompleted;
        
        /// <remarks/>
        public event jobInfoCompletedEventHandler jobInfoCompleted;
        
        /// <remarks/>
        public event jobInfo2CompletedEventHandler jobInfo2Completed;
        
        /// <remarks/>
        public event jobGetParamsCompletedEventHandler jobGetParamsCompleted;
        
        /// <remarks/>
        public event jobSetParamsCompletedEventHandler jobSetParamsCompleted;
        
        /// <remarks/>
        public event jobSetUserInfoCompletedEventHandler jobSetUserInfoCompleted;
        
        /// <remarks/>
        public event queueFindCompletedEventHandler queueFindCompleted;
        
        /// <remarks/>
        public event queueListCompletedEventHandler queueListCompleted;
        
        /// <remarks/>
        public event queueInfoCompletedEventHandler queueInfoCompleted;
        
        /// <remarks/>
        public event queueInfo2CompletedEventHandler queueInfo2Completed;
        
        /// <remarks/>
        public event toolFindCompletedEventHandler toolFindCompleted;
        
        /// <remarks/>
        public event toolListCompletedEventHandler toolListCompleted;
        
        /// <remarks/>
        public event toolInfoCompletedEventHandler toolInfoCompleted;
        
        /// <remarks/>
        public event toolInfo2CompletedEventHandler toolInfo2Completed;
        
        /// <remarks/>
        public event userFindCompletedEventHandler userFindCompleted;
        
        /// <remarks/>
        public event userInfoCompletedEventHandler userInfoCompleted;
        
        /// <remarks/>
        public event userInfo2CompletedEventHandler userInfo2Completed;
        
        /// <remarks/>
        public MsgApiService() {
            this.Url = "https://rsolve.fluent.com/fluent/services/MsgApi";
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int connect(string username, string password, string site, out string sessionId) {
            object[] results = this.Invoke("connect", new object[] {
                        username,
                        password,
                        site});
            sessionId = ((string)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult Beginconnect(string username, string password, string site, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("connect", new object[] {
                        username,
                        password,
                        site}, callback, asyncState);
        }
        
        /// <remarks/>
        public int Endconnect(System.IAsyncResult asyncResult, out string sessionId) {
            object[] results = this.EndInvoke(asyncResult);
            sessionId = ((string)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void connectAsync(string username, string password, string site) {
            this.connectAsync(username, password, site, null);
        }
        
        /// <remarks/>
        public void connectAsync(string username, string password, string site, object userState) {
            if ((this.connectOperationCompleted == null)) {
                this.connectOperationCompleted = new System.Threading.SendOrPostCallback(this.OnconnectOperationCompleted);
            }
            this.InvokeAsync("connect", new object[] {
                        username,
                        password,
                        site}, this.connectOperationCompleted, userState);
        }
        
        private void OnconnectOperationCompleted(object arg) {
            if ((this.connectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.connectCompleted(this, new connectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://rsfapi.fluent.com", ResponseNamespace="http://rsfapi.fluent.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int getAuthenticationKey(string sessionId, int maxOperations, out string key) {
            object[] results = this.Invoke("getAuthenticationKey", new object[] {
                        sessionId,
                        maxOperations});
            key = ((string)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegingetAuthenticationKey(string sessionId, int maxOperations, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getAuthenticationKey", new object[] {
                        sessionId,
                        maxOperations}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndgetAuthenticationKey(System.IAsyncResult asyncResult, out string key) {
            object[] results = this.EndInvoke(asyncResult);
            key = ((string)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void getAuthenticationKeyAsync(string sessionId, int maxOperations) {
            this.getAuthenticationKeyAsync(sessionId, maxOperations, null);
        }
        
        /// <remarks/>
        public void getAuthenticationKeyAsync(string sessionId, int maxOperations, object userState) {
            if ((this.getAuthenticationKeyOperationCompleted == null)) {
                this.getAuthenticationKeyOperationCompleted = new System.Threading.SendOrPostCallback(this.OngetAuthenticationKeyOperationCompleted);
            }
            this.InvokeAsync("getAuthenticationKey", new object[] {
                        sessionId,
                        maxOperations}, this.getAuthenticationKeyOperationCompleted, userState);
        }
        
        private void OngetAuthenticationKeyOperationCompleted(object arg) {
            if ((this.getAuthenticationKeyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.getAuthenticationKeyCompleted(this, new getAuthenticationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int checkSession(string sessionId) {
            object[] results = this.Invoke("checkSession", new object[] {
                        sessionId});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegincheckSession(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("checkSession", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndcheckSession(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void checkSessionAsync(string sessionId) {
            this.checkSessionAsync(sessionId, null);
        }
        
        /// <remarks/>
        public void checkSessionAsync(string sessionId, object userState) {
            if ((this.checkSessionOperationCompleted == null)) {
                this.checkSessionOperationCompleted = new System.Threading.SendOrPostCallback(this.OncheckSessionOperationCompleted);
            }
            this.InvokeAsync("checkSession", new object[] {
                        sessionId}, this.checkSessionOperationCompleted, userState);
        }
        
        private void OncheckSessionOperationCompleted(object arg) {
            if ((this.checkSessionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.checkSessionCompleted(this, new checkSessionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int disconnect(string sessionId) {
            object[] results = this.Invoke("disconnect", new object[] {
                        sessionId});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult Begindisconnect(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("disconnect", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <remarks/>
        public int Enddisconnect(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void disconnectAsync(string sessionId) {
            this.disconnectAsync(sessionId, null);
        }
        
        /// <remarks/>
        public void disconnectAsync(string sessionId, object userState) {
            if ((this.disconnectOperationCompleted == null)) {
                this.disconnectOperationCompleted = new System.Threading.SendOrPostCallback(this.OndisconnectOperationCompleted);
            }
            this.InvokeAsync("disconnect", new object[] {
                        sessionId}, this.disconnectOperationCompleted, userState);
        }
        
        private void OndisconnectOperationCompleted(object arg) {
            if ((this.disconnectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.disconnectCompleted(this, new disconnectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int GetAccountBalance(string sessionId, out float balance) {
            object[] results = this.Invoke("GetAccountBalance", new object[] {
                        sessionId});
            balance = ((float)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegingetAccountBalance(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAccountBalance", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndgetAccountBalance(System.IAsyncResult asyncResult, out float balance) {
            object[] results = this.EndInvoke(asyncResult);
            balance = ((float)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void getAccountBalanceAsync(string sessionId) {
            this.getAccountBalanceAsync(sessionId, null);
        }
        
        /// <remarks/>
        public void getAccountBalanceAsync(string sessionId, object userState) {
            if ((this.getAccountBalanceOperationCompleted == null)) {
                this.getAccountBalanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OngetAccountBalanceOperationCompleted);
            }
            this.InvokeAsync("GetAccountBalance", new object[] {
                        sessionId}, this.getAccountBalanceOperationCompleted, userState);
        }
        
        private void OngetAccountBalanceOperationCompleted(object arg) {
            if ((this.getAccountBalanceCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.getAccountBalanceCompleted(this, new getAccountBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://rsfapi.fluent.com", ResponseNamespace="http://rsfapi.fluent.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("count")]
        public int getSiteCpuCount(string sessionId) {
            object[] results = this.Invoke("getSiteCpuCount", new object[] {
                        sessionId});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegingetSiteCpuCount(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getSiteCpuCount", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndgetSiteCpuCount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void getSiteCpuCountAsync(string sessionId) {
            this.getSiteCpuCountAsync(sessionId, null);
        }
        
        /// <remarks/>
        public void getSiteCpuCountAsync(string sessionId, object userState) {
            if ((this.getSiteCpuCountOperationCompleted == null)) {
                this.getSiteCpuCountOperationCompleted = new System.Threading.SendOrPostCallback(this.OngetSiteCpuCountOperationCompleted);
            }
            this.InvokeAsync("getSiteCpuCount", new object[] {
                        sessionId}, this.getSiteCpuCountOperationCompleted, userState);
        }
        
        private void OngetSiteCpuCountOperationCompleted(object arg) {
            if ((this.getSiteCpuCountCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.getSiteCpuCountCompleted(this, new getSiteCpuCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int projectCreate(string sessionId, int parentProjectId, string name, string description, out int projectId) {
            object[] results = this.Invoke("projectCreate", new object[] {
                        sessionId,
                        parentProjectId,
                        name,
                        description});
            projectId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginprojectCreate(string sessionId, int parentProjectId, string name, string description, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("projectCreate", new object[] {
                        sessionId,
                        parentProjectId,
                        name,
                        description}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndprojectCreate(System.IAsyncResult asyncResult, out int projectId) {
            object[] results = this.EndInvoke(asyncResult);
            projectId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void projectCreateAsync(string sessionId, int parentProjectId, string name, string description) {
            this.projectCreateAsync(sessionId, parentProjectId, name, description, null);
        }
        
        /// <remarks/>
        public void projectCreateAsync(string sessionId, int parentProjectId, string name, string description, object userState) {
            if ((this.projectCreateOperationCompleted == null)) {
                this.projectCreateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnprojectCreateOperationCompleted);
            }
            this.InvokeAsync("projectCreate", new object[] {
                        sessionId,
                        parentProjectId,
                        name,
                        description}, this.projectCreateOperationCompleted, userState);
        }
        
        private void OnprojectCreateOperationCompleted(object arg) {
            if ((this.projectCreateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.projectCreateCompleted(this, new projectCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int projectRename(string sessionId, int projectId, string projectName, string newName) {
            object[] results = this.Invoke("projectRename", new object[] {
                        sessionId,
                        projectId,
                        projectName,
                        newName});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginprojectRename(string sessionId, int projectId, string projectName, string newName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("projectRename", new object[] {
                        sessionId,
                        projectId,
                        projectName,
                        newName}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndprojectRename(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void projectRenameAsync(string sessionId, int projectId, string projectName, string newName) {
            this.projectRenameAsync(sessionId, projectId, projectName, newName, null);
        }
        
        /// <remarks/>
        public void projectRenameAsync(string sessionId, int projectId, string projectName, string newName, object userState) {
            if ((this.projectRenameOperationCompleted == null)) {
                this.projectRenameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnprojectRenameOperationCompleted);
            }
            this.InvokeAsync("projectRename", new object[] {
                        sessionId,
                        projectId,
                        projectName,
                        newName}, this.projectRenameOperationCompleted, userState);
        }
        
        private void OnprojectRenameOperationCompleted(object arg) {
            if ((this.projectRenameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.projectRenameCompleted(this, new projectRenameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int projectDelete(string sessionId, int projectId, string projectName, int flags) {
            object[] results = this.Invoke("projectDelete", new object[] {
                        sessionId,
                        projectId,
                        projectName,
                        flags});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginprojectDelete(string sessionId, int projectId, string projectName, int flags, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("projectDelete", new object[] {
                        sessionId,
                        projectId,
                        projectName,
                        flags}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndprojectDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void projectDeleteAsync(string sessionId, int projectId, string projectName, int flags) {
            this.projectDeleteAsync(sessionId, projectId, projectName, flags, null);
        }
        
        /// <remarks/>
        public void projectDeleteAsync(string sessionId, int projectId, string projectName, int flags, object userState) {
            if ((this.projectDeleteOperationCompleted == null)) {
                this.projectDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnprojectDeleteOperationCompleted);
            }
            this.InvokeAsync("projectDelete", new object[] {
                        sessionId,
                        projectId,
                        projectName,
                        flags}, this.projectDeleteOperationCompleted, userState);
        }
        
        private void OnprojectDeleteOperationCompleted(object arg) {
            if ((this.projectDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.projectDeleteCompleted(this, new projectDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int projectFind(string sessionId, string path, out int projectId) {
            object[] results = this.Invoke("projectFind", new object[] {
                        sessionId,
                        path});
            projectId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginprojectFind(string sessionId, string path, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("projectFind", new object[] {
                        sessionId,
                        path}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndprojectFind(System.IAsyncResult asyncResult, out int projectId) {
            object[] results = this.EndInvoke(asyncResult);
            projectId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void projectFindAsync(string sessionId, string path) {
            this.projectFindAsync(sessionId, path, null);
        }
        
        /// <remarks/>
        public void projectFindAsync(string sessionId, string path, object userState) {
            if ((this.projectFindOperationCompleted == null)) {
                this.projectFindOperationCompleted = new System.Threading.SendOrPostCallback(this.OnprojectFindOperationCompleted);
            }
            this.InvokeAsync("projectFind", new object[] {
                        sessionId,
                        path}, this.projectFindOperationCompleted, userState);
        }
        
        private void OnprojectFindOperationCompleted(object arg) {
            if ((this.projectFindCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.projectFindCompleted(this, new projectFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int projectList(string sessionId, int parentProjectId, string pattern, out string[] projects) {
            object[] results = this.Invoke("projectList", new object[] {
                        sessionId,
                        parentProjectId,
                        pattern});
            projects = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginprojectList(string sessionId, int parentProjectId, string pattern, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("projectList", new object[] {
                        sessionId,
                        parentProjectId,
                        pattern}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndprojectList(System.IAsyncResult asyncResult, out string[] projects) {
            object[] results = this.EndInvoke(asyncResult);
            projects = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void projectListAsync(string sessionId, int parentProjectId, string pattern) {
            this.projectListAsync(sessionId, parentProjectId, pattern, null);
        }
        
        /// <remarks/>
        public void projectListAsync(string sessionId, int parentProjectId, string pattern, object userState) {
            if ((this.projectListOperationCompleted == null)) {
                this.projectListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnprojectListOperationCompleted);
            }
            this.InvokeAsync("projectList", new object[] {
                        sessionId,
                        parentProjectId,
                        pattern}, this.projectListOperationCompleted, userState);
        }
        
        private void OnprojectListOperationCompleted(object arg) {
            if ((this.projectListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.projectListCompleted(this, new projectListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string[] projectList2(string sessionId, int parentProjectId, string pattern) {
            object[] results = this.Invoke("projectList2", new object[] {
                        sessionId,
                        parentProjectId,
                        pattern});
            return ((string[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginprojectList2(string sessionId, int parentProjectId, string pattern, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("projectList2", new object[] {
                        sessionId,
                        parentProjectId,
                        pattern}, callback, asyncState);
        }
        
        /// <remarks/>
        public string[] EndprojectList2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }
        
        /// <remarks/>
        public void projectList2Async(string sessionId, int parentProjectId, string pattern) {
            this.projectList2Async(sessionId, parentProjectId, pattern, null);
        }
        
        /// <remarks/>
        public void projectList2Async(string sessionId, int parentProjectId, string pattern, object userState) {
            if ((this.projectList2OperationCompleted == null)) {
                this.projectList2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnprojectList2OperationCompleted);
            }
            this.InvokeAsync("projectList2", new object[] {
                        sessionId,
                        parentProjectId,
                        pattern}, this.projectList2OperationCompleted, userState);
        }
        
        private void OnprojectList2OperationCompleted(object arg) {
            if ((this.projectList2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.projectList2Completed(this, new projectList2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int fileDelete(string sessionId, int projectId, string fileName, int flags) {
            object[] results = this.Invoke("fileDelete", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        flags});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileDelete(string sessionId, int projectId, string fileName, int flags, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileDelete", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        flags}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndfileDelete(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void fileDeleteAsync(string sessionId, int projectId, string fileName, int flags) {
            this.fileDeleteAsync(sessionId, projectId, fileName, flags, null);
        }
        
        /// <remarks/>
        public void fileDeleteAsync(string sessionId, int projectId, string fileName, int flags, object userState) {
            if ((this.fileDeleteOperationCompleted == null)) {
                this.fileDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileDeleteOperationCompleted);
            }
            this.InvokeAsync("fileDelete", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        flags}, this.fileDeleteOperationCompleted, userState);
        }
        
        private void OnfileDeleteOperationCompleted(object arg) {
            if ((this.fileDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileDeleteCompleted(this, new fileDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int fileList(string sessionId, int projectId, string pattern, out string[] files) {
            object[] results = this.Invoke("fileList", new object[] {
                        sessionId,
                        projectId,
                        pattern});
            files = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileList(string sessionId, int projectId, string pattern, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileList", new object[] {
                        sessionId,
                        projectId,
                        pattern}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndfileList(System.IAsyncResult asyncResult, out string[] files) {
            object[] results = this.EndInvoke(asyncResult);
            files = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void fileListAsync(string sessionId, int projectId, string pattern) {
            this.fileListAsync(sessionId, projectId, pattern, null);
        }
        
        /// <remarks/>
        public void fileListAsync(string sessionId, int projectId, string pattern, object userState) {
            if ((this.fileListOperationCompleted == null)) {
                this.fileListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileListOperationCompleted);
            }
            this.InvokeAsync("fileList", new object[] {
                        sessionId,
                        projectId,
                        pattern}, this.fileListOperationCompleted, userState);
        }
        
        private void OnfileListOperationCompleted(object arg) {
            if ((this.fileListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileListCompleted(this, new fileListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int fileRename(string sessionId, int projectId, string oldName, string newName, int flags) {
            object[] results = this.Invoke("fileRename", new object[] {
                        sessionId,
                        projectId,
                        oldName,
                        newName,
                        flags});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileRename(string sessionId, int projectId, string oldName, string newName, int flags, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileRename", new object[] {
                        sessionId,
                        projectId,
                        oldName,
                        newName,
                        flags}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndfileRename(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void fileRenameAsync(string sessionId, int projectId, string oldName, string newName, int flags) {
            this.fileRenameAsync(sessionId, projectId, oldName, newName, flags, null);
        }
        
        /// <remarks/>
        public void fileRenameAsync(string sessionId, int projectId, string oldName, string newName, int flags, object userState) {
            if ((this.fileRenameOperationCompleted == null)) {
                this.fileRenameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileRenameOperationCompleted);
            }
            this.InvokeAsync("fileRename", new object[] {
                        sessionId,
                        projectId,
                        oldName,
                        newName,
                        flags}, this.fileRenameOperationCompleted, userState);
        }
        
        private void OnfileRenameOperationCompleted(object arg) {
            if ((this.fileRenameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileRenameCompleted(this, new fileRenameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int fileUpload(string sessionId, int projectId, string fileName, int overwrite) {
            object[] results = this.Invoke("fileUpload", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        overwrite});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileUpload(string sessionId, int projectId, string fileName, int overwrite, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileUpload", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        overwrite}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndfileUpload(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void fileUploadAsync(string sessionId, int projectId, string fileName, int overwrite) {
            this.fileUploadAsync(sessionId, projectId, fileName, overwrite, null);
        }
        
        /// <remarks/>
        public void fileUploadAsync(string sessionId, int projectId, string fileName, int overwrite, object userState) {
            if ((this.fileUploadOperationCompleted == null)) {
                this.fileUploadOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileUploadOperationCompleted);
            }
            this.InvokeAsync("fileUpload", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        overwrite}, this.fileUploadOperationCompleted, userState);
        }
        
        private void OnfileUploadOperationCompleted(object arg) {
            if ((this.fileUploadCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileUploadCompleted(this, new fileUploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int fileDownload(string sessionId, int projectId, string fileName, string downloadFormat) {
            object[] results = this.Invoke("fileDownload", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        downloadFormat});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileDownload(string sessionId, int projectId, string fileName, string downloadFormat, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileDownload", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        downloadFormat}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndfileDownload(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void fileDownloadAsync(string sessionId, int projectId, string fileName, string downloadFormat) {
            this.fileDownloadAsync(sessionId, projectId, fileName, downloadFormat, null);
        }
        
        /// <remarks/>
        public void fileDownloadAsync(string sessionId, int projectId, string fileName, string downloadFormat, object userState) {
            if ((this.fileDownloadOperationCompleted == null)) {
                this.fileDownloadOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileDownloadOperationCompleted);
            }
            this.InvokeAsync("fileDownload", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        downloadFormat}, this.fileDownloadOperationCompleted, userState);
        }
        
        private void OnfileDownloadOperationCompleted(object arg) {
            if ((this.fileDownloadCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileDownloadCompleted(this, new fileDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public FileInfoStruct fileInfo(string sessionId, int projectId, string fileName) {
            object[] results = this.Invoke("fileInfo", new object[] {
                        sessionId,
                        projectId,
                        fileName});
            return ((FileInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileInfo(string sessionId, int projectId, string fileName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileInfo", new object[] {
                        sessionId,
                        projectId,
                        fileName}, callback, asyncState);
        }
        
        /// <remarks/>
        public FileInfoStruct EndfileInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((FileInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public void fileInfoAsync(string sessionId, int projectId, string fileName) {
            this.fileInfoAsync(sessionId, projectId, fileName, null);
        }
        
        /// <remarks/>
        public void fileInfoAsync(string sessionId, int projectId, string fileName, object userState) {
            if ((this.fileInfoOperationCompleted == null)) {
                this.fileInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileInfoOperationCompleted);
            }
            this.InvokeAsync("fileInfo", new object[] {
                        sessionId,
                        projectId,
                        fileName}, this.fileInfoOperationCompleted, userState);
        }
        
        private void OnfileInfoOperationCompleted(object arg) {
            if ((this.fileInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileInfoCompleted(this, new fileInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public FileReadStruct fileRead(string sessionId, int projectId, string fileName, long startingOffset, long maxLength, string encoding) {
            object[] results = this.Invoke("fileRead", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        startingOffset,
                        maxLength,
                        encoding});
            return ((FileReadStruct)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginfileRead(string sessionId, int projectId, string fileName, long startingOffset, long maxLength, string encoding, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("fileRead", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        startingOffset,
                        maxLength,
                        encoding}, callback, asyncState);
        }
        
        /// <remarks/>
        public FileReadStruct EndfileRead(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((FileReadStruct)(results[0]));
        }
        
        /// <remarks/>
        public void fileReadAsync(string sessionId, int projectId, string fileName, long startingOffset, long maxLength, string encoding) {
            this.fileReadAsync(sessionId, projectId, fileName, startingOffset, maxLength, encoding, null);
        }
        
        /// <remarks/>
        public void fileReadAsync(string sessionId, int projectId, string fileName, long startingOffset, long maxLength, string encoding, object userState) {
            if ((this.fileReadOperationCompleted == null)) {
                this.fileReadOperationCompleted = new System.Threading.SendOrPostCallback(this.OnfileReadOperationCompleted);
            }
            this.InvokeAsync("fileRead", new object[] {
                        sessionId,
                        projectId,
                        fileName,
                        startingOffset,
                        maxLength,
                        encoding}, this.fileReadOperationCompleted, userState);
        }
        
        private void OnfileReadOperationCompleted(object arg) {
            if ((this.fileReadCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.fileReadCompleted(this, new fileReadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int jobCreate(string sessionId, int projectId, string applicationKey, string @params, string comments, out int jobId) {
            object[] results = this.Invoke("jobCreate", new object[] {
                        sessionId,
                        projectId,
                        applicationKey,
                        @params,
                        comments});
            jobId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobCreate(string sessionId, int projectId, string applicationKey, string @params, string comments, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobCreate", new object[] {
                        sessionId,
                        projectId,
                        applicationKey,
                        @params,
                        comments}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndjobCreate(System.IAsyncResult asyncResult, out int jobId) {
            object[] results = this.EndInvoke(asyncResult);
            jobId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void jobCreateAsync(string sessionId, int projectId, string applicationKey, string @params, string comments) {
            this.jobCreateAsync(sessionId, projectId, applicationKey, @params, comments, null);
        }
        
        /// <remarks/>
        public void jobCreateAsync(string sessionId, int projectId, string applicationKey, string @params, string comments, object userState) {
            if ((this.jobCreateOperationCompleted == null)) {
                this.jobCreateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobCreateOperationCompleted);
            }
            this.InvokeAsync("jobCreate", new object[] {
                        sessionId,
                        projectId,
                        applicationKey,
                        @params,
                        comments}, this.jobCreateOperationCompleted, userState);
        }
        
        private void OnjobCreateOperationCompleted(object arg) {
            if ((this.jobCreateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobCreateCompleted(this, new jobCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int jobKill(string sessionId, int jobId) {
            object[] results = this.Invoke("jobKill", new object[] {
                        sessionId,
                        jobId});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobKill(string sessionId, int jobId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobKill", new object[] {
                        sessionId,
                        jobId}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndjobKill(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void jobKillAsync(string sessionId, int jobId) {
            this.jobKillAsync(sessionId, jobId, null);
        }
        
        /// <remarks/>
        public void jobKillAsync(string sessionId, int jobId, object userState) {
            if ((this.jobKillOperationCompleted == null)) {
                this.jobKillOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobKillOperationCompleted);
            }
            this.InvokeAsync("jobKill", new object[] {
                        sessionId,
                        jobId}, this.jobKillOperationCompleted, userState);
        }
        
        private void OnjobKillOperationCompleted(object arg) {
            if ((this.jobKillCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobKillCompleted(this, new jobKillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int jobSubmit(string sessionId, int jobId, string queueName) {
            object[] results = this.Invoke("jobSubmit", new object[] {
                        sessionId,
                        jobId,
                        queueName});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobSubmit(string sessionId, int jobId, string queueName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobSubmit", new object[] {
                        sessionId,
                        jobId,
                        queueName}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndjobSubmit(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void jobSubmitAsync(string sessionId, int jobId, string queueName) {
            this.jobSubmitAsync(sessionId, jobId, queueName, null);
        }
        
        /// <remarks/>
        public void jobSubmitAsync(string sessionId, int jobId, string queueName, object userState) {
            if ((this.jobSubmitOperationCompleted == null)) {
                this.jobSubmitOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobSubmitOperationCompleted);
            }
            this.InvokeAsync("jobSubmit", new object[] {
                        sessionId,
                        jobId,
                        queueName}, this.jobSubmitOperationCompleted, userState);
        }
        
        private void OnjobSubmitOperationCompleted(object arg) {
            if ((this.jobSubmitCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobSubmitCompleted(this, new jobSubmitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int jobList(string sessionId, int projectId, int applicationId, int queueId, int statusFilter, out string[] jobs) {
            object[] results = this.Invoke("jobList", new object[] {
                        sessionId,
                        projectId,
                        applicationId,
                        queueId,
                        statusFilter});
            jobs = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobList(string sessionId, int projectId, int applicationId, int queueId, int statusFilter, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobList", new object[] {
                        sessionId,
                        projectId,
                        applicationId,
                        queueId,
                        statusFilter}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndjobList(System.IAsyncResult asyncResult, out string[] jobs) {
            object[] results = this.EndInvoke(asyncResult);
            jobs = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void jobListAsync(string sessionId, int projectId, int applicationId, int queueId, int statusFilter) {
            this.jobListAsync(sessionId, projectId, applicationId, queueId, statusFilter, null);
        }
        
        /// <remarks/>
        public void jobListAsync(string sessionId, int projectId, int applicationId, int queueId, int statusFilter, object userState) {
            if ((this.jobListOperationCompleted == null)) {
                this.jobListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobListOperationCompleted);
            }
            this.InvokeAsync("jobList", new object[] {
                        sessionId,
                        projectId,
                        applicationId,
                        queueId,
                        statusFilter}, this.jobListOperationCompleted, userState);
        }
        
        private void OnjobListOperationCompleted(object arg) {
            if ((this.jobListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobListCompleted(this, new jobListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public JobInfoStruct jobInfo(string sessionId, int jobId) {
            object[] results = this.Invoke("jobInfo", new object[] {
                        sessionId,
                        jobId});
            return ((JobInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobInfo(string sessionId, int jobId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobInfo", new object[] {
                        sessionId,
                        jobId}, callback, asyncState);
        }
        
        /// <remarks/>
        public JobInfoStruct EndjobInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((JobInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public void jobInfoAsync(string sessionId, int jobId) {
            this.jobInfoAsync(sessionId, jobId, null);
        }
        
        /// <remarks/>
        public void jobInfoAsync(string sessionId, int jobId, object userState) {
            if ((this.jobInfoOperationCompleted == null)) {
                this.jobInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobInfoOperationCompleted);
            }
            this.InvokeAsync("jobInfo", new object[] {
                        sessionId,
                        jobId}, this.jobInfoOperationCompleted, userState);
        }
        
        private void OnjobInfoOperationCompleted(object arg) {
            if ((this.jobInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobInfoCompleted(this, new jobInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public NVParameter[] jobInfo2(string sessionId, int jobId) {
            object[] results = this.Invoke("jobInfo2", new object[] {
                        sessionId,
                        jobId});
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobInfo2(string sessionId, int jobId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobInfo2", new object[] {
                        sessionId,
                        jobId}, callback, asyncState);
        }
        
        /// <remarks/>
        public NVParameter[] EndjobInfo2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public void jobInfo2Async(string sessionId, int jobId) {
            this.jobInfo2Async(sessionId, jobId, null);
        }
        
        /// <remarks/>
        public void jobInfo2Async(string sessionId, int jobId, object userState) {
            if ((this.jobInfo2OperationCompleted == null)) {
                this.jobInfo2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobInfo2OperationCompleted);
            }
            this.InvokeAsync("jobInfo2", new object[] {
                        sessionId,
                        jobId}, this.jobInfo2OperationCompleted, userState);
        }
        
        private void OnjobInfo2OperationCompleted(object arg) {
            if ((this.jobInfo2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobInfo2Completed(this, new jobInfo2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public NVParameter[] jobGetParams(string sessionId, int jobId) {
            object[] results = this.Invoke("jobGetParams", new object[] {
                        sessionId,
                        jobId});
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobGetParams(string sessionId, int jobId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobGetParams", new object[] {
                        sessionId,
                        jobId}, callback, asyncState);
        }
        
        /// <remarks/>
        public NVParameter[] EndjobGetParams(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public void jobGetParamsAsync(string sessionId, int jobId) {
            this.jobGetParamsAsync(sessionId, jobId, null);
        }
        
        /// <remarks/>
        public void jobGetParamsAsync(string sessionId, int jobId, object userState) {
            if ((this.jobGetParamsOperationCompleted == null)) {
                this.jobGetParamsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobGetParamsOperationCompleted);
            }
            this.InvokeAsync("jobGetParams", new object[] {
                        sessionId,
                        jobId}, this.jobGetParamsOperationCompleted, userState);
        }
        
        private void OnjobGetParamsOperationCompleted(object arg) {
            if ((this.jobGetParamsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobGetParamsCompleted(this, new jobGetParamsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int jobSetParams(string sessionId, int jobId, NVParameter[] @params) {
            object[] results = this.Invoke("jobSetParams", new object[] {
                        sessionId,
                        jobId,
                        @params});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobSetParams(string sessionId, int jobId, NVParameter[] @params, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobSetParams", new object[] {
                        sessionId,
                        jobId,
                        @params}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndjobSetParams(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void jobSetParamsAsync(string sessionId, int jobId, NVParameter[] @params) {
            this.jobSetParamsAsync(sessionId, jobId, @params, null);
        }
        
        /// <remarks/>
        public void jobSetParamsAsync(string sessionId, int jobId, NVParameter[] @params, object userState) {
            if ((this.jobSetParamsOperationCompleted == null)) {
                this.jobSetParamsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobSetParamsOperationCompleted);
            }
            this.InvokeAsync("jobSetParams", new object[] {
                        sessionId,
                        jobId,
                        @params}, this.jobSetParamsOperationCompleted, userState);
        }
        
        private void OnjobSetParamsOperationCompleted(object arg) {
            if ((this.jobSetParamsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobSetParamsCompleted(this, new jobSetParamsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int jobSetUserInfo(string sessionId, int jobId, string userInfo) {
            object[] results = this.Invoke("jobSetUserInfo", new object[] {
                        sessionId,
                        jobId,
                        userInfo});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginjobSetUserInfo(string sessionId, int jobId, string userInfo, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("jobSetUserInfo", new object[] {
                        sessionId,
                        jobId,
                        userInfo}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndjobSetUserInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void jobSetUserInfoAsync(string sessionId, int jobId, string userInfo) {
            this.jobSetUserInfoAsync(sessionId, jobId, userInfo, null);
        }
        
        /// <remarks/>
        public void jobSetUserInfoAsync(string sessionId, int jobId, string userInfo, object userState) {
            if ((this.jobSetUserInfoOperationCompleted == null)) {
                this.jobSetUserInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobSetUserInfoOperationCompleted);
            }
            this.InvokeAsync("jobSetUserInfo", new object[] {
                        sessionId,
                        jobId,
                        userInfo}, this.jobSetUserInfoOperationCompleted, userState);
        }
        
        private void OnjobSetUserInfoOperationCompleted(object arg) {
            if ((this.jobSetUserInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobSetUserInfoCompleted(this, new jobSetUserInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int queueFind(string sessionId, string queueName, out int queueId) {
            object[] results = this.Invoke("queueFind", new object[] {
                        sessionId,
                        queueName});
            queueId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginqueueFind(string sessionId, string queueName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("queueFind", new object[] {
                        sessionId,
                        queueName}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndqueueFind(System.IAsyncResult asyncResult, out int queueId) {
            object[] results = this.EndInvoke(asyncResult);
            queueId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void queueFindAsync(string sessionId, string queueName) {
            this.queueFindAsync(sessionId, queueName, null);
        }
        
        /// <remarks/>
        public void queueFindAsync(string sessionId, string queueName, object userState) {
            if ((this.queueFindOperationCompleted == null)) {
                this.queueFindOperationCompleted = new System.Threading.SendOrPostCallback(this.OnqueueFindOperationCompleted);
            }
            this.InvokeAsync("queueFind", new object[] {
                        sessionId,
                        queueName}, this.queueFindOperationCompleted, userState);
        }
        
        private void OnqueueFindOperationCompleted(object arg) {
            if ((this.queueFindCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.queueFindCompleted(this, new queueFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int queueList(string sessionId, string toolId, out string[] queues) {
            object[] results = this.Invoke("queueList", new object[] {
                        sessionId,
                        toolId});
            queues = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginqueueList(string sessionId, string toolId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("queueList", new object[] {
                        sessionId,
                        toolId}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndqueueList(System.IAsyncResult asyncResult, out string[] queues) {
            object[] results = this.EndInvoke(asyncResult);
            queues = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void queueListAsync(string sessionId, string toolId) {
            this.queueListAsync(sessionId, toolId, null);
        }
        
        /// <remarks/>
        public void queueListAsync(string sessionId, string toolId, object userState) {
            if ((this.queueListOperationCompleted == null)) {
                this.queueListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnqueueListOperationCompleted);
            }
            this.InvokeAsync("queueList", new object[] {
                        sessionId,
                        toolId}, this.queueListOperationCompleted, userState);
        }
        
        private void OnqueueListOperationCompleted(object arg) {
            if ((this.queueListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.queueListCompleted(this, new queueListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public QueueInfoStruct queueInfo(string sessionId, int queueId, string queueName) {
            object[] results = this.Invoke("queueInfo", new object[] {
                        sessionId,
                        queueId,
                        queueName});
            return ((QueueInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginqueueInfo(string sessionId, int queueId, string queueName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("queueInfo", new object[] {
                        sessionId,
                        queueId,
                        queueName}, callback, asyncState);
        }
        
        /// <remarks/>
        public QueueInfoStruct EndqueueInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((QueueInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public void queueInfoAsync(string sessionId, int queueId, string queueName) {
            this.queueInfoAsync(sessionId, queueId, queueName, null);
        }
        
        /// <remarks/>
        public void queueInfoAsync(string sessionId, int queueId, string queueName, object userState) {
            if ((this.queueInfoOperationCompleted == null)) {
                this.queueInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnqueueInfoOperationCompleted);
            }
            this.InvokeAsync("queueInfo", new object[] {
                        sessionId,
                        queueId,
                        queueName}, this.queueInfoOperationCompleted, userState);
        }
        
        private void OnqueueInfoOperationCompleted(object arg) {
            if ((this.queueInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.queueInfoCompleted(this, new queueInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public NVParameter[] queueInfo2(string sessionId, int queueId, string queueName) {
            object[] results = this.Invoke("queueInfo2", new object[] {
                        sessionId,
                        queueId,
                        queueName});
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginqueueInfo2(string sessionId, int queueId, string queueName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("queueInfo2", new object[] {
                        sessionId,
                        queueId,
                        queueName}, callback, asyncState);
        }
        
        /// <remarks/>
        public NVParameter[] EndqueueInfo2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public void queueInfo2Async(string sessionId, int queueId, string queueName) {
            this.queueInfo2Async(sessionId, queueId, queueName, null);
        }
        
        /// <remarks/>
        public void queueInfo2Async(string sessionId, int queueId, string queueName, object userState) {
            if ((this.queueInfo2OperationCompleted == null)) {
                this.queueInfo2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnqueueInfo2OperationCompleted);
            }
            this.InvokeAsync("queueInfo2", new object[] {
                        sessionId,
                        queueId,
                        queueName}, this.queueInfo2OperationCompleted, userState);
        }
        
        private void OnqueueInfo2OperationCompleted(object arg) {
            if ((this.queueInfo2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.queueInfo2Completed(this, new queueInfo2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int toolFind(string sessionId, string toolKey, out int toolId) {
            object[] results = this.Invoke("toolFind", new object[] {
                        sessionId,
                        toolKey});
            toolId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegintoolFind(string sessionId, string toolKey, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("toolFind", new object[] {
                        sessionId,
                        toolKey}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndtoolFind(System.IAsyncResult asyncResult, out int toolId) {
            object[] results = this.EndInvoke(asyncResult);
            toolId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void toolFindAsync(string sessionId, string toolKey) {
            this.toolFindAsync(sessionId, toolKey, null);
        }
        
        /// <remarks/>
        public void toolFindAsync(string sessionId, string toolKey, object userState) {
            if ((this.toolFindOperationCompleted == null)) {
                this.toolFindOperationCompleted = new System.Threading.SendOrPostCallback(this.OntoolFindOperationCompleted);
            }
            this.InvokeAsync("toolFind", new object[] {
                        sessionId,
                        toolKey}, this.toolFindOperationCompleted, userState);
        }
        
        private void OntoolFindOperationCompleted(object arg) {
            if ((this.toolFindCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.toolFindCompleted(this, new toolFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int toolList(string sessionId, string pattern, out string[] tools) {
            object[] results = this.Invoke("toolList", new object[] {
                        sessionId,
                        pattern});
            tools = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegintoolList(string sessionId, string pattern, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("toolList", new object[] {
                        sessionId,
                        pattern}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EndtoolList(System.IAsyncResult asyncResult, out string[] tools) {
            object[] results = this.EndInvoke(asyncResult);
            tools = ((string[])(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void toolListAsync(string sessionId, string pattern) {
            this.toolListAsync(sessionId, pattern, null);
        }
        
        /// <remarks/>
        public void toolListAsync(string sessionId, string pattern, object userState) {
            if ((this.toolListOperationCompleted == null)) {
                this.toolListOperationCompleted = new System.Threading.SendOrPostCallback(this.OntoolListOperationCompleted);
            }
            this.InvokeAsync("toolList", new object[] {
                        sessionId,
                        pattern}, this.toolListOperationCompleted, userState);
        }
        
        private void OntoolListOperationCompleted(object arg) {
            if ((this.toolListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.toolListCompleted(this, new toolListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public ToolInfoStruct toolInfo(string sessionId, int toolId, string toolKey) {
            object[] results = this.Invoke("toolInfo", new object[] {
                        sessionId,
                        toolId,
                        toolKey});
            return ((ToolInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegintoolInfo(string sessionId, int toolId, string toolKey, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("toolInfo", new object[] {
                        sessionId,
                        toolId,
                        toolKey}, callback, asyncState);
        }
        
        /// <remarks/>
        public ToolInfoStruct EndtoolInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ToolInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public void toolInfoAsync(string sessionId, int toolId, string toolKey) {
            this.toolInfoAsync(sessionId, toolId, toolKey, null);
        }
        
        /// <remarks/>
        public void toolInfoAsync(string sessionId, int toolId, string toolKey, object userState) {
            if ((this.toolInfoOperationCompleted == null)) {
                this.toolInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OntoolInfoOperationCompleted);
            }
            this.InvokeAsync("toolInfo", new object[] {
                        sessionId,
                        toolId,
                        toolKey}, this.toolInfoOperationCompleted, userState);
        }
        
        private void OntoolInfoOperationCompleted(object arg) {
            if ((this.toolInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.toolInfoCompleted(this, new toolInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public NVParameter[] toolInfo2(string sessionId, int toolId, string toolKey) {
            object[] results = this.Invoke("toolInfo2", new object[] {
                        sessionId,
                        toolId,
                        toolKey});
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BegintoolInfo2(string sessionId, int toolId, string toolKey, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("toolInfo2", new object[] {
                        sessionId,
                        toolId,
                        toolKey}, callback, asyncState);
        }
        
        /// <remarks/>
        public NVParameter[] EndtoolInfo2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public void toolInfo2Async(string sessionId, int toolId, string toolKey) {
            this.toolInfo2Async(sessionId, toolId, toolKey, null);
        }
        
        /// <remarks/>
        public void toolInfo2Async(string sessionId, int toolId, string toolKey, object userState) {
            if ((this.toolInfo2OperationCompleted == null)) {
                this.toolInfo2OperationCompleted = new System.Threading.SendOrPostCallback(this.OntoolInfo2OperationCompleted);
            }
            this.InvokeAsync("toolInfo2", new object[] {
                        sessionId,
                        toolId,
                        toolKey}, this.toolInfo2OperationCompleted, userState);
        }
        
        private void OntoolInfo2OperationCompleted(object arg) {
            if ((this.toolInfo2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.toolInfo2Completed(this, new toolInfo2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public int userFind(string sessionId, string username, out int userId) {
            object[] results = this.Invoke("userFind", new object[] {
                        sessionId,
                        username});
            userId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginuserFind(string sessionId, string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("userFind", new object[] {
                        sessionId,
                        username}, callback, asyncState);
        }
        
        /// <remarks/>
        public int EnduserFind(System.IAsyncResult asyncResult, out int userId) {
            object[] results = this.EndInvoke(asyncResult);
            userId = ((int)(results[1]));
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void userFindAsync(string sessionId, string username) {
            this.userFindAsync(sessionId, username, null);
        }
        
        /// <remarks/>
        public void userFindAsync(string sessionId, string username, object userState) {
            if ((this.userFindOperationCompleted == null)) {
                this.userFindOperationCompleted = new System.Threading.SendOrPostCallback(this.OnuserFindOperationCompleted);
            }
            this.InvokeAsync("userFind", new object[] {
                        sessionId,
                        username}, this.userFindOperationCompleted, userState);
        }
        
        private void OnuserFindOperationCompleted(object arg) {
            if ((this.userFindCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.userFindCompleted(this, new userFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public UserInfoStruct userInfo(string sessionId, int userId) {
            object[] results = this.Invoke("userInfo", new object[] {
                        sessionId,
                        userId});
            return ((UserInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginuserInfo(string sessionId, int userId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("userInfo", new object[] {
                        sessionId,
                        userId}, callback, asyncState);
        }
        
        /// <remarks/>
        public UserInfoStruct EnduserInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UserInfoStruct)(results[0]));
        }
        
        /// <remarks/>
        public void userInfoAsync(string sessionId, int userId) {
            this.userInfoAsync(sessionId, userId, null);
        }
        
        /// <remarks/>
        public void userInfoAsync(string sessionId, int userId, object userState) {
            if ((this.userInfoOperationCompleted == null)) {
                this.userInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnuserInfoOperationCompleted);
            }
            this.InvokeAsync("userInfo", new object[] {
                        sessionId,
                        userId}, this.userInfoOperationCompleted, userState);
        }
        
        private void OnuserInfoOperationCompleted(object arg) {
            if ((this.userInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.userInfoCompleted(this, new userInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://api1.delise.com", ResponseNamespace="http://api1.delise.com")]
        [return: System.Xml.Serialization.SoapElementAttribute("results")]
        public NVParameter[] userInfo2(string sessionId, int userId) {
            object[] results = this.Invoke("userInfo2", new object[] {
                        sessionId,
                        userId});
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginuserInfo2(string sessionId, int userId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("userInfo2", new object[] {
                        sessionId,
                        userId}, callback, asyncState);
        }
        
        /// <remarks/>
        public NVParameter[] EnduserInfo2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((NVParameter[])(results[0]));
        }
        
        /// <remarks/>
        public void userInfo2Async(string sessionId, int userId) {
            this.userInfo2Async(sessionId, userId, null);
        }
        
        /// <remarks/>
        public void userInfo2Async(string sessionId, int userId, object userState) {
            if ((this.userInfo2OperationCompleted == null)) {
                this.userInfo2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnuserInfo2OperationCompleted);
            }
            this.InvokeAsync("userInfo2", new object[] {
                        sessionId,
                        userId}, this.userInfo2OperationCompleted, userState);
        }
        
        private void OnuserInfo2OperationCompleted(object arg) {
            if ((this.userInfo2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.userInfo2Completed(this, new userInfo2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
