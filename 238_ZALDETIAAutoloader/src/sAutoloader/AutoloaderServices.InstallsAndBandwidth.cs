/*
 * Proxy calls to a SOAP service for a bandwidth probe, a per-user list of application installs and
 * the server's required .NET versions, alongside completion events for many other operations of
 * the same class. Each operation has a blocking form that calls Invoke and unpacks the returned
 * object array, and an asynchronous pair that calls InvokeAsync with a callback created on first
 * use. When an asynchronous call ends, the matching On...OperationCompleted method converts the
 * framework's InvokeCompletedEventArgs into the operation's own typed arguments and raises its
 * Completed event. The cached callback fields and the events belong to the instance, so every call
 * made through one proxy shares them.
 */
namespace ZALDETIA.Autoloader.sAutoloader {
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// These events let callers learn when an asynchronous call ends; a handler attached to one
        /// of them gets typed results, error, cancellation flag and user state, and none of the
        /// three operations in this part raises them.
        /// </summary>
        public event GetTotalFileChunkCompletedEventHandler GetTotalFileChunkCompleted;
        
        public event AutoloaderUpdaterGetTotalFileChunkCompletedEventHandler AutoloaderUpdaterGetTotalFileChunkCompleted;
        
        public event GetTotalFileChunkForSQLToAccess2CompletedEventHandler GetTotalFileChunkForSQLToAccess2Completed;
        
        public event GetFileCompletedEventHandler GetFileCompleted;
        
        public event GetAutoloaderFileChunkCompletedEventHandler GetAutoloaderFileChunkCompleted;
        
        public event GetFileChunkCompletedEventHandler GetFileChunkCompleted;
        
        public event GetFileChunkNZipCompletedEventHandler GetFileChunkNZipCompleted;
        
        public event GetSqlToAccessFileFileChunkNZip2CompletedEventHandler GetSqlToAccessFileFileChunkNZip2Completed;
        
        public event GetSqlToAccessIncrementalUpdateNoChunkNZipCompletedEventHandler GetSqlToAccessIncrementalUpdateNoChunkNZipCompleted;
        
        public event GetSqlToAccessIncrementalUpdateChunkNZip2CompletedEventHandler GetSqlToAccessIncrementalUpdateChunkNZip2Completed;
        
        public event GetUserSettingsCompletedEventHandler GetUserSettingsCompleted;
        
        public event GetListOfXMLRowUpdatesCompletedEventHandler GetListOfXMLRowUpdatesCompleted;
        
        public event GetXMLRowUpdatesCompletedEventHandler GetXMLRowUpdatesCompleted;
        
        public event GetFileChunkNCompressCompletedEventHandler GetFileChunkNCompressCompleted;
        
        public event GetFileChunkNCompress2CompletedEventHandler GetFileChunkNCompress2Completed;
        
        public event GetFileChunkNCompress3CompletedEventHandler GetFileChunkNCompress3Completed;
        
        public event AutoloaderUpdaterGetFileChunkNCompress3CompletedEventHandler AutoloaderUpdaterGetFileChunkNCompress3Completed;
        
        public event AddMachineInfoCompletedEventHandler AddMachineInfoCompleted;
        
        public event AddMachineInfo2CompletedEventHandler AddMachineInfo2Completed;
        
        public event AddDownloadInfoCompletedEventHandler AddDownloadInfoCompleted;
        
        public event GetTotalFileChunk2CompletedEventHandler GetTotalFileChunk2Completed;
        
        public event GetServerConfiguratorsCompletedEventHandler GetServerConfiguratorsCompleted;
        
        public event GetServerConfiguratorCompletedEventHandler GetServerConfiguratorCompleted;
        
        public event GetAuthenticationTicketCompletedEventHandler GetAuthenticationTicketCompleted;
        
        public event GetServerManifestForUserCompletedEventHandler GetServerManifestForUserCompleted;
        
        public event GetApplicationNameCompletedEventHandler GetApplicationNameCompleted;
        
        public event GetListOfAutoloaderFilesCompletedEventHandler GetListOfAutoloaderFilesCompleted;
        
        public event GetListOfAutoloaderFilesWithVersionsCompletedEventHandler GetListOfAutoloaderFilesWithVersionsCompleted;
        
        public event IsAliveCompletedEventHandler IsAliveCompleted;
        
        public event AreFilesExistCompletedEventHandler AreFilesExistCompleted;
        
        public event IsFileExistCompletedEventHandler IsFileExistCompleted;
        
        public event FilesCountCompletedEventHandler FilesCountCompleted;
        
