/*
 * Client-side SOAP calls to a remote autoloader service: fetching file chunks, chunk counts and
 * file lists, reporting machine and download details, and reading configurators, manifests,
 * application names, an authentication ticket and a liveness flag. Operations appear in up to four
 * shapes that pass the same ordered object array to the base protocol: a blocking Invoke call, a
 * Begin/End pair, and an event-based Async form whose cached callback raises a Completed event.
 * Replies come back as an object array in which index 0 holds the return value and later indexes
 * hold ref or out values in declaration order. Most calls send and receive the
 * ZALDETIASoapHeaderValue header; the two file-list calls and IsAlive do not.
 */
namespace ZALDETIA.RemoteDataAccess.sAutoloader {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Completion callback for the event-based GetFileChunkNCompress3 call. It turns the base
        /// protocol's InvokeCompletedEventArgs into the typed event arguments and raises
        /// GetFileChunkNCompress3Completed.
        /// </summary>
        private void OnGetFileChunkNCompress3OperationCompleted(object arg) {
            // When no handler is attached the completion is discarded, Error included, so a
            // failure in a call started this way is reported nowhere.
            if ((this.GetFileChunkNCompress3Completed != null)) {
                // The cast holds because InvokeAsync always passes InvokeCompletedEventArgs to the
                // SendOrPostCallback it was given.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The sender is this proxy instance, and UserState is the object passed to the
                // Async call, so one handler can tell concurrent requests apart.
                this.GetFileChunkNCompress3Completed(this, new GetFileChunkNCompress3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The header is read from the member named ZALDETIASoapHeaderValue before sending, and that
        /// member is replaced by the response header after a successful call. The name is looked up
        /// by reflection, so renaming the member breaks every call marked this way.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AutoloaderUpdaterGetFileChunkNCompress3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string AutoloaderUpdaterGetFileChunkNCompress3(string fileName, int index, ref int FileZipType) {
            // The name string must match this method's own name, because Invoke looks up the SOAP
            // metadata by method name. The array must list the arguments in parameter order, since
            // it is mapped to the request elements by position.
            object[] results = this.Invoke("AutoloaderUpdaterGetFileChunkNCompress3", new object[] {
                        fileName,
                        index,
                        FileZipType});
            // results[0] is the return value and results[1] the new FileZipType. Because this
            // assignment runs only after Invoke returns, an exception leaves the caller's variable
            // as it was. For example, passing FileZipType 0 and receiving {chunk, 2} leaves the
            // variable at 2.
            FileZipType = ((int)(results[1]));
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// FileZipType is passed by value here; the value the server returns is reachable only
        /// through the out parameter of EndAutoloaderUpdaterGetFileChunkNCompress3.
        /// </summary>
        public System.IAsyncResult BeginAutoloaderUpdaterGetFileChunkNCompress3(string fileName, int index, int FileZipType, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AutoloaderUpdaterGetFileChunkNCompress3", new object[] {
                        fileName,
                        index,
                        FileZipType}, callback, asyncState);
        }
        
        /// <summary>
        /// Takes the IAsyncResult from the matching Begin call. EndInvoke blocks until the request
        /// finishes and rethrows any failure, so exceptions surface here and not at Begin.
        /// </summary>
        public string EndAutoloaderUpdaterGetFileChunkNCompress3(System.IAsyncResult asyncResult, out int FileZipType) {
            object[] results = this.EndInvoke(asyncResult);
            // Same index layout as the blocking call: the chunk string at 0 and the returned
            // FileZipType at 1.
            FileZipType = ((int)(results[1]));
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Starts the event-based call with a null userState; the outcome arrives only through
        /// AutoloaderUpdaterGetFileChunkNCompress3Completed.
        /// </summary>
        public void AutoloaderUpdaterGetFileChunkNCompress3Async(string fileName, int index, int FileZipType) {
            this.AutoloaderUpdaterGetFileChunkNCompress3Async(fileName, index, FileZipType, null);
        }
        
        public void AutoloaderUpdaterGetFileChunkNCompress3Async(string fileName, int index, int FileZipType, object userState) {
            // The callback delegate is created on first use and kept in the field, so every later
            // Async call on this instance reuses the same delegate.
            if ((this.AutoloaderUpdaterGetFileChunkNCompress3OperationCompleted == null)) {
                this.AutoloaderUpdaterGetFileChunkNCompress3OperationCompleted = new System.Threading.SendOrPostCallback(this.OnAutoloaderUpdaterGetFileChunkNCompress3OperationCompleted);
            }
            // InvokeAsync returns at once. The callback later runs through the synchronization
            // context that was current when this method was called, so under a UI context the
            // Completed event fires on the UI thread.
            this.InvokeAsync("AutoloaderUpdaterGetFileChunkNCompress3", new object[] {
                        fileName,
                        index,
                        FileZipType}, this.AutoloaderUpdaterGetFileChunkNCompress3OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises AutoloaderUpdaterGetFileChunkNCompress3Completed. The returned FileZipType
        /// travels inside the Results array of the event arguments, because no ref variable exists
        /// in the Async form.
        /// </summary>
        private void OnAutoloaderUpdaterGetFileChunkNCompress3OperationCompleted(object arg) {
            if ((this.AutoloaderUpdaterGetFileChunkNCompress3Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AutoloaderUpdaterGetFileChunkNCompress3Completed(this, new AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Reports a machine for a user. The two Guids, the name and the info string are sent in
        /// that order, and the ReturnCodes value is the only output.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMachineInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes AddMachineInfo(System.Guid userID, System.Guid machineID, string machineName, string machineInfo) {
            // With no ref or out parameters, the reply array only needs index 0, which holds the
            // ReturnCodes value.
            object[] results = this.Invoke("AddMachineInfo", new object[] {
                        userID,
                        machineID,
                        machineName,
                        machineInfo});
            // The cast unboxes the enum value that the serializer produced from the reply.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The same four request values as AddMachineInfo; callback and asyncState are handed back
        /// on the IAsyncResult and are not sent to the server.
        /// </summary>
        public System.IAsyncResult BeginAddMachineInfo(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddMachineInfo", new object[] {
                        userID,
                        machineID,
                        machineName,
                        machineInfo}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns only the ReturnCodes value. Transport and SOAP faults from the request are
        /// thrown here.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndAddMachineInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Event-based form with a null userState; the result is raised on AddMachineInfoCompleted.
        /// </summary>
        public void AddMachineInfoAsync(System.Guid userID, System.Guid machineID, string machineName, string machineInfo) {
            this.AddMachineInfoAsync(userID, machineID, machineName, machineInfo, null);
        }
        
        public void AddMachineInfoAsync(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, object userState) {
            // The handler delegate is created once and then cached in
            // AddMachineInfoOperationCompleted.
            if ((this.AddMachineInfoOperationCompleted == null)) {
                this.AddMachineInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddMachineInfoOperationCompleted);
            }
            // The argument order matches the blocking call, so the server receives the same
            // request whichever form is used.
            this.InvokeAsync("AddMachineInfo", new object[] {
                        userID,
                        machineID,
                        machineName,
                        machineInfo}, this.AddMachineInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// The ReturnCodes value reaches subscribers through Results in
        /// AddMachineInfoCompletedEventArgs; with no subscriber it is discarded.
        /// </summary>
        private void OnAddMachineInfoOperationCompleted(object arg) {
            if ((this.AddMachineInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddMachineInfoCompleted(this, new AddMachineInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends the same request as AddMachineInfo with internalIPAddress added as a fifth
        /// element, under its own SOAP action, so the two remain separate server operations.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMachineInfo2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes AddMachineInfo2(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string internalIPAddress) {
            // internalIPAddress goes last; moving it would shift every later element away from the
            // parameter it is mapped to.
            object[] results = this.Invoke("AddMachineInfo2", new object[] {
                        userID,
                        machineID,
                        machineName,
                        machineInfo,
                        internalIPAddress});
            // The only output is the ReturnCodes value at index 0.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// callback runs when the request finishes; asyncState is available again as
        /// IAsyncResult.AsyncState.
        /// </summary>
        public System.IAsyncResult BeginAddMachineInfo2(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string internalIPAddress, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddMachineInfo2", new object[] {
                        userID,
                        machineID,
                        machineName,
                        machineInfo,
                        internalIPAddress}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows any failure from the request begun by BeginAddMachineInfo2.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndAddMachineInfo2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shorthand overload passing a null userState.
        /// </summary>
        public void AddMachineInfo2Async(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string internalIPAddress) {
            this.AddMachineInfo2Async(userID, machineID, machineName, machineInfo, internalIPAddress, null);
        }
        
        public void AddMachineInfo2Async(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string internalIPAddress, object userState) {
            if ((this.AddMachineInfo2OperationCompleted == null)) {
                this.AddMachineInfo2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddMachineInfo2OperationCompleted);
            }
            // Five request values in the same order as the blocking AddMachineInfo2 call.
            this.InvokeAsync("AddMachineInfo2", new object[] {
                        userID,
                        machineID,
                        machineName,
                        machineInfo,
                        internalIPAddress}, this.AddMachineInfo2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Converts the completion into AddMachineInfo2CompletedEventArgs and raises
        /// AddMachineInfo2Completed when a handler is attached.
        /// </summary>
        private void OnAddMachineInfo2OperationCompleted(object arg) {
            if ((this.AddMachineInfo2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddMachineInfo2Completed(this, new AddMachineInfo2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Reports download status for a machine. Parameter names such as AutoloaderErrorDetail and
        /// CacheRole also name the wrapped request elements, so renaming a parameter changes the
        /// XML the server receives.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddDownloadInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes AddDownloadInfo(System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion) {
            // Seven values in parameter order; avgTransferRate is a float and is sent as a
            // single-precision number.
            object[] results = this.Invoke("AddDownloadInfo", new object[] {
                        userID,
                        machineID,
                        autoloaderStatus,
                        avgTransferRate,
                        AutoloaderErrorDetail,
                        CacheRole,
                        UpgraderVersion});
            // The server's ReturnCodes value is the only result.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Same seven request values as AddDownloadInfo, followed by callback and asyncState, which
        /// stay on the client.
        /// </summary>
        public System.IAsyncResult BeginAddDownloadInfo(System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddDownloadInfo", new object[] {
                        userID,
                        machineID,
                        autoloaderStatus,
                        avgTransferRate,
                        AutoloaderErrorDetail,
                        CacheRole,
                        UpgraderVersion}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes BeginAddDownloadInfo; exceptions from the request are rethrown here.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndAddDownloadInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState; the outcome is reported through AddDownloadInfoCompleted.
        /// </summary>
        public void AddDownloadInfoAsync(System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion) {
            this.AddDownloadInfoAsync(userID, machineID, autoloaderStatus, avgTransferRate, AutoloaderErrorDetail, CacheRole, UpgraderVersion, null);
        }
        
        public void AddDownloadInfoAsync(System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion, object userState) {
            if ((this.AddDownloadInfoOperationCompleted == null)) {
                this.AddDownloadInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddDownloadInfoOperationCompleted);
            }
            // The argument order must stay aligned with the blocking call and the Begin form,
            // since all three target the same operation.
            this.InvokeAsync("AddDownloadInfo", new object[] {
                        userID,
                        machineID,
                        autoloaderStatus,
                        avgTransferRate,
                        AutoloaderErrorDetail,
                        CacheRole,
                        UpgraderVersion}, this.AddDownloadInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises AddDownloadInfoCompleted with the completion's Results, Error, Cancelled and
        /// UserState.
        /// </summary>
        private void OnAddDownloadInfoOperationCompleted(object arg) {
            if ((this.AddDownloadInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddDownloadInfoCompleted(this, new AddDownloadInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Asks for the chunk count of a file at a given version. The count comes back through the
        /// ref parameter, and the return value carries only the status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTotalFileChunk2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetTotalFileChunk2(ref int totalChunk, string filename, long version) {
            // A ref parameter travels both ways, so the caller's totalChunk is also sent as part
            // of the request, ahead of filename and version.
            object[] results = this.Invoke("GetTotalFileChunk2", new object[] {
                        totalChunk,
                        filename,
                        version});
            // results[1] replaces the caller's value. For example, a caller passing 0 whose reply
            // is {code, 12} ends with totalChunk 12. If Invoke throws, the old value stays.
            totalChunk = ((int)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// totalChunk is passed by value here; the server's count is available only from the out
        /// parameter of EndGetTotalFileChunk2.
        /// </summary>
        public System.IAsyncResult BeginGetTotalFileChunk2(int totalChunk, string filename, long version, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTotalFileChunk2", new object[] {
                        totalChunk,
                        filename,
                        version}, callback, asyncState);
        }
        
        /// <summary>
        /// The return code is at index 0 and the count at index 1, as in the blocking call.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetTotalFileChunk2(System.IAsyncResult asyncResult, out int totalChunk) {
            object[] results = this.EndInvoke(asyncResult);
            totalChunk = ((int)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Event-based form; the count is delivered inside Results of GetTotalFileChunk2Completed.
        /// </summary>
        public void GetTotalFileChunk2Async(int totalChunk, string filename, long version) {
            this.GetTotalFileChunk2Async(totalChunk, filename, version, null);
        }
        
        public void GetTotalFileChunk2Async(int totalChunk, string filename, long version, object userState) {
            if ((this.GetTotalFileChunk2OperationCompleted == null)) {
                // Created once and reused for all later GetTotalFileChunk2Async calls on this
                // instance.
                this.GetTotalFileChunk2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTotalFileChunk2OperationCompleted);
            }
            this.InvokeAsync("GetTotalFileChunk2", new object[] {
                        totalChunk,
                        filename,
                        version}, this.GetTotalFileChunk2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetTotalFileChunk2Completed when subscribed; otherwise the count and any error
        /// are discarded.
        /// </summary>
        private void OnGetTotalFileChunk2OperationCompleted(object arg) {
            if ((this.GetTotalFileChunk2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTotalFileChunk2Completed(this, new GetTotalFileChunk2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Fetches configurator data for a user into a string array through the ref parameter.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerConfigurators", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetServerConfigurators(ref string[] data, System.Guid UserID) {
            // data precedes UserID because it is the first parameter, and the caller's current
            // array is sent with the request.
            object[] results = this.Invoke("GetServerConfigurators", new object[] {
                        data,
                        UserID});
            // The ref variable is given the new array rather than filled in place, so other
            // references to the old array keep seeing the old contents.
            data = ((string[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// data is an input only here; the returned array comes from EndGetServerConfigurators.
        /// </summary>
        public System.IAsyncResult BeginGetServerConfigurators(string[] data, System.Guid UserID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetServerConfigurators", new object[] {
                        data,
                        UserID}, callback, asyncState);
        }
        
        /// <summary>
        /// Index 1 holds the returned array, index 0 the status code.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetServerConfigurators(System.IAsyncResult asyncResult, out string[] data) {
            object[] results = this.EndInvoke(asyncResult);
            data = ((string[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null userState overload; the result is raised on GetServerConfiguratorsCompleted.
        /// </summary>
        public void GetServerConfiguratorsAsync(string[] data, System.Guid UserID) {
            this.GetServerConfiguratorsAsync(data, UserID, null);
        }
        
        public void GetServerConfiguratorsAsync(string[] data, System.Guid UserID, object userState) {
            if ((this.GetServerConfiguratorsOperationCompleted == null)) {
                this.GetServerConfiguratorsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerConfiguratorsOperationCompleted);
            }
            // Same array order as the blocking call: data first, then UserID.
            this.InvokeAsync("GetServerConfigurators", new object[] {
                        data,
                        UserID}, this.GetServerConfiguratorsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServerConfiguratorsCompleted; the returned array is inside the event
        /// arguments' Results.
        /// </summary>
        private void OnGetServerConfiguratorsOperationCompleted(object arg) {
            if ((this.GetServerConfiguratorsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerConfiguratorsCompleted(this, new GetServerConfiguratorsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Counterpart of GetServerConfigurators keyed by a single configurator ID instead of a
        /// user ID; the output shape is the same string array.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerConfigurator", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetServerConfigurator(ref string[] data, System.Guid configuratorID) {
            // The caller's data array is sent along with configuratorID.
            object[] results = this.Invoke("GetServerConfigurator", new object[] {
                        data,
                        configuratorID});
            // Replaces the caller's reference with results[1] only after a call that does not
            // throw.
            data = ((string[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; data is passed by value and is not updated by this method.
        /// </summary>
        public System.IAsyncResult BeginGetServerConfigurator(string[] data, System.Guid configuratorID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetServerConfigurator", new object[] {
                        data,
                        configuratorID}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the array at index 1 into the out parameter after rethrowing any failure.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetServerConfigurator(System.IAsyncResult asyncResult, out string[] data) {
            object[] results = this.EndInvoke(asyncResult);
            data = ((string[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shorthand passing a null userState.
        /// </summary>
        public void GetServerConfiguratorAsync(string[] data, System.Guid configuratorID) {
            this.GetServerConfiguratorAsync(data, configuratorID, null);
        }
        
        public void GetServerConfiguratorAsync(string[] data, System.Guid configuratorID, object userState) {
            if ((this.GetServerConfiguratorOperationCompleted == null)) {
                this.GetServerConfiguratorOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerConfiguratorOperationCompleted);
            }
            // InvokeAsync returns at once; completion goes through the cached
            // GetServerConfiguratorOperationCompleted delegate.
            this.InvokeAsync("GetServerConfigurator", new object[] {
                        data,
                        configuratorID}, this.GetServerConfiguratorOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServerConfiguratorCompleted with the unpacked completion data.
        /// </summary>
        private void OnGetServerConfiguratorOperationCompleted(object arg) {
            if ((this.GetServerConfiguratorCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerConfiguratorCompleted(this, new GetServerConfiguratorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAuthenticationTicket", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetAuthenticationTicket(ref string ticket) {
            // The only request value is ticket itself; there is no user or machine ID. Any
            // identity comes from the ZALDETIASoapHeaderValue header.
            object[] results = this.Invoke("GetAuthenticationTicket", new object[] {
                        ticket});
            // ticket is overwritten with results[1] after success; on an exception the caller's
            // old ticket is left in place.
            ticket = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The current ticket is sent, but the new one is reachable only through
        /// EndGetAuthenticationTicket.
        /// </summary>
        public System.IAsyncResult BeginGetAuthenticationTicket(string ticket, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAuthenticationTicket", new object[] {
                        ticket}, callback, asyncState);
        }
        
        /// <summary>
        /// Index 1 carries the returned ticket; index 0 carries the status.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetAuthenticationTicket(System.IAsyncResult asyncResult, out string ticket) {
            object[] results = this.EndInvoke(asyncResult);
            ticket = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null userState overload of the event-based ticket request.
        /// </summary>
        public void GetAuthenticationTicketAsync(string ticket) {
            this.GetAuthenticationTicketAsync(ticket, null);
        }
        
        public void GetAuthenticationTicketAsync(string ticket, object userState) {
            if ((this.GetAuthenticationTicketOperationCompleted == null)) {
                this.GetAuthenticationTicketOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAuthenticationTicketOperationCompleted);
            }
            // One-element array: the ticket is the only request value.
            this.InvokeAsync("GetAuthenticationTicket", new object[] {
                        ticket}, this.GetAuthenticationTicketOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetAuthenticationTicketCompleted; the new ticket is inside Results.
        /// </summary>
        private void OnGetAuthenticationTicketOperationCompleted(object arg) {
            if ((this.GetAuthenticationTicketCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAuthenticationTicketCompleted(this, new GetAuthenticationTicketCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns an application list for a user as one string in the ref parameter
        /// xmlApplications.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerManifestForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetServerManifestForUser(ref string xmlApplications, System.Guid userID) {
            // xmlApplications is sent as a plain string; the serializer escapes any markup it
            // holds, so it travels as text inside the element.
            object[] results = this.Invoke("GetServerManifestForUser", new object[] {
                        xmlApplications,
                        userID});
            // The returned string replaces the caller's value only when Invoke returns normally.
            xmlApplications = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; the returned string is available from EndGetServerManifestForUser.
        /// </summary>
        public System.IAsyncResult BeginGetServerManifestForUser(string xmlApplications, System.Guid userID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetServerManifestForUser", new object[] {
                        xmlApplications,
                        userID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the status and writes the string from index 1 into the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetServerManifestForUser(System.IAsyncResult asyncResult, out string xmlApplications) {
            object[] results = this.EndInvoke(asyncResult);
            xmlApplications = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shorthand passing a null userState.
        /// </summary>
        public void GetServerManifestForUserAsync(string xmlApplications, System.Guid userID) {
            this.GetServerManifestForUserAsync(xmlApplications, userID, null);
        }
        
        public void GetServerManifestForUserAsync(string xmlApplications, System.Guid userID, object userState) {
            if ((this.GetServerManifestForUserOperationCompleted == null)) {
                this.GetServerManifestForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerManifestForUserOperationCompleted);
            }
            // xmlApplications goes first and userID second, matching the blocking call.
            this.InvokeAsync("GetServerManifestForUser", new object[] {
                        xmlApplications,
                        userID}, this.GetServerManifestForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServerManifestForUserCompleted when a handler is attached.
        /// </summary>
        private void OnGetServerManifestForUserOperationCompleted(object arg) {
            if ((this.GetServerManifestForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerManifestForUserCompleted(this, new GetServerManifestForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Looks up an application's name by its Guid and returns it through the ref string.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetApplicationName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetApplicationName(ref string applicationName, System.Guid applicationID) {
            // The caller's applicationName is sent along with applicationID, ahead of it in the
            // array.
            object[] results = this.Invoke("GetApplicationName", new object[] {
                        applicationName,
                        applicationID});
            // results[1] replaces applicationName after a call that does not throw.
            applicationName = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// applicationName is input only in this form; read the result from EndGetApplicationName.
        /// </summary>
        public System.IAsyncResult BeginGetApplicationName(string applicationName, System.Guid applicationID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetApplicationName", new object[] {
                        applicationName,
                        applicationID}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows request failures, then writes the name from index 1 into the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetApplicationName(System.IAsyncResult asyncResult, out string applicationName) {
            object[] results = this.EndInvoke(asyncResult);
            applicationName = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null userState overload; the name arrives through GetApplicationNameCompleted.
        /// </summary>
        public void GetApplicationNameAsync(string applicationName, System.Guid applicationID) {
            this.GetApplicationNameAsync(applicationName, applicationID, null);
        }
        
        public void GetApplicationNameAsync(string applicationName, System.Guid applicationID, object userState) {
            if ((this.GetApplicationNameOperationCompleted == null)) {
                this.GetApplicationNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetApplicationNameOperationCompleted);
            }
            // Starts the request without blocking, using the cached completion delegate.
            this.InvokeAsync("GetApplicationName", new object[] {
                        applicationName,
                        applicationID}, this.GetApplicationNameOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetApplicationNameCompleted with the completion's Results, Error, Cancelled and
        /// UserState.
        /// </summary>
        private void OnGetApplicationNameOperationCompleted(object arg) {
            if ((this.GetApplicationNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetApplicationNameCompleted(this, new GetApplicationNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// This method carries no SoapHeaderAttribute. No ZALDETIASoapHeaderValue header is sent,
        /// and any header in the response is not copied back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListOfAutoloaderFiles", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetListOfAutoloaderFiles(ref string[] autoloaderFiles) {
            // The only request element is the caller's current autoloaderFiles array.
            object[] results = this.Invoke("GetListOfAutoloaderFiles", new object[] {
                        autoloaderFiles});
            // The returned array replaces the caller's reference; the old array object is not
            // modified.
            autoloaderFiles = ((string[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; since it is also headerless, nothing is read from or written to
        /// ZALDETIASoapHeaderValue.
        /// </summary>
        public System.IAsyncResult BeginGetListOfAutoloaderFiles(string[] autoloaderFiles, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetListOfAutoloaderFiles", new object[] {
                        autoloaderFiles}, callback, asyncState);
        }
        
        /// <summary>
        /// Index 1 holds the file list and index 0 the status.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetListOfAutoloaderFiles(System.IAsyncResult asyncResult, out string[] autoloaderFiles) {
            object[] results = this.EndInvoke(asyncResult);
            autoloaderFiles = ((string[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shorthand passing a null userState.
        /// </summary>
        public void GetListOfAutoloaderFilesAsync(string[] autoloaderFiles) {
            this.GetListOfAutoloaderFilesAsync(autoloaderFiles, null);
        }
        
        public void GetListOfAutoloaderFilesAsync(string[] autoloaderFiles, object userState) {
            if ((this.GetListOfAutoloaderFilesOperationCompleted == null)) {
                this.GetListOfAutoloaderFilesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetListOfAutoloaderFilesOperationCompleted);
            }
            // One-element argument array, as in the blocking call.
            this.InvokeAsync("GetListOfAutoloaderFiles", new object[] {
                        autoloaderFiles}, this.GetListOfAutoloaderFilesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetListOfAutoloaderFilesCompleted; the list is inside Results.
        /// </summary>
        private void OnGetListOfAutoloaderFilesOperationCompleted(object arg) {
            if ((this.GetListOfAutoloaderFilesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetListOfAutoloaderFilesCompleted(this, new GetListOfAutoloaderFilesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Headerless like GetListOfAutoloaderFiles, but returns two parallel arrays through ref
        /// parameters: file names and versions.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListOfAutoloaderFilesWithVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions) {
            // Both arrays the caller holds are sent, AutoloaderFiles first and Versions second.
            object[] results = this.Invoke("GetListOfAutoloaderFilesWithVersions", new object[] {
                        AutoloaderFiles,
                        Versions});
            // Reply layout is {code, AutoloaderFiles, Versions}; this method does not compare the
            // lengths of the two returned arrays.
            AutoloaderFiles = ((string[])(results[1]));
            // Versions is assigned only after AutoloaderFiles, and both assignments happen only if
            // Invoke did not throw.
            Versions = ((string[])(results[2]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Both arrays are input only here; the returned pair comes from
        /// EndGetListOfAutoloaderFilesWithVersions.
        /// </summary>
        public System.IAsyncResult BeginGetListOfAutoloaderFilesWithVersions(string[] AutoloaderFiles, string[] Versions, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetListOfAutoloaderFilesWithVersions", new object[] {
                        AutoloaderFiles,
                        Versions}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the status and writes indexes 1 and 2 into the two out parameters, in that
        /// order.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetListOfAutoloaderFilesWithVersions(System.IAsyncResult asyncResult, out string[] AutoloaderFiles, out string[] Versions) {
            object[] results = this.EndInvoke(asyncResult);
            AutoloaderFiles = ((string[])(results[1]));
            Versions = ((string[])(results[2]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shorthand passing a null userState.
        /// </summary>
        public void GetListOfAutoloaderFilesWithVersionsAsync(string[] AutoloaderFiles, string[] Versions) {
            this.GetListOfAutoloaderFilesWithVersionsAsync(AutoloaderFiles, Versions, null);
        }
        
        public void GetListOfAutoloaderFilesWithVersionsAsync(string[] AutoloaderFiles, string[] Versions, object userState) {
            if ((this.GetListOfAutoloaderFilesWithVersionsOperationCompleted == null)) {
                this.GetListOfAutoloaderFilesWithVersionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetListOfAutoloaderFilesWithVersionsOperationCompleted);
            }
            // Same two-element order as the blocking call, so the server sees identical requests.
            this.InvokeAsync("GetListOfAutoloaderFilesWithVersions", new object[] {
                        AutoloaderFiles,
                        Versions}, this.GetListOfAutoloaderFilesWithVersionsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetListOfAutoloaderFilesWithVersionsCompleted; both arrays travel inside Results.
        /// </summary>
        private void OnGetListOfAutoloaderFilesWithVersionsOperationCompleted(object arg) {
            if ((this.GetListOfAutoloaderFilesWithVersionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetListOfAutoloaderFilesWithVersionsCompleted(this, new GetListOfAutoloaderFilesWithVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// IsAlive has no header attribute and no parameters. It needs nothing from
        /// ZALDETIASoapHeaderValue and does not change it.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsAlive", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsAlive() {
            // An empty argument array is sent because the operation takes no parameters; index 0
            // of the reply holds the boolean.
            object[] results = this.Invoke("IsAlive", new object[0]);
            // A failed request makes Invoke throw instead of returning false, so callers probing
            // reachability must catch exceptions as well as test the result.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// No request arguments; callback and asyncState are used only on the client.
        /// </summary>
        public System.IAsyncResult BeginIsAlive(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("IsAlive", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows any failure from BeginIsAlive, then unboxes the boolean at index 0.
        /// </summary>
        public bool EndIsAlive(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        public void IsAliveAsync() {
            // Delegates with a null userState to the overload that takes a userState.
            this.IsAliveAsync(null);
        }
    }
}
