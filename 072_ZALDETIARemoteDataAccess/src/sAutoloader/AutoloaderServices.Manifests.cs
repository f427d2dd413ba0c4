/*
 * Client-side SOAP proxy members that call remote operations returning version lists, login state,
 * manifests as strings, and configurator PK details, each reporting a ReturnCodes value
 * (IsLoggedInRemotely returns a bool instead). Most operations are offered three ways: a blocking
 * call through Invoke, a Begin/End pair over BeginInvoke and EndInvoke, and an event-based
 * XxxAsync method whose private OnXxxOperationCompleted handler raises an XxxCompleted event. In
 * every style the arguments are packed into an object array in parameter order. The reply array
 * holds the return value at index 0, followed by each ref or out value in declaration order. Each
 * event-based operation caches one SendOrPostCallback field, and a Begin call must be finished by
 * the matching End call with the same IAsyncResult.
 */
namespace ZALDETIA.RemoteDataAccess.sAutoloader {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Diagnostics;
    using System.CodeDom;
    using System;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;


    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetAllRelatedVersions3Async(string RelatedVersions, int[] PKVersions, System.Guid ConfiguratorID, bool RetrieveVersionIDs, int[] BrandsToCheck) {
            // Convenience overload: passes a null userState, so the completion event cannot tell
            // this call apart from another one started the same way.
            this.GetAllRelatedVersions3Async(RelatedVersions, PKVersions, ConfiguratorID, RetrieveVersionIDs, BrandsToCheck, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetAllRelatedVersions3Async(string RelatedVersions, int[] PKVersions, System.Guid ConfiguratorID, bool RetrieveVersionIDs, int[] BrandsToCheck, object userState) {
            // The callback delegate is built on first use and kept in the field, so later calls
            // reuse it instead of allocating a new one each time.
            if ((this.GetAllRelatedVersions3OperationCompleted == null)) {
                // The base class posts this delegate back through the SynchronizationContext
                // captured when InvokeAsync starts, so the handler runs on that context, for
                // example a UI thread.
                this.GetAllRelatedVersions3OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllRelatedVersions3OperationCompleted);
            }
            // InvokeAsync returns at once without waiting for the reply. The base class resolves
            // the string against this proxy's methods to find the SOAP action, namespaces and
            // header binding, so it must match a method name exactly. The five values are
            // serialized in this order.
            this.InvokeAsync("GetAllRelatedVersions3", new object[] {
                        RelatedVersions,
                        PKVersions,
                        ConfiguratorID,
                        RetrieveVersionIDs,
                        BrandsToCheck}, this.GetAllRelatedVersions3OperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once per finished InvokeAsync call. arg is the InvokeCompletedEventArgs the base
        /// class built from the reply, or from the failure or cancellation.
        /// </summary>
        private void OnGetAllRelatedVersions3OperationCompleted(object arg) {
            // With no subscriber the outcome is dropped, including any Error, so a failed call
            // started this way goes unnoticed.
            if ((this.GetAllRelatedVersions3Completed != null)) {
                // The cast is safe only because this handler is registered solely through the
                // delegate built in GetAllRelatedVersions3Async.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw Results array is handed over whole, so the typed event-args class has to
                // read the same index layout the synchronous methods use. Error, Cancelled and
                // UserState pass through unchanged so the subscriber can tell concurrent calls
                // apart.
                this.GetAllRelatedVersions3Completed(this, new GetAllRelatedVersions3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllRelatedVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllRelatedVersions(ref int[] RelatedVersions, int RootPKVersion, System.Guid ConfiguratorID) {
            // Invoke blocks until the reply arrives. A SOAP fault is thrown as a SoapException and
            // a transport failure as a WebException, so the ReturnCodes value only covers outcomes
            // the server returns normally. The InOut header binding sends ZALDETIASoapHeaderValue
            // with the request and replaces it with the header from the reply.
            object[] results = this.Invoke("GetAllRelatedVersions", new object[] {
                        RelatedVersions,
                        RootPKVersion,
                        ConfiguratorID});
            // The reply's second slot replaces the caller's array. For example, sending {5} may
            // come back as {5, 8, 9}. The cast on a string or array reference lets a null reply
            // value through to the caller.
            RelatedVersions = ((int[])(results[1]));
            // Slot 0 carries the operation's own result. The enum cast must stay last so every ref
            // value is already written when the method returns.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetAllRelatedVersions(int[] RelatedVersions, int RootPKVersion, System.Guid ConfiguratorID, System.AsyncCallback callback, object asyncState) {
            // The ref array from the blocking form becomes a plain input here; its updated value
            // is only available from EndGetAllRelatedVersions. The callback runs on a thread-pool
            // thread, not on a captured context.
            return this.BeginInvoke("GetAllRelatedVersions", new object[] {
                        RelatedVersions,
                        RootPKVersion,
                        ConfiguratorID}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetAllRelatedVersions(System.IAsyncResult asyncResult, out int[] RelatedVersions) {
            // EndInvoke waits if the call is still running and rethrows any failure from the
            // request, so errors surface here, not in BeginGetAllRelatedVersions.
            object[] results = this.EndInvoke(asyncResult);
            // Same layout as the blocking form: index 1 holds the updated array, assigned to the
            // out parameter.
            RelatedVersions = ((int[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetAllRelatedVersionsAsync(int[] RelatedVersions, int RootPKVersion, System.Guid ConfiguratorID) {
            // Passes a null userState to the full overload.
            this.GetAllRelatedVersionsAsync(RelatedVersions, RootPKVersion, ConfiguratorID, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetAllRelatedVersionsAsync(int[] RelatedVersions, int RootPKVersion, System.Guid ConfiguratorID, object userState) {
            // The cached delegate is shared by every call of this operation on this proxy
            // instance.
            if ((this.GetAllRelatedVersionsOperationCompleted == null)) {
                this.GetAllRelatedVersionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllRelatedVersionsOperationCompleted);
            }
            // The RelatedVersions array goes out as request data only. Its updated value arrives
            // later in the completion event's Results, not in the caller's variable.
            this.InvokeAsync("GetAllRelatedVersions", new object[] {
                        RelatedVersions,
                        RootPKVersion,
                        ConfiguratorID}, this.GetAllRelatedVersionsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Unwraps the base class's generic completion data into the operation's own event-args
        /// type, then raises GetAllRelatedVersionsCompleted.
        /// </summary>
        private void OnGetAllRelatedVersionsOperationCompleted(object arg) {
            // Skipped when nobody subscribed; the reply is then discarded.
            if ((this.GetAllRelatedVersionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllRelatedVersionsCompleted(this, new GetAllRelatedVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllRelatedVersions2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllRelatedVersions2(ref System.Guid[] RelatedVersions, System.Guid[] VersionsToCheck, System.Guid ConfiguratorID) {
            // Same shape as GetAllRelatedVersions but keyed by Guids. RelatedVersions is sent as
            // well as received, and VersionsToCheck and ConfiguratorID are inputs only.
            object[] results = this.Invoke("GetAllRelatedVersions2", new object[] {
                        RelatedVersions,
                        VersionsToCheck,
                        ConfiguratorID});
            // Index 1 is the only returned array. VersionsToCheck is not echoed back, so the
            // caller's copy is left as it was.
            RelatedVersions = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetAllRelatedVersions2(System.Guid[] RelatedVersions, System.Guid[] VersionsToCheck, System.Guid ConfiguratorID, System.AsyncCallback callback, object asyncState) {
            // The three values are sent in the order the blocking method declares them; reordering
            // here would change what the server receives.
            return this.BeginInvoke("GetAllRelatedVersions2", new object[] {
                        RelatedVersions,
                        VersionsToCheck,
                        ConfiguratorID}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetAllRelatedVersions2(System.IAsyncResult asyncResult, out System.Guid[] RelatedVersions) {
            // Blocks until the reply arrives if the call is still pending, and rethrows any
            // transport or SOAP failure.
            object[] results = this.EndInvoke(asyncResult);
            RelatedVersions = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetAllRelatedVersions2Async(System.Guid[] RelatedVersions, System.Guid[] VersionsToCheck, System.Guid ConfiguratorID) {
            // Forwards with a null userState.
            this.GetAllRelatedVersions2Async(RelatedVersions, VersionsToCheck, ConfiguratorID, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetAllRelatedVersions2Async(System.Guid[] RelatedVersions, System.Guid[] VersionsToCheck, System.Guid ConfiguratorID, object userState) {
            // Built once per proxy instance; later calls reuse it.
            if ((this.GetAllRelatedVersions2OperationCompleted == null)) {
                this.GetAllRelatedVersions2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllRelatedVersions2OperationCompleted);
            }
            // Returns at once. The result, error or cancellation is delivered through
            // OnGetAllRelatedVersions2OperationCompleted.
            this.InvokeAsync("GetAllRelatedVersions2", new object[] {
                        RelatedVersions,
                        VersionsToCheck,
                        ConfiguratorID}, this.GetAllRelatedVersions2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs on the context captured when GetAllRelatedVersions2Async was called.
        /// </summary>
        private void OnGetAllRelatedVersions2OperationCompleted(object arg) {
            // Results are dropped if no handler is attached to GetAllRelatedVersions2Completed.
            if ((this.GetAllRelatedVersions2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllRelatedVersions2Completed(this, new GetAllRelatedVersions2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsLoggedInRemotely", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsLoggedInRemotely() {
            // No parameters are sent, only the SOAP header bound on this method. The empty array
            // still has to be passed so the base class builds a request with an empty wrapper
            // element.
            object[] results = this.Invoke("IsLoggedInRemotely", new object[0]);
            // Unlike the other operations, slot 0 is a plain bool, not a ReturnCodes value. The
            // unboxing cast would throw if the reply slot were null.
            return ((bool)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginIsLoggedInRemotely(System.AsyncCallback callback, object asyncState) {
            // Starts the parameterless call. Pass the returned IAsyncResult to
            // EndIsLoggedInRemotely to get the answer.
            return this.BeginInvoke("IsLoggedInRemotely", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public bool EndIsLoggedInRemotely(System.IAsyncResult asyncResult) {
            // Rethrows any failure that occurred while the request was in flight.
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void IsLoggedInRemotelyAsync() {
            // Forwards with a null userState.
            this.IsLoggedInRemotelyAsync(null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void IsLoggedInRemotelyAsync(object userState) {
            // The callback is created lazily and then cached for this instance.
            if ((this.IsLoggedInRemotelyOperationCompleted == null)) {
                this.IsLoggedInRemotelyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnIsLoggedInRemotelyOperationCompleted);
            }
            // Passing a distinct userState lets the caller cancel this call through the base
            // class's CancelAsync, or match it in the completion event.
            this.InvokeAsync("IsLoggedInRemotely", new object[0], this.IsLoggedInRemotelyOperationCompleted, userState);
        }
        
        /// <summary>
        /// Converts the generic completion data for the event-based login check.
        /// </summary>
        private void OnIsLoggedInRemotelyOperationCompleted(object arg) {
            if ((this.IsLoggedInRemotelyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.IsLoggedInRemotelyCompleted(this, new IsLoggedInRemotelyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerManifest(ref string serverManifest) {
            // serverManifest is sent as request data as well as returned. Whatever the caller
            // holds in it goes into the request.
            object[] results = this.Invoke("GetServerManifest", new object[] {
                        serverManifest});
            // The caller's string is overwritten with the reply's manifest text. The text is
            // passed through exactly as received, with no parsing here.
            serverManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerManifest(string serverManifest, System.AsyncCallback callback, object asyncState) {
            // The current manifest string is sent as an input. The updated text comes back only
            // through EndGetServerManifest.
            return this.BeginInvoke("GetServerManifest", new object[] {
                        serverManifest}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerManifest(System.IAsyncResult asyncResult, out string serverManifest) {
            // Waits for completion if needed, then unpacks the result exactly as the blocking form
            // does.
            object[] results = this.EndInvoke(asyncResult);
            serverManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerManifestAsync(string serverManifest) {
            // Forwards with a null userState.
            this.GetServerManifestAsync(serverManifest, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerManifestAsync(string serverManifest, object userState) {
            // Lazily caches the completion delegate.
            if ((this.GetServerManifestOperationCompleted == null)) {
                this.GetServerManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerManifestOperationCompleted);
            }
            // The one-element array mirrors the single ref parameter of the blocking method.
            this.InvokeAsync("GetServerManifest", new object[] {
                        serverManifest}, this.GetServerManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// The manifest text reaches subscribers through the event args' Results, index 1.
        /// </summary>
        private void OnGetServerManifestOperationCompleted(object arg) {
            if ((this.GetServerManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerManifestCompleted(this, new GetServerManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerZippedManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerZippedManifest(ref string serverManifest, string fileName) {
            // fileName is an input only. It sits second in the request because it is the second
            // parameter of this method.
            object[] results = this.Invoke("GetServerZippedManifest", new object[] {
                        serverManifest,
                        fileName});
            // The reply string replaces the caller's serverManifest. The content is returned as
            // given, with no unzipping or decoding here.
            serverManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerZippedManifest(string serverManifest, string fileName, System.AsyncCallback callback, object asyncState) {
            // Both strings go out in the blocking method's parameter order.
            return this.BeginInvoke("GetServerZippedManifest", new object[] {
                        serverManifest,
                        fileName}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerZippedManifest(System.IAsyncResult asyncResult, out string serverManifest) {
            // Any server or transport error from the call is rethrown here.
            object[] results = this.EndInvoke(asyncResult);
            serverManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerZippedManifestAsync(string serverManifest, string fileName) {
            // Forwards with a null userState.
            this.GetServerZippedManifestAsync(serverManifest, fileName, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerZippedManifestAsync(string serverManifest, string fileName, object userState) {
            // Lazily caches the completion delegate.
            if ((this.GetServerZippedManifestOperationCompleted == null)) {
                this.GetServerZippedManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerZippedManifestOperationCompleted);
            }
            // Returns immediately. The completion handler receives the reply's slots, not the
            // caller's variables.
            this.InvokeAsync("GetServerZippedManifest", new object[] {
                        serverManifest,
                        fileName}, this.GetServerZippedManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServerZippedManifestCompleted only if someone has subscribed.
        /// </summary>
        private void OnGetServerZippedManifestOperationCompleted(object arg) {
            if ((this.GetServerZippedManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerZippedManifestCompleted(this, new GetServerZippedManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerConfiguratorManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion) {
            // Six values are sent. The first three are ref and come back updated; configuratorID,
            // configuratorVersion and pkVersion are inputs only. For example, sending ("", "",
            // Guid.Empty, id, 3, 12) yields a four-slot reply: code, manifest, path, version ID.
            object[] results = this.Invoke("GetServerConfiguratorManifest", new object[] {
                        manifest,
                        configuratorPath,
                        configuratorVersionID,
                        configuratorID,
                        configuratorVersion,
                        pkVersion});
            // Slot 1 matches the first ref parameter, manifest.
            manifest = ((string)(results[1]));
            // Slot 2 matches configuratorPath, the second ref parameter.
            configuratorPath = ((string)(results[2]));
            // Unboxing to Guid requires a value in slot 3; unlike the string slots, it cannot be
            // null.
            configuratorVersionID = ((System.Guid)(results[3]));
            // The code is read last, after all three ref values have been written back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerConfiguratorManifest(string manifest, string configuratorPath, System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion, System.AsyncCallback callback, object asyncState) {
            // All six values, including the three that are ref in the blocking form, are sent as
            // plain inputs.
            return this.BeginInvoke("GetServerConfiguratorManifest", new object[] {
                        manifest,
                        configuratorPath,
                        configuratorVersionID,
                        configuratorID,
                        configuratorVersion,
                        pkVersion}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerConfiguratorManifest(System.IAsyncResult asyncResult, out string manifest, out string configuratorPath, out System.Guid configuratorVersionID) {
            // Waits for the reply if it has not arrived, and rethrows any failure.
            object[] results = this.EndInvoke(asyncResult);
            // The out values are assigned from slots 1 to 3 in the same order as the blocking
            // method.
            manifest = ((string)(results[1]));
            configuratorPath = ((string)(results[2]));
            configuratorVersionID = ((System.Guid)(results[3]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerConfiguratorManifestAsync(string manifest, string configuratorPath, System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion) {
            // Forwards with a null userState.
            this.GetServerConfiguratorManifestAsync(manifest, configuratorPath, configuratorVersionID, configuratorID, configuratorVersion, pkVersion, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerConfiguratorManifestAsync(string manifest, string configuratorPath, System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion, object userState) {
            // Lazily caches the completion delegate for this operation.
            if ((this.GetServerConfiguratorManifestOperationCompleted == null)) {
                this.GetServerConfiguratorManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerConfiguratorManifestOperationCompleted);
            }
            // The argument order must stay in step with the blocking method, because the request
            // is built from that method's signature.
            this.InvokeAsync("GetServerConfiguratorManifest", new object[] {
                        manifest,
                        configuratorPath,
                        configuratorVersionID,
                        configuratorID,
                        configuratorVersion,
                        pkVersion}, this.GetServerConfiguratorManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// The reply's four slots reach the typed event args unchanged.
        /// </summary>
        private void OnGetServerConfiguratorManifestOperationCompleted(object arg) {
            if ((this.GetServerConfiguratorManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerConfiguratorManifestCompleted(this, new GetServerConfiguratorManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerPKManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion) {
            // Only serverPKManifest is round-tripped. configuratorVersion, configuratorID and
            // pkVersion are sent as inputs only.
            object[] results = this.Invoke("GetServerPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion});
            // The reply has two slots, so index 1 is the updated manifest text.
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerPKManifest(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, System.AsyncCallback callback, object asyncState) {
            // Sends the four values in the blocking method's parameter order.
            return this.BeginInvoke("GetServerPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerPKManifest(System.IAsyncResult asyncResult, out string serverPKManifest) {
            // Rethrows any failure that happened while the request was in flight.
            object[] results = this.EndInvoke(asyncResult);
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerPKManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion) {
            // Forwards with a null userState.
            this.GetServerPKManifestAsync(serverPKManifest, configuratorVersion, configuratorID, pkVersion, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerPKManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, object userState) {
            // Created on first use and cached.
            if ((this.GetServerPKManifestOperationCompleted == null)) {
                this.GetServerPKManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerPKManifestOperationCompleted);
            }
            // Returns without waiting; the outcome arrives through
            // OnGetServerPKManifestOperationCompleted.
            this.InvokeAsync("GetServerPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion}, this.GetServerPKManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// Skipped when no handler is attached, so errors from this path are then lost.
        /// </summary>
        private void OnGetServerPKManifestOperationCompleted(object arg) {
            if ((this.GetServerPKManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerPKManifestCompleted(this, new GetServerPKManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerUnzippedPKManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            // The same four inputs as GetServerPKManifest plus sBrand, sent fifth. Only
            // serverPKManifest is returned.
            object[] results = this.Invoke("GetServerUnzippedPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand});
            // Replaces the caller's string with the reply's manifest text.
            serverPKManifest = ((string)(results[1]));
            // The ReturnCodes value is read from slot 0 after the ref value has been written back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerUnzippedPKManifest(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand, System.AsyncCallback callback, object asyncState) {
            // Five request values in the blocking method's order. The manifest input travels even
            // though the caller reads the result from EndGetServerUnzippedPKManifest.
            return this.BeginInvoke("GetServerUnzippedPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerUnzippedPKManifest(System.IAsyncResult asyncResult, out string serverPKManifest) {
            // Blocks until the reply arrives if needed, and rethrows any error.
            object[] results = this.EndInvoke(asyncResult);
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerUnzippedPKManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            // Forwards with a null userState.
            this.GetServerUnzippedPKManifestAsync(serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerUnzippedPKManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand, object userState) {
            // Lazily caches the delegate.
            if ((this.GetServerUnzippedPKManifestOperationCompleted == null)) {
                this.GetServerUnzippedPKManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerUnzippedPKManifestOperationCompleted);
            }
            // The five values are captured when this call starts; changing the caller's variables
            // afterwards does not affect the request.
            this.InvokeAsync("GetServerUnzippedPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand}, this.GetServerUnzippedPKManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs on the context captured when GetServerUnzippedPKManifestAsync was called.
        /// </summary>
        private void OnGetServerUnzippedPKManifestOperationCompleted(object arg) {
            if ((this.GetServerUnzippedPKManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerUnzippedPKManifestCompleted(this, new GetServerUnzippedPKManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerZippedPKPatchManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            // Same request shape as the unzipped and zipped PK manifest calls. Only the operation
            // name, and so the server-side action, differs.
            object[] results = this.Invoke("GetServerZippedPKPatchManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand});
            // The reply text overwrites serverPKManifest, and the input value is lost.
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerZippedPKPatchManifest(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand, System.AsyncCallback callback, object asyncState) {
            // Sends five values. The callback, if given, runs on a worker thread when the reply is
            // ready.
            return this.BeginInvoke("GetServerZippedPKPatchManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerZippedPKPatchManifest(System.IAsyncResult asyncResult, out string serverPKManifest) {
            // Rethrows any failure from the request.
            object[] results = this.EndInvoke(asyncResult);
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerZippedPKPatchManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            // Forwards with a null userState.
            this.GetServerZippedPKPatchManifestAsync(serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerZippedPKPatchManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand, object userState) {
            // Built once, then reused by every later call on this instance.
            if ((this.GetServerZippedPKPatchManifestOperationCompleted == null)) {
                this.GetServerZippedPKPatchManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerZippedPKPatchManifestOperationCompleted);
            }
            // The operation string must match the blocking method's name, or the base class cannot
            // find its SOAP binding.
            this.InvokeAsync("GetServerZippedPKPatchManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand}, this.GetServerZippedPKPatchManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// Turns the base class's completion data into GetServerZippedPKManifestCompleted-style
        /// args for the patch operation.
        /// </summary>
        private void OnGetServerZippedPKPatchManifestOperationCompleted(object arg) {
            if ((this.GetServerZippedPKPatchManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerZippedPKPatchManifestCompleted(this, new GetServerZippedPKPatchManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerZippedPKManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            // Identical parameter list to GetServerZippedPKPatchManifest. Only the remote
            // operation name tells the two apart.
            object[] results = this.Invoke("GetServerZippedPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand});
            // The reply's manifest text overwrites the caller's variable.
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetServerZippedPKManifest(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand, System.AsyncCallback callback, object asyncState) {
            // Five inputs in declaration order.
            return this.BeginInvoke("GetServerZippedPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetServerZippedPKManifest(System.IAsyncResult asyncResult, out string serverPKManifest) {
            // Waits for the reply, rethrows failures, then unpacks slot 1 and slot 0.
            object[] results = this.EndInvoke(asyncResult);
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerZippedPKManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            // Forwards with a null userState.
            this.GetServerZippedPKManifestAsync(serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand, null);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public void GetServerZippedPKManifestAsync(string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand, object userState) {
            // Lazily caches the completion delegate.
            if ((this.GetServerZippedPKManifestOperationCompleted == null)) {
                this.GetServerZippedPKManifestOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerZippedPKManifestOperationCompleted);
            }
            // Returns at once. Passing a distinct userState lets the caller cancel or identify
            // this call.
            this.InvokeAsync("GetServerZippedPKManifest", new object[] {
                        serverPKManifest,
                        configuratorVersion,
                        configuratorID,
                        pkVersion,
                        sBrand}, this.GetServerZippedPKManifestOperationCompleted, userState);
        }
        
        /// <summary>
        /// Without a subscriber to GetServerZippedPKManifestCompleted, the reply is discarded.
        /// </summary>
        private void OnGetServerZippedPKManifestOperationCompleted(object arg) {
            if ((this.GetServerZippedPKManifestCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerZippedPKManifestCompleted(this, new GetServerZippedPKManifestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        [SoapHeader("ZALDETIASoapHeaderValue",Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentConfiguratorPKInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK) {
            // Eight values are sent. The first five are ref and come back in slots 1 to 5;
            // ConfiguratorID, UserID and CheckTestPK are inputs only. The reply therefore holds
            // six entries, with the code at index 0.
            object[] results = this.Invoke("GetCurrentConfiguratorPKInformation", new object[] {
                        configuratorVersion,
                        workingPath,
                        pkVersion,
                        UserHasAccessToAllBrands,
                        UserBrands,
                        ConfiguratorID,
                        UserID,
                        CheckTestPK});
            // The int, bool and Guid-style unboxing casts need a value in their slots, whereas the
            // string and array slots can carry null.
            configuratorVersion = ((int)(results[1]));
            // workingPath comes from slot 2 and replaces the caller's string.
            workingPath = ((string)(results[2]));
            // pkVersion is the third ref parameter, so it is read from slot 3.
            pkVersion = ((int)(results[3]));
            // Slot 4 tells whether the user may use every brand. It is returned next to the
            // UserBrands list in slot 5.
            UserHasAccessToAllBrands = ((bool)(results[4]));
            // The caller's array reference is replaced, not filled in place. For example, a caller
            // holding {1, 2} may receive {4}.
            UserBrands = ((int[])(results[5]));
            // Read last, after all five ref values have been written back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public System.IAsyncResult BeginGetCurrentConfiguratorPKInformation(int configuratorVersion, string workingPath, int pkVersion, bool UserHasAccessToAllBrands, int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK, System.AsyncCallback callback, object asyncState) {
            // The five ref values become plain inputs here. Their updated values come back only
            // through EndGetCurrentConfiguratorPKInformation.
            return this.BeginInvoke("GetCurrentConfiguratorPKInformation", new object[] {
                        configuratorVersion,
                        workingPath,
                        pkVersion,
                        UserHasAccessToAllBrands,
                        UserBrands,
                        ConfiguratorID,
                        UserID,
                        CheckTestPK}, callback, asyncState);
        }
        
        /// <remarks/>
        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public ReturnCodes EndGetCurrentConfiguratorPKInformation(System.IAsyncResult asyncResult, out int configuratorVersion, out string workingPath, out int pkVersion, out bool UserHasAccessToAllBrands, out int[] UserBrands) {
            // Waits for the reply if it is still pending, and rethrows any failure from the call.
            object[] results = this.EndInvoke(asyncResult);
            // The out assignments follow the same slot order as the blocking method: 1
            // configuratorVersion, 2 workingPath, 3 pkVersion, 4 UserHasAccessToAllBrands, 5
            // UserBrands.
            configuratorVersion = ((int)(results[1]));
            workingPath = ((string)(results[2]));
            pkVersion = ((int)(results[3]));
            UserHasAccessToAllBrands = ((bool)(results[4]));
            // The brand list may be null if the reply carries none, because the array cast accepts
            // null.
            UserBrands = ((int[])(results[5]));
            // Returns the operation's result code once every out value has been assigned.
            return ((ReturnCodes)(results[0]));
        }
    }
}