        public event GetDotNetFrameworkVersionCompletedEventHandler GetDotNetFrameworkVersionCompleted;
        
        public event GetUserPermissionListCompletedEventHandler GetUserPermissionListCompleted;
        
        public event CheckDatabaseUpdateCompletedEventHandler CheckDatabaseUpdateCompleted;
        
        public event CheckBrandedDatabaseUpdateCompletedEventHandler CheckBrandedDatabaseUpdateCompleted;
        
        public event CheckSqlToAccessUpdateCompletedEventHandler CheckSqlToAccessUpdateCompleted;
        
        public event CheckSqlToAccessUpdate2CompletedEventHandler CheckSqlToAccessUpdate2Completed;
        
        public event GetCustomDBLastUpdateCompletedEventHandler GetCustomDBLastUpdateCompleted;
        
        public event GetCustomDBLastUpdateForMachineCompletedEventHandler GetCustomDBLastUpdateForMachineCompleted;
        
        public event SetCustomDBLastUpdateCompletedEventHandler SetCustomDBLastUpdateCompleted;
        
        public event SetCustomDBLastUpdateForMachineCompletedEventHandler SetCustomDBLastUpdateForMachineCompleted;
        
        public event IsUserInternalCompletedEventHandler IsUserInternalCompleted;
        
        public event DoesDotNetVersionExistCompletedEventHandler DoesDotNetVersionExistCompleted;
        
        public event GetFileChunkForDotNetFrameWorkCompletedEventHandler GetFileChunkForDotNetFrameWorkCompleted;
        
        public event GetTotalFileChunksForDotNetFrameWorkCompletedEventHandler GetTotalFileChunksForDotNetFrameWorkCompleted;
        
        public event UpdateMachinesAutoloaderLastStartedCompletedEventHandler UpdateMachinesAutoloaderLastStartedCompleted;
        
        public event CanAutoloaderDownloadCompletedEventHandler CanAutoloaderDownloadCompleted;
        
        public event CanAutoloaderDownloadImprovedCompletedEventHandler CanAutoloaderDownloadImprovedCompleted;
        
        public event GetClientsForUserCompletedEventHandler GetClientsForUserCompleted;
        
        public event GetAutoloaderThrottleSettingsCompletedEventHandler GetAutoloaderThrottleSettingsCompleted;
        
        public event GetAutoloaderThrottleClientExceptionsCompletedEventHandler GetAutoloaderThrottleClientExceptionsCompleted;
        
        public event InsertOrUpdateAutoloaderThrottleRecordCompletedEventHandler InsertOrUpdateAutoloaderThrottleRecordCompleted;
        
        public event InsertAutoloaderServerSideRecordsCompletedEventHandler InsertAutoloaderServerSideRecordsCompleted;
        
        public event InsertAutoloaderSessionCompletedEventHandler InsertAutoloaderSessionCompleted;
        
        public event UpdateAutoloaderSessionCompletedEventHandler UpdateAutoloaderSessionCompleted;
        
        public event GetAutoloaderThrottleRecordCountCompletedEventHandler GetAutoloaderThrottleRecordCountCompleted;
        
        public event GetListOfAllowablePKCompletedEventHandler GetListOfAllowablePKCompleted;
        
