namespace Welvoro.CoolSimRSFLib.NewCoolSimService {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="CoolSimBinding", Namespace="http://rsf-service.example/soap/CoolSim")]
    public class CoolSim : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private System.Threading.SendOrPostCallback authenticationProcessOperationCompleted;
        
        private System.Threading.SendOrPostCallback authenticationProcess_NewOperationCompleted;
        
        private System.Threading.SendOrPostCallback createProjectOperationCompleted;
        
        private System.Threading.SendOrPostCallback createProject_CS_4_5_AboveOperationCompleted;
        
        private System.Threading.SendOrPostCallback createProject_PostOperationCompleted;

        private System.Threading.SendOrPostCallback createEnergyProjectOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobStatusOperationCompleted;
        
        private System.Threading.SendOrPostCallback jobStatus_PostOperationCompleted;
        
        private System.Threading.SendOrPostCallback downloadFileOperationCompleted;
        
        private System.Threading.SendOrPostCallback downloadFile_PostOperationCompleted;
        
        private System.Threading.SendOrPostCallback isUserSubscriberOperationCompleted;
        
        private System.Threading.SendOrPostCallback bindRunningJobGridOperationCompleted;
        
        private System.Threading.SendOrPostCallback bindRunningJobGrid_CS_4_5_AboveOperationCompleted;
        
        private System.Threading.SendOrPostCallback userAllowJobStatusOperationCompleted;

        private System.Threading.SendOrPostCallback killProjectCSClientOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
        public string Url {
            get {
                return base.Url;
            }
            set {
                if ((((IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }
        
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public event authenticationProcessCompletedEventHandler authenticationProcessCompleted;
        
        public event authenticationProcess_NewCompletedEventHandler authenticationProcess_NewCompleted;
        
        public event createProjectCompletedEventHandler createProjectCompleted;
        
        public event createProject_CS_4_5_AboveCompletedEventHandler createProject_CS_4_5_AboveCompleted;
        
        public event createProject_PostCompletedEventHandler createProject_PostCompleted;
        
        public event createEnergyProjectCompletedEventHandler createEnergyProjectCompleted;
        
        public event jobStatusCompletedEventHandler jobStatusCompleted;
        
        public event jobStatus_PostCompletedEventHandler jobStatus_PostCompleted;
        
        public event downloadFileCompletedEventHandler downloadFileCompleted;
        
        public event downloadFile_PostCompletedEventHandler downloadFile_PostCompleted;
        
        public event isUserSubscriberCompletedEventHandler isUserSubscriberCompleted;

        public event bindRunningJobGridCompletedEventHandler bindRunningJobGridCompleted;
        
        public event bindRunningJobGrid_CS_4_5_AboveCompletedEventHandler bindRunningJobGrid_CS_4_5_AboveCompleted;
        
        public event userAllowJobStatusCompletedEventHandler userAllowJobStatusCompleted;

        public event killProjectCSClientCompletedEventHandler killProjectCSClientCompleted;
        
        public CoolSim() {
            this.Url = global::Welvoro.CoolSimRSFLib.Properties.Settings.Default.Welvoro_CoolSimRSFLib_NewCoolSimService_CoolSim;
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/authenticationProcess", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string authenticationProcess(string uname, string pass) {
            object[] results = this.Invoke("authenticationProcess", new object[] {
                        uname,
                        pass});
            return ((string)(results[0]));
        }
        
        public void authenticationProcessAsync(string uname, string pass) {
            this.authenticationProcessAsync(uname, pass, null);
        }
        
        public void authenticationProcessAsync(string uname, string pass, object userState) {
            if ((this.authenticationProcessOperationCompleted == null)) {
                this.authenticationProcessOperationCompleted = new System.Threading.SendOrPostCallback(this.OnauthenticationProcessOperationCompleted);
            }
            this.InvokeAsync("authenticationProcess", new object[] {
                        uname,
                        pass}, this.authenticationProcessOperationCompleted, userState);
        }
        
        private void OnauthenticationProcessOperationCompleted(object arg) {
            if ((this.authenticationProcessCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.authenticationProcessCompleted(this, new authenticationProcessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/authenticationProcess_New", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string authenticationProcess_New(string uname, string pass, string isnew) {
            object[] results = this.Invoke("authenticationProcess_New", new object[] {
                        uname,
                        pass,
                        isnew});
            return ((string)(results[0]));
        }
        
        public void authenticationProcess_NewAsync(string uname, string pass, string isnew) {
            this.authenticationProcess_NewAsync(uname, pass, isnew, null);
        }
        
        public void authenticationProcess_NewAsync(string uname, string pass, string isnew, object userState) {
            if ((this.authenticationProcess_NewOperationCompleted == null)) {
                this.authenticationProcess_NewOperationCompleted = new System.Threading.SendOrPostCallback(this.OnauthenticationProcess_NewOperationCompleted);
            }
            this.InvokeAsync("authenticationProcess_New", new object[] {
                        uname,
                        pass,
                        isnew}, this.authenticationProcess_NewOperationCompleted, userState);
        }
        
        private void OnauthenticationProcess_NewOperationCompleted(object arg) {
            if ((this.authenticationProcess_NewCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.authenticationProcess_NewCompleted(this, new authenticationProcess_NewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/createProject", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string createProject(string uname, string project, string project_GUId) {
            object[] results = this.Invoke("createProject", new object[] {
                        uname,
                        project,
                        project_GUId});
            return ((string)(results[0]));
        }
        
        public void createProjectAsync(string uname, string project, string project_GUId) {
            this.createProjectAsync(uname, project, project_GUId, null);
        }
        
        public void createProjectAsync(string uname, string project, string project_GUId, object userState) {
            if ((this.createProjectOperationCompleted == null)) {
                this.createProjectOperationCompleted = new System.Threading.SendOrPostCallback(this.OncreateProjectOperationCompleted);
            }
            this.InvokeAsync("createProject", new object[] {
                        uname,
                        project,
                        project_GUId}, this.createProjectOperationCompleted, userState);
        }
        
        private void OncreateProjectOperationCompleted(object arg) {
            if ((this.createProjectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.createProjectCompleted(this, new createProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/createProject_CS_4_5_Above", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string createProject_CS_4_5_Above(string uname, string project, string project_GUId) {
            object[] results = this.Invoke("createProject_CS_4_5_Above", new object[] {
                        uname,
                        project,
                        project_GUId});
            return ((string)(results[0]));
        }
        
        public void createProject_CS_4_5_AboveAsync(string uname, string project, string project_GUId) {
            this.createProject_CS_4_5_AboveAsync(uname, project, project_GUId, null);
        }
        
        public void createProject_CS_4_5_AboveAsync(string uname, string project, string project_GUId, object userState) {
            if ((this.createProject_CS_4_5_AboveOperationCompleted == null)) {
                this.createProject_CS_4_5_AboveOperationCompleted = new System.Threading.SendOrPostCallback(this.OncreateProject_CS_4_5_AboveOperationCompleted);
            }
            this.InvokeAsync("createProject_CS_4_5_Above", new object[] {
                        uname,
                        project,
                        project_GUId}, this.createProject_CS_4_5_AboveOperationCompleted, userState);
        }
        
        private void OncreateProject_CS_4_5_AboveOperationCompleted(object arg) {
            if ((this.createProject_CS_4_5_AboveCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.createProject_CS_4_5_AboveCompleted(this, new createProject_CS_4_5_AboveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/createProject_Post", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string createProject_Post(string uname, string project, string project_GUId) {
            object[] results = this.Invoke("createProject_Post", new object[] {
                        uname,
                        project,
                        project_GUId});
            return ((string)(results[0]));
        }
        
        public void createProject_PostAsync(string uname, string project, string project_GUId) {
            this.createProject_PostAsync(uname, project, project_GUId, null);
        }
        
        public void createProject_PostAsync(string uname, string project, string project_GUId, object userState) {
            if ((this.createProject_PostOperationCompleted == null)) {
                this.createProject_PostOperationCompleted = new System.Threading.SendOrPostCallback(this.OncreateProject_PostOperationCompleted);
            }
            this.InvokeAsync("createProject_Post", new object[] {
                        uname,
                        project,
                        project_GUId}, this.createProject_PostOperationCompleted, userState);
        }
        
        private void OncreateProject_PostOperationCompleted(object arg) {
            if ((this.createProject_PostCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.createProject_PostCompleted(this, new createProject_PostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/createEnergyProject", RequestNamespace = "http://rsf-service.example/RSFInterface.php", ResponseNamespace = "http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string createEnergyProject(string uname, string project, string project_GUId)
        {
            object[] results = this.Invoke("createEnergyProject", new object[] {
                        uname,
                        project,
                        project_GUId});
            return ((string)(results[0]));
        }

        public void createEnergyProjectAsync(string uname, string project, string project_GUId)
        {
            this.createEnergyProjectAsync(uname, project, project_GUId, null);
        }

        public void createEnergyProjectAsync(string uname, string project, string project_GUId, object userState)
        {
            if ((this.createEnergyProjectOperationCompleted == null))
            {
                this.createEnergyProjectOperationCompleted = new System.Threading.SendOrPostCallback(this.OncreateEnergyProjectOperationCompleted);
            }
            this.InvokeAsync("createEnergyProject", new object[] {
                        uname,
                        project,
                        project_GUId}, this.createEnergyProjectOperationCompleted, userState);
        }

        private void OncreateEnergyProjectOperationCompleted(object arg)
        {
            if ((this.createEnergyProjectCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.createEnergyProjectCompleted(this, new createEnergyProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/jobStatus", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string jobStatus(string uname, string project_GUId, string statusFile) {
            object[] results = this.Invoke("jobStatus", new object[] {
                        uname,
                        project_GUId,
                        statusFile});
            return ((string)(results[0]));
        }
        
        public void jobStatusAsync(string uname, string project_GUId, string statusFile) {
            this.jobStatusAsync(uname, project_GUId, statusFile, null);
        }
        
        public void jobStatusAsync(string uname, string project_GUId, string statusFile, object userState) {
            if ((this.jobStatusOperationCompleted == null)) {
                this.jobStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobStatusOperationCompleted);
            }
            this.InvokeAsync("jobStatus", new object[] {
                        uname,
                        project_GUId,
                        statusFile}, this.jobStatusOperationCompleted, userState);
        }
        
        private void OnjobStatusOperationCompleted(object arg) {
            if ((this.jobStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobStatusCompleted(this, new jobStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/jobStatus_Post", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string jobStatus_Post(string uname, string project_GUId, string statusFile) {
            object[] results = this.Invoke("jobStatus_Post", new object[] {
                        uname,
                        project_GUId,
                        statusFile});
            return ((string)(results[0]));
        }
        
        public void jobStatus_PostAsync(string uname, string project_GUId, string statusFile) {
            this.jobStatus_PostAsync(uname, project_GUId, statusFile, null);
        }
        
        public void jobStatus_PostAsync(string uname, string project_GUId, string statusFile, object userState) {
            if ((this.jobStatus_PostOperationCompleted == null)) {
                this.jobStatus_PostOperationCompleted = new System.Threading.SendOrPostCallback(this.OnjobStatus_PostOperationCompleted);
            }
            this.InvokeAsync("jobStatus_Post", new object[] {
                        uname,
                        project_GUId,
                        statusFile}, this.jobStatus_PostOperationCompleted, userState);
        }
        
        private void OnjobStatus_PostOperationCompleted(object arg) {
            if ((this.jobStatus_PostCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.jobStatus_PostCompleted(this, new jobStatus_PostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/downloadFile", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string downloadFile(string uname, string project_GUId, string filename) {
            object[] results = this.Invoke("downloadFile", new object[] {
                        uname,
                        project_GUId,
                        filename});
            return ((string)(results[0]));
        }
        
        public void downloadFileAsync(string uname, string project_GUId, string filename) {
            this.downloadFileAsync(uname, project_GUId, filename, null);
        }
        
        public void downloadFileAsync(string uname, string project_GUId, string filename, object userState) {
            if ((this.downloadFileOperationCompleted == null)) {
                this.downloadFileOperationCompleted = new System.Threading.SendOrPostCallback(this.OndownloadFileOperationCompleted);
            }
            this.InvokeAsync("downloadFile", new object[] {
                        uname,
                        project_GUId,
                        filename}, this.downloadFileOperationCompleted, userState);
        }
        
        private void OndownloadFileOperationCompleted(object arg) {
            if ((this.downloadFileCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.downloadFileCompleted(this, new downloadFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/downloadFile_Post", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string downloadFile_Post(string uname, string project_GUId, string filename) {
            object[] results = this.Invoke("downloadFile_Post", new object[] {
                        uname,
                        project_GUId,
                        filename});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-energy.example/RSFInterface.php / downloadFile_Energy", RequestNamespace = "http://rsf-energy.example/RSFInterface.php", ResponseNamespace = "http://rsf-energy.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string downloadFile_Energy(string uname, string project_GUId, string filename)
        {
            object[] results = this.Invoke("downloadFile_Energy", new object[] {
                        uname,
                        project_GUId,
                        filename});
            return ((string)(results[0]));
        }

        public void downloadFile_PostAsync(string uname, string project_GUId, string filename) {
            this.downloadFile_PostAsync(uname, project_GUId, filename, null);
        }
        
        public void downloadFile_PostAsync(string uname, string project_GUId, string filename, object userState) {
            if ((this.downloadFile_PostOperationCompleted == null)) {
                this.downloadFile_PostOperationCompleted = new System.Threading.SendOrPostCallback(this.OndownloadFile_PostOperationCompleted);
            }
            this.InvokeAsync("downloadFile_Post", new object[] {
                        uname,
                        project_GUId,
                        filename}, this.downloadFile_PostOperationCompleted, userState);
        }
        
        private void OndownloadFile_PostOperationCompleted(object arg) {
            if ((this.downloadFile_PostCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.downloadFile_PostCompleted(this, new downloadFile_PostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/isUserSubscriber", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string isUserSubscriber(string uname) {
            object[] results = this.Invoke("isUserSubscriber", new object[] {
                        uname});
            return ((string)(results[0]));
        }
        
        public void isUserSubscriberAsync(string uname) {
            this.isUserSubscriberAsync(uname, null);
        }
        
        public void isUserSubscriberAsync(string uname, object userState) {
            if ((this.isUserSubscriberOperationCompleted == null)) {
                this.isUserSubscriberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnisUserSubscriberOperationCompleted);
            }
            this.InvokeAsync("isUserSubscriber", new object[] {
                        uname}, this.isUserSubscriberOperationCompleted, userState);
        }
        
        private void OnisUserSubscriberOperationCompleted(object arg) {
            if ((this.isUserSubscriberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.isUserSubscriberCompleted(this, new isUserSubscriberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/bindRunningJobGrid", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bindRunningJobGrid(string uname) {
            object[] results = this.Invoke("bindRunningJobGrid", new object[] {
                        uname});
            return ((string)(results[0]));
        }
        
        public void bindRunningJobGridAsync(string uname) {
            this.bindRunningJobGridAsync(uname, null);
        }
        
        public void bindRunningJobGridAsync(string uname, object userState) {
            if ((this.bindRunningJobGridOperationCompleted == null)) {
                this.bindRunningJobGridOperationCompleted = new System.Threading.SendOrPostCallback(this.OnbindRunningJobGridOperationCompleted);
            }
            this.InvokeAsync("bindRunningJobGrid", new object[] {
                        uname}, this.bindRunningJobGridOperationCompleted, userState);
        }
        
        private void OnbindRunningJobGridOperationCompleted(object arg) {
            if ((this.bindRunningJobGridCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.bindRunningJobGridCompleted(this, new bindRunningJobGridCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/bindRunningJobGrid_CS_4_5_Above", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bindRunningJobGrid_CS_4_5_Above(string uname) {
            object[] results = this.Invoke("bindRunningJobGrid_CS_4_5_Above", new object[] {
                        uname});
            return ((string)(results[0]));
        }
        
        public void bindRunningJobGrid_CS_4_5_AboveAsync(string uname) {
            this.bindRunningJobGrid_CS_4_5_AboveAsync(uname, null);
        }
        
        public void bindRunningJobGrid_CS_4_5_AboveAsync(string uname, object userState) {
            if ((this.bindRunningJobGrid_CS_4_5_AboveOperationCompleted == null)) {
                this.bindRunningJobGrid_CS_4_5_AboveOperationCompleted = new System.Threading.SendOrPostCallback(this.OnbindRunningJobGrid_CS_4_5_AboveOperationCompleted);
            }
            this.InvokeAsync("bindRunningJobGrid_CS_4_5_Above", new object[] {
                        uname}, this.bindRunningJobGrid_CS_4_5_AboveOperationCompleted, userState);
        }
        
        private void OnbindRunningJobGrid_CS_4_5_AboveOperationCompleted(object arg) {
            if ((this.bindRunningJobGrid_CS_4_5_AboveCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.bindRunningJobGrid_CS_4_5_AboveCompleted(this, new bindRunningJobGrid_CS_4_5_AboveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/userAllowJobStatus", RequestNamespace="http://rsf-service.example/RSFInterface.php", ResponseNamespace="http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string userAllowJobStatus(string uname) {
            object[] results = this.Invoke("userAllowJobStatus", new object[] {
                        uname});
            return ((string)(results[0]));
        }
        
        public void userAllowJobStatusAsync(string uname) {
            this.userAllowJobStatusAsync(uname, null);
        }
        
        public void userAllowJobStatusAsync(string uname, object userState) {
            if ((this.userAllowJobStatusOperationCompleted == null)) {
                this.userAllowJobStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnuserAllowJobStatusOperationCompleted);
            }
            this.InvokeAsync("userAllowJobStatus", new object[] {
                        uname}, this.userAllowJobStatusOperationCompleted, userState);
        }
        
        private void OnuserAllowJobStatusOperationCompleted(object arg) {
            if ((this.userAllowJobStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.userAllowJobStatusCompleted(this, new userAllowJobStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [System.Web.Services.Protocols.SoapRpcMethodAttribute("https://rsf-service.example/RSFInterface.php/killProjectCSClient", RequestNamespace = "http://rsf-service.example/RSFInterface.php", ResponseNamespace = "http://rsf-service.example/RSFInterface.php")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string killProjectCSClient(string uname, string project_GUId)
        {
            object[] results = this.Invoke("killProjectCSClient", new object[] {
                        uname,
                        project_GUId});
            return ((string)(results[0]));
        }

        public void killProjectCSClientAsync(string uname, string project_GUId)
        {
            this.killProjectCSClientAsync(uname, project_GUId, null);
        }

        public void killProjectCSClientAsync(string uname, string project_GUId, object userState)
        {
            if ((this.killProjectCSClientOperationCompleted == null))
            {
                this.killProjectCSClientOperationCompleted = new System.Threading.SendOrPostCallback(this.OnkillProjectCSClientOperationCompleted);
            }
            this.InvokeAsync("killProjectCSClient", new object[] {
                        uname,
                        project_GUId}, this.killProjectCSClientOperationCompleted, userState);
        }

        private void OnkillProjectCSClientOperationCompleted(object arg)
        {
            if ((this.killProjectCSClientCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.killProjectCSClientCompleted(this, new killProjectCSClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
        
        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) 
                        || (url == string.Empty))) {
                return false;
            }
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) 
                        && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class createEnergyProjectCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal createEnergyProjectCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void authenticationProcessCompletedEventHandler(object sender, authenticationProcessCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class authenticationProcessCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal authenticationProcessCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void authenticationProcess_NewCompletedEventHandler(object sender, authenticationProcess_NewCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class authenticationProcess_NewCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal authenticationProcess_NewCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void createProjectCompletedEventHandler(object sender, createProjectCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class createProjectCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal createProjectCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void createProject_CS_4_5_AboveCompletedEventHandler(object sender, createProject_CS_4_5_AboveCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class createProject_CS_4_5_AboveCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal createProject_CS_4_5_AboveCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void createProject_PostCompletedEventHandler(object sender, createProject_PostCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class createProject_PostCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal createProject_PostCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void createEnergyProjectCompletedEventHandler(object sender, createEnergyProjectCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void jobStatusCompletedEventHandler(object sender, jobStatusCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class jobStatusCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal jobStatusCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void jobStatus_PostCompletedEventHandler(object sender, jobStatus_PostCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class jobStatus_PostCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal jobStatus_PostCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void downloadFileCompletedEventHandler(object sender, downloadFileCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class downloadFileCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal downloadFileCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void downloadFile_PostCompletedEventHandler(object sender, downloadFile_PostCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class downloadFile_PostCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal downloadFile_PostCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void isUserSubscriberCompletedEventHandler(object sender, isUserSubscriberCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class isUserSubscriberCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal isUserSubscriberCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void bindRunningJobGridCompletedEventHandler(object sender, bindRunningJobGridCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class bindRunningJobGridCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal bindRunningJobGridCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void bindRunningJobGrid_CS_4_5_AboveCompletedEventHandler(object sender, bindRunningJobGrid_CS_4_5_AboveCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class bindRunningJobGrid_CS_4_5_AboveCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal bindRunningJobGrid_CS_4_5_AboveCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void userAllowJobStatusCompletedEventHandler(object sender, userAllowJobStatusCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class userAllowJobStatusCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal userAllowJobStatusCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    public delegate void killProjectCSClientCompletedEventHandler(object sender, killProjectCSClientCompletedEventArgs e);
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class killProjectCSClientCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal killProjectCSClientCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
}