        /// <summary>
        /// No SoapHeader attribute is applied here, so unlike the two operations below this call
        /// goes out without the ZALDETIASoapHeaderValue header.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BandwidthTest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void BandwidthTest(int size, ref string outputString) {
            // The ref argument is sent both ways: its current value goes out as the second request
            // parameter, and the server's copy comes back.
            object[] results = this.Invoke("BandwidthTest", new object[] {
                        size,
                        outputString});
            // For a void method the result array holds only the out and ref values, so index 0 is
            // the returned string; with size 1024 the caller's string is replaced by whatever text
            // the server sends back.
            outputString = ((string)(results[0]));
        }
        
        /// <summary>
        /// Passing a null user state means this overload's completions can't be told apart by state
        /// from other null-state calls.
        /// </summary>
        public void BandwidthTestAsync(int size, string outputString) {
            this.BandwidthTestAsync(size, outputString, null);
        }
        
        /// <summary>
        /// An asynchronous call can't write back through ref, so outputString is taken by value and
        /// the server's reply arrives only in BandwidthTestCompletedEventArgs.
        /// </summary>
        public void BandwidthTestAsync(int size, string outputString, object userState) {
            // The callback delegate is built once and then reused for every later asynchronous
            // call on this instance.
            if ((this.BandwidthTestOperationCompleted == null)) {
                this.BandwidthTestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnBandwidthTestOperationCompleted);
            }
            // InvokeAsync returns at once; the completion callback runs when the reply, an error
            // or a cancellation arrives.
            this.InvokeAsync("BandwidthTest", new object[] {
                        size,
                        outputString}, this.BandwidthTestOperationCompleted, userState);
        }
        
        /// <summary>
        /// The framework passes its completion data as a plain object, so it is cast back before
        /// use.
        /// </summary>
        private void OnBandwidthTestOperationCompleted(object arg) {
            // With no subscribers the reply is dropped; a server fault isn't thrown here either,
            // because it only travels in the Error property of the event arguments.
            if ((this.BandwidthTestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw Results array is handed over unchanged; the typed event-args class reads
                // the values out of it.
                this.BandwidthTestCompleted(this, new BandwidthTestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The ZALDETIASoapHeaderValue member is sent with the request and overwritten from the
        /// response header (InOut). A header the server changes therefore replaces the caller's
        /// value after every call.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadListOfApplicationInstalls", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DownloadListOfApplicationInstalls(System.Guid userID, out string installs) {
            // Only userID is sent; the installs value is an out parameter, so nothing for it goes
            // into the request.
            object[] results = this.Invoke("DownloadListOfApplicationInstalls", new object[] {
                        userID});
            // The return value comes first in the result array and out parameters follow, so
            // results[1] is the installs text and results[0] the status code.
            installs = ((string)(results[1]));
            // The caller should check this ReturnCodes value before trusting installs, since both
            // come from the same reply.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shortcut that starts the call with a null user state.
        /// </summary>
        public void DownloadListOfApplicationInstallsAsync(System.Guid userID) {
            this.DownloadListOfApplicationInstallsAsync(userID, null);
        }
        
        /// <summary>
        /// The user state passes through untouched and comes back in the event arguments, so a
        /// caller running several requests can match each reply to its request.
        /// </summary>
        public void DownloadListOfApplicationInstallsAsync(System.Guid userID, object userState) {
            if ((this.DownloadListOfApplicationInstallsOperationCompleted == null)) {
                this.DownloadListOfApplicationInstallsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDownloadListOfApplicationInstallsOperationCompleted);
            }
            // The parameter array must match the blocking form's order, since both send the same
            // SOAP operation.
            this.InvokeAsync("DownloadListOfApplicationInstalls", new object[] {
                        userID}, this.DownloadListOfApplicationInstallsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Same pattern as the bandwidth handler: the reply is dropped when no handler is attached,
        /// and errors travel in the arguments instead of being thrown.
        /// </summary>
        private void OnDownloadListOfApplicationInstallsOperationCompleted(object arg) {
            if ((this.DownloadListOfApplicationInstallsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DownloadListOfApplicationInstallsCompleted(this, new DownloadListOfApplicationInstallsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The header is exchanged in both directions, as for DownloadListOfApplicationInstalls.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRequiredDotNetVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetRequiredDotNetVersions(out string VersionData) {
            // The request carries no parameters, so an empty array is passed rather than null.
            object[] results = this.Invoke("GetRequiredDotNetVersions", new object[0]);
            // The version text is read from index 1 because index 0 holds the ReturnCodes status.
            VersionData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the request with a null user state.
        /// </summary>
        public void GetRequiredDotNetVersionsAsync() {
            this.GetRequiredDotNetVersionsAsync(null);
        }
        
        /// <summary>
        /// The callback field is filled in only on the first call; later calls reuse the same
        /// delegate.
        /// </summary>
        public void GetRequiredDotNetVersionsAsync(object userState) {
            if ((this.GetRequiredDotNetVersionsOperationCompleted == null)) {
                this.GetRequiredDotNetVersionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetRequiredDotNetVersionsOperationCompleted);
            }
            // The empty array again stands for a request with no parameters; the completion goes
            // through the cached callback.
            this.InvokeAsync("GetRequiredDotNetVersions", new object[0], this.GetRequiredDotNetVersionsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs when the asynchronous call ends and passes the framework's result on to
        /// subscribers.
        /// </summary>
        private void OnGetRequiredDotNetVersionsOperationCompleted(object arg) {
            if ((this.GetRequiredDotNetVersionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // GetRequiredDotNetVersionsCompletedEventArgs gets the whole result array, status
                // and version text together, plus the error, cancellation flag and user state.
                this.GetRequiredDotNetVersionsCompleted(this, new GetRequiredDotNetVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
