/*
 * Client proxy calls for a SOAP web service that reports configurator and PK version data. Each
 * remote operation is offered three ways: a blocking call, a Begin/End pair, and an event-based
 * Async call. All three forms go through the SoapHttpClientProtocol base class, which finds the
 * operation by the string name passed in and serializes the object array by position against the
 * attributed blocking method of that name. The reply comes back as an object array: element 0 is
 * the ReturnCodes value, and the later elements are the ref or out values in declaration order.
 * The Async forms cache one completion delegate per operation, then forward the result through a
 * private handler to a public Completed event.
 */
namespace ZALDETIA.RemoteDataAccess.sAutoloader {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Overload with a null userState. The result arrives through
        /// GetCurrentConfiguratorPKInformationCompleted, but its handler gets no state object to
        /// tell this call apart from other calls of the same operation.
        /// </summary>
        public void GetCurrentConfiguratorPKInformationAsync(int configuratorVersion, string workingPath, int pkVersion, bool UserHasAccessToAllBrands, int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK) {
            this.GetCurrentConfiguratorPKInformationAsync(configuratorVersion, workingPath, pkVersion, UserHasAccessToAllBrands, UserBrands, ConfiguratorID, UserID, CheckTestPK, null);
        }
        
        /// <summary>
        /// userState is passed unchanged to the base class and comes back on the completion event
        /// args, so a handler can match a result to the call that started it.
        /// </summary>
        public void GetCurrentConfiguratorPKInformationAsync(int configuratorVersion, string workingPath, int pkVersion, bool UserHasAccessToAllBrands, int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK, object userState) {
            // The SendOrPostCallback is built only on the first async call and kept in the field.
            // Later calls reuse that one delegate instead of allocating a new one each time.
            if ((this.GetCurrentConfiguratorPKInformationOperationCompleted == null)) {
                this.GetCurrentConfiguratorPKInformationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentConfiguratorPKInformationOperationCompleted);
            }
            // The string must match the attributed method name, and the array order must match
            // that method's parameter order, because the base class maps values by position.
            // Moving UserBrands ahead of pkVersion here would send the values under the wrong
            // element names.
            this.InvokeAsync("GetCurrentConfiguratorPKInformation", new object[] {
                        configuratorVersion,
                        workingPath,
                        pkVersion,
                        UserHasAccessToAllBrands,
                        UserBrands,
                        ConfiguratorID,
                        UserID,
                        CheckTestPK}, this.GetCurrentConfiguratorPKInformationOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs when InvokeAsync finishes; arg is the completion object the base class builds. If
        /// no handler is subscribed to the event, the result is discarded without notice, and so is
        /// any error.
        /// </summary>
        private void OnGetCurrentConfiguratorPKInformationOperationCompleted(object arg) {
            if ((this.GetCurrentConfiguratorPKInformationCompleted != null)) {
                // The cast assumes arg is always an InvokeCompletedEventArgs. Results, Error,
                // Cancelled and UserState are handed unchanged to the typed event args that
                // subscribers receive.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentConfiguratorPKInformationCompleted(this, new GetCurrentConfiguratorPKInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// ZALDETIASoapHeaderValue names a member of this class. With InOut, its value goes out with
        /// the request and the header returned in the response is read back into it, so the next
        /// call sends whatever the previous response left there.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentTransformationPKInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList) {
            // A SOAP fault or a transport failure comes out of Invoke as an exception. In that
            // case the assignment below never runs, and the caller's string keeps the value it
            // passed in.
            object[] results = this.Invoke("GetCurrentTransformationPKInformation", new object[] {
                        SerializedSynchronizedPKBrandVersionInfoList});
            // results[1] is the string sent back by the service. It overwrites the caller's
            // variable, so one variable carries the list out and brings the reply back.
            SerializedSynchronizedPKBrandVersionInfoList = ((string)(results[1]));
            // Element 0 is the operation's return value, unboxed back to ReturnCodes. A caller
            // should check this code as well as reading the ref value.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the call without blocking. The current string is sent now, but the returned list
        /// can only be read through EndGetCurrentTransformationPKInformation with the IAsyncResult
        /// handed back here.
        /// </summary>
        public System.IAsyncResult BeginGetCurrentTransformationPKInformation(string SerializedSynchronizedPKBrandVersionInfoList, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCurrentTransformationPKInformation", new object[] {
                        SerializedSynchronizedPKBrandVersionInfoList}, callback, asyncState);
        }
        
        /// <summary>
        /// Needs the IAsyncResult from the matching Begin call. An exception from the remote call
        /// is raised here rather than in Begin. The out value comes from the same result position
        /// the blocking form uses.
        /// </summary>
        public ReturnCodes EndGetCurrentTransformationPKInformation(System.IAsyncResult asyncResult, out string SerializedSynchronizedPKBrandVersionInfoList) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedSynchronizedPKBrandVersionInfoList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState, so the completion handler receives no state object to identify
        /// this call.
        /// </summary>
        public void GetCurrentTransformationPKInformationAsync(string SerializedSynchronizedPKBrandVersionInfoList) {
            this.GetCurrentTransformationPKInformationAsync(SerializedSynchronizedPKBrandVersionInfoList, null);
        }
        
        /// <summary>
        /// Same lazy caching of the completion delegate as the other Async methods. The string is
        /// sent, but the service's reply reaches the caller only through the Completed event args,
        /// not through this method.
        /// </summary>
        public void GetCurrentTransformationPKInformationAsync(string SerializedSynchronizedPKBrandVersionInfoList, object userState) {
            if ((this.GetCurrentTransformationPKInformationOperationCompleted == null)) {
                this.GetCurrentTransformationPKInformationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentTransformationPKInformationOperationCompleted);
            }
            this.InvokeAsync("GetCurrentTransformationPKInformation", new object[] {
                        SerializedSynchronizedPKBrandVersionInfoList}, this.GetCurrentTransformationPKInformationOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the raw completion data in
        /// GetCurrentTransformationPKInformationCompletedEventArgs. It does nothing when no handler
        /// is attached.
        /// </summary>
        private void OnGetCurrentTransformationPKInformationOperationCompleted(object arg) {
            if ((this.GetCurrentTransformationPKInformationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentTransformationPKInformationCompleted(this, new GetCurrentTransformationPKInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentConfiguratorVersion", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, System.Guid configuratorID, System.Guid UserID) {
            // Both ref values go out with the request as they stand. configuratorID and UserID are
            // input only.
            object[] results = this.Invoke("GetCurrentConfiguratorVersion", new object[] {
                        configuratorVersion,
                        workingPath,
                        configuratorID,
                        UserID});
            // Result positions follow the ref parameters in signature order: 1 is
            // configuratorVersion and 2 is workingPath. The input-only Guids have no slot in the
            // reply.
            configuratorVersion = ((int)(results[1]));
            workingPath = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Sends the current configuratorVersion and workingPath as well, since they are ref in the
        /// blocking form. The updated values come back only through
        /// EndGetCurrentConfiguratorVersion.
        /// </summary>
        public System.IAsyncResult BeginGetCurrentConfiguratorVersion(int configuratorVersion, string workingPath, System.Guid configuratorID, System.Guid UserID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCurrentConfiguratorVersion", new object[] {
                        configuratorVersion,
                        workingPath,
                        configuratorID,
                        UserID}, callback, asyncState);
        }
        
        /// <summary>
        /// The out parameters mirror the ref parameters of GetCurrentConfiguratorVersion and read
        /// the same result positions. Changing the contract means editing both methods together.
        /// </summary>
        public ReturnCodes EndGetCurrentConfiguratorVersion(System.IAsyncResult asyncResult, out int configuratorVersion, out string workingPath) {
            object[] results = this.EndInvoke(asyncResult);
            configuratorVersion = ((int)(results[1]));
            workingPath = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through
        /// GetCurrentConfiguratorVersionCompleted.
        /// </summary>
        public void GetCurrentConfiguratorVersionAsync(int configuratorVersion, string workingPath, System.Guid configuratorID, System.Guid UserID) {
            this.GetCurrentConfiguratorVersionAsync(configuratorVersion, workingPath, configuratorID, UserID, null);
        }
        
        /// <summary>
        /// The delegate is cached on first use. The same four values and the same order as the
        /// blocking call are required, because the base class looks up
        /// GetCurrentConfiguratorVersion's metadata by name.
        /// </summary>
        public void GetCurrentConfiguratorVersionAsync(int configuratorVersion, string workingPath, System.Guid configuratorID, System.Guid UserID, object userState) {
            if ((this.GetCurrentConfiguratorVersionOperationCompleted == null)) {
                this.GetCurrentConfiguratorVersionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentConfiguratorVersionOperationCompleted);
            }
            this.InvokeAsync("GetCurrentConfiguratorVersion", new object[] {
                        configuratorVersion,
                        workingPath,
                        configuratorID,
                        UserID}, this.GetCurrentConfiguratorVersionOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards completion to GetCurrentConfiguratorVersionCompleted when a handler is
        /// subscribed. Otherwise the reply is dropped.
        /// </summary>
        private void OnGetCurrentConfiguratorVersionOperationCompleted(object arg) {
            if ((this.GetCurrentConfiguratorVersionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentConfiguratorVersionCompleted(this, new GetCurrentConfiguratorVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentPKVersion", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentPKVersion(ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK) {
            // pkVersion is the only ref value. configuratorID, UserID and the CheckTestPK flag are
            // sent as plain inputs.
            object[] results = this.Invoke("GetCurrentPKVersion", new object[] {
                        pkVersion,
                        configuratorID,
                        UserID,
                        CheckTestPK});
            // Example: a call with pkVersion 0 sends 0. If the reply carries 12, the caller's
            // variable holds 12 afterwards. On an exception it stays 0.
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts GetCurrentPKVersion without blocking. The new pkVersion comes back only from
        /// EndGetCurrentPKVersion.
        /// </summary>
        public System.IAsyncResult BeginGetCurrentPKVersion(int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCurrentPKVersion", new object[] {
                        pkVersion,
                        configuratorID,
                        UserID,
                        CheckTestPK}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the same result slot as the blocking form; element 0 is still the return code.
        /// </summary>
        public ReturnCodes EndGetCurrentPKVersion(System.IAsyncResult asyncResult, out int pkVersion) {
            object[] results = this.EndInvoke(asyncResult);
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetCurrentPKVersionCompleted.
        /// </summary>
        public void GetCurrentPKVersionAsync(int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK) {
            this.GetCurrentPKVersionAsync(pkVersion, configuratorID, UserID, CheckTestPK, null);
        }
        
        /// <summary>
        /// Lazily builds and caches the completion delegate, then starts the call under the name
        /// GetCurrentPKVersion so the base class uses that method's serialization rules.
        /// </summary>
        public void GetCurrentPKVersionAsync(int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, object userState) {
            if ((this.GetCurrentPKVersionOperationCompleted == null)) {
                this.GetCurrentPKVersionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentPKVersionOperationCompleted);
            }
            this.InvokeAsync("GetCurrentPKVersion", new object[] {
                        pkVersion,
                        configuratorID,
                        UserID,
                        CheckTestPK}, this.GetCurrentPKVersionOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetCurrentPKVersionCompleted only if something is subscribed. Errors travel in
        /// the event args rather than being thrown here.
        /// </summary>
        private void OnGetCurrentPKVersionOperationCompleted(object arg) {
            if ((this.GetCurrentPKVersionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentPKVersionCompleted(this, new GetCurrentPKVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentPKVersion2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentPKVersion2(ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK) {
            // Same shape as GetCurrentPKVersion, with CheckServerPK as a fifth input. It is a
            // separate operation name, so choosing between the two methods changes which remote
            // method runs.
            object[] results = this.Invoke("GetCurrentPKVersion2", new object[] {
                        pkVersion,
                        configuratorID,
                        UserID,
                        CheckTestPK,
                        CheckServerPK});
            // Only pkVersion comes back, at position 1. Neither flag is returned.
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Sends all five values; the updated pkVersion is read later through
        /// EndGetCurrentPKVersion2.
        /// </summary>
        public System.IAsyncResult BeginGetCurrentPKVersion2(int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCurrentPKVersion2", new object[] {
                        pkVersion,
                        configuratorID,
                        UserID,
                        CheckTestPK,
                        CheckServerPK}, callback, asyncState);
        }
        
        /// <summary>
        /// Pairs with BeginGetCurrentPKVersion2. It returns the code and the new pkVersion from the
        /// same slots the blocking call uses.
        /// </summary>
        public ReturnCodes EndGetCurrentPKVersion2(System.IAsyncResult asyncResult, out int pkVersion) {
            object[] results = this.EndInvoke(asyncResult);
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetCurrentPKVersion2Completed.
        /// </summary>
        public void GetCurrentPKVersion2Async(int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK) {
            this.GetCurrentPKVersion2Async(pkVersion, configuratorID, UserID, CheckTestPK, CheckServerPK, null);
        }
        
        /// <summary>
        /// The completion delegate is cached in its own field, separate from GetCurrentPKVersion's,
        /// so each operation's event fires only for its own calls.
        /// </summary>
        public void GetCurrentPKVersion2Async(int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK, object userState) {
            if ((this.GetCurrentPKVersion2OperationCompleted == null)) {
                this.GetCurrentPKVersion2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentPKVersion2OperationCompleted);
            }
            this.InvokeAsync("GetCurrentPKVersion2", new object[] {
                        pkVersion,
                        configuratorID,
                        UserID,
                        CheckTestPK,
                        CheckServerPK}, this.GetCurrentPKVersion2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the completion data for GetCurrentPKVersion2Completed and skips the work when
        /// there are no subscribers.
        /// </summary>
        private void OnGetCurrentPKVersion2OperationCompleted(object arg) {
            if ((this.GetCurrentPKVersion2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentPKVersion2Completed(this, new GetCurrentPKVersion2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Unlike the other operations here, this header has the default In direction. The header
        /// is sent with the request, but no header from the response is written back into
        /// ZALDETIASoapHeaderValue.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentPKVersionForBrands", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentPKVersionForBrands(ref int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID) {
            // brandList is one string, unlike the int array taken by
            // GetCurrentConfiguratorPKInformationAsync. Nothing here checks its format before it
            // is sent.
            object[] results = this.Invoke("GetCurrentPKVersionForBrands", new object[] {
                        pkVersion,
                        brandList,
                        configuratorID,
                        UserID});
            // Only pkVersion is read back. Because this operation's header is In only, the reply's
            // header leaves ZALDETIASoapHeaderValue as it was.
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts GetCurrentPKVersionForBrands without blocking; the updated pkVersion is read
        /// through EndGetCurrentPKVersionForBrands.
        /// </summary>
        public System.IAsyncResult BeginGetCurrentPKVersionForBrands(int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCurrentPKVersionForBrands", new object[] {
                        pkVersion,
                        brandList,
                        configuratorID,
                        UserID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the code from element 0 and pkVersion from element 1, the same as the blocking
        /// form.
        /// </summary>
        public ReturnCodes EndGetCurrentPKVersionForBrands(System.IAsyncResult asyncResult, out int pkVersion) {
            object[] results = this.EndInvoke(asyncResult);
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through
        /// GetCurrentPKVersionForBrandsCompleted.
        /// </summary>
        public void GetCurrentPKVersionForBrandsAsync(int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID) {
            this.GetCurrentPKVersionForBrandsAsync(pkVersion, brandList, configuratorID, UserID, null);
        }
        
        /// <summary>
        /// Caches the delegate on first use and sends the four values in the blocking method's
        /// parameter order.
        /// </summary>
        public void GetCurrentPKVersionForBrandsAsync(int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID, object userState) {
            if ((this.GetCurrentPKVersionForBrandsOperationCompleted == null)) {
                this.GetCurrentPKVersionForBrandsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentPKVersionForBrandsOperationCompleted);
            }
            this.InvokeAsync("GetCurrentPKVersionForBrands", new object[] {
                        pkVersion,
                        brandList,
                        configuratorID,
                        UserID}, this.GetCurrentPKVersionForBrandsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Hands the result to GetCurrentPKVersionForBrandsCompleted when a handler is attached.
        /// </summary>
        private void OnGetCurrentPKVersionForBrandsOperationCompleted(object arg) {
            if ((this.GetCurrentPKVersionForBrandsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCurrentPKVersionForBrandsCompleted(this, new GetCurrentPKVersionForBrandsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKVersion", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKVersion(ref System.Guid configuratorID, ref string workingPath, ref int configuratorVersion, ref int pkVersion, System.Guid versionID, ref int LocalDataAccessType, ref int PKType) {
            // versionID is the fifth value sent but is input only. The other six parameters are
            // ref and come back in positions 1 to 6, skipping versionID.
            object[] results = this.Invoke("GetPKVersion", new object[] {
                        configuratorID,
                        workingPath,
                        configuratorVersion,
                        pkVersion,
                        versionID,
                        LocalDataAccessType,
                        PKType});
            // These assignments run only after Invoke returns, so on an exception all six ref
            // variables keep their input values.
            configuratorID = ((System.Guid)(results[1]));
            workingPath = ((string)(results[2]));
            configuratorVersion = ((int)(results[3]));
            pkVersion = ((int)(results[4]));
            // LocalDataAccessType and PKType are carried as plain ints. No range or enum check is
            // made on this side.
            LocalDataAccessType = ((int)(results[5]));
            PKType = ((int)(results[6]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Sends all seven values, including the current values of the parameters that are ref in
        /// the blocking form.
        /// </summary>
        public System.IAsyncResult BeginGetPKVersion(System.Guid configuratorID, string workingPath, int configuratorVersion, int pkVersion, System.Guid versionID, int LocalDataAccessType, int PKType, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPKVersion", new object[] {
                        configuratorID,
                        workingPath,
                        configuratorVersion,
                        pkVersion,
                        versionID,
                        LocalDataAccessType,
                        PKType}, callback, asyncState);
        }
        
        /// <summary>
        /// Six out values read from positions 1 to 6, matching GetPKVersion. versionID has no out
        /// counterpart because it is never returned.
        /// </summary>
        public ReturnCodes EndGetPKVersion(System.IAsyncResult asyncResult, out System.Guid configuratorID, out string workingPath, out int configuratorVersion, out int pkVersion, out int LocalDataAccessType, out int PKType) {
            object[] results = this.EndInvoke(asyncResult);
            configuratorID = ((System.Guid)(results[1]));
            workingPath = ((string)(results[2]));
            configuratorVersion = ((int)(results[3]));
            pkVersion = ((int)(results[4]));
            LocalDataAccessType = ((int)(results[5]));
            PKType = ((int)(results[6]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetPKVersionCompleted.
        /// </summary>
        public void GetPKVersionAsync(System.Guid configuratorID, string workingPath, int configuratorVersion, int pkVersion, System.Guid versionID, int LocalDataAccessType, int PKType) {
            this.GetPKVersionAsync(configuratorID, workingPath, configuratorVersion, pkVersion, versionID, LocalDataAccessType, PKType, null);
        }
        
        /// <summary>
        /// Caches the completion delegate and sends the seven values in the blocking method's
        /// order, so positional serialization lines up.
        /// </summary>
        public void GetPKVersionAsync(System.Guid configuratorID, string workingPath, int configuratorVersion, int pkVersion, System.Guid versionID, int LocalDataAccessType, int PKType, object userState) {
            if ((this.GetPKVersionOperationCompleted == null)) {
                this.GetPKVersionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKVersionOperationCompleted);
            }
            this.InvokeAsync("GetPKVersion", new object[] {
                        configuratorID,
                        workingPath,
                        configuratorVersion,
                        pkVersion,
                        versionID,
                        LocalDataAccessType,
                        PKType}, this.GetPKVersionOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards completion to GetPKVersionCompleted; without a subscriber the reply is
        /// discarded.
        /// </summary>
        private void OnGetPKVersionOperationCompleted(object arg) {
            if ((this.GetPKVersionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPKVersionCompleted(this, new GetPKVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKVersion2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKVersion2(ref string VersionXML, System.Guid versionID) {
            // VersionXML goes out and comes back as a single string. versionID is input only.
            object[] results = this.Invoke("GetPKVersion2", new object[] {
                        VersionXML,
                        versionID});
            // The returned XML replaces the caller's string. If Invoke throws, the caller keeps
            // the string it sent.
            VersionXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The current VersionXML is sent too. The replacement is available only through
        /// EndGetPKVersion2.
        /// </summary>
        public System.IAsyncResult BeginGetPKVersion2(string VersionXML, System.Guid versionID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPKVersion2", new object[] {
                        VersionXML,
                        versionID}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the XML from position 1 and the code from position 0.
        /// </summary>
        public ReturnCodes EndGetPKVersion2(System.IAsyncResult asyncResult, out string VersionXML) {
            object[] results = this.EndInvoke(asyncResult);
            VersionXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetPKVersion2Completed.
        /// </summary>
        public void GetPKVersion2Async(string VersionXML, System.Guid versionID) {
            this.GetPKVersion2Async(VersionXML, versionID, null);
        }
        
        /// <summary>
        /// Lazily creates the delegate and starts the call with the same two values as the blocking
        /// form.
        /// </summary>
        public void GetPKVersion2Async(string VersionXML, System.Guid versionID, object userState) {
            if ((this.GetPKVersion2OperationCompleted == null)) {
                this.GetPKVersion2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKVersion2OperationCompleted);
            }
            this.InvokeAsync("GetPKVersion2", new object[] {
                        VersionXML,
                        versionID}, this.GetPKVersion2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetPKVersion2Completed when a handler is attached.
        /// </summary>
        private void OnGetPKVersion2OperationCompleted(object arg) {
            if ((this.GetPKVersion2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPKVersion2Completed(this, new GetPKVersion2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetVersionID(ref System.Guid versionID, ref string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, ref int LocalDataAccessType, ref int PKType) {
            // Seven values are sent, but configuratorID, configuratorVersion and pkVersion are
            // input only. The reply therefore holds four values after the return code.
            object[] results = this.Invoke("GetVersionID", new object[] {
                        versionID,
                        workingPath,
                        configuratorID,
                        configuratorVersion,
                        pkVersion,
                        LocalDataAccessType,
                        PKType});
            // Result positions skip the input-only parameters: 1 is versionID, 2 is workingPath, 3
            // is LocalDataAccessType and 4 is PKType. Reading by declaration index instead would
            // pick the wrong elements.
            versionID = ((System.Guid)(results[1]));
            workingPath = ((string)(results[2]));
            LocalDataAccessType = ((int)(results[3]));
            PKType = ((int)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Sends all seven values; the four updated ones come back only through EndGetVersionID.
        /// </summary>
        public System.IAsyncResult BeginGetVersionID(System.Guid versionID, string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, int LocalDataAccessType, int PKType, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVersionID", new object[] {
                        versionID,
                        workingPath,
                        configuratorID,
                        configuratorVersion,
                        pkVersion,
                        LocalDataAccessType,
                        PKType}, callback, asyncState);
        }
        
        /// <summary>
        /// Out parameters follow the same skipped-position layout as GetVersionID, positions 1 to
        /// 4.
        /// </summary>
        public ReturnCodes EndGetVersionID(System.IAsyncResult asyncResult, out System.Guid versionID, out string workingPath, out int LocalDataAccessType, out int PKType) {
            object[] results = this.EndInvoke(asyncResult);
            versionID = ((System.Guid)(results[1]));
            workingPath = ((string)(results[2]));
            LocalDataAccessType = ((int)(results[3]));
            PKType = ((int)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetVersionIDCompleted.
        /// </summary>
        public void GetVersionIDAsync(System.Guid versionID, string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, int LocalDataAccessType, int PKType) {
            this.GetVersionIDAsync(versionID, workingPath, configuratorID, configuratorVersion, pkVersion, LocalDataAccessType, PKType, null);
        }
        
        /// <summary>
        /// Caches the delegate and starts GetVersionID with its seven values in declaration order.
        /// </summary>
        public void GetVersionIDAsync(System.Guid versionID, string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, int LocalDataAccessType, int PKType, object userState) {
            if ((this.GetVersionIDOperationCompleted == null)) {
                this.GetVersionIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetVersionIDOperationCompleted);
            }
            this.InvokeAsync("GetVersionID", new object[] {
                        versionID,
                        workingPath,
                        configuratorID,
                        configuratorVersion,
                        pkVersion,
                        LocalDataAccessType,
                        PKType}, this.GetVersionIDOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps and forwards the completion data to GetVersionIDCompleted.
        /// </summary>
        private void OnGetVersionIDOperationCompleted(object arg) {
            if ((this.GetVersionIDCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetVersionIDCompleted(this, new GetVersionIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionID2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetVersionID2(System.Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, ref string PKDependenciesXML) {
            // The first three values are input only. The four XML strings are ref and map to
            // result positions 1 to 4 in the order listed.
            object[] results = this.Invoke("GetVersionID2", new object[] {
                        configuratorID,
                        configuratorVersion,
                        pkVersion,
                        VersionXML,
                        PKDLLListXML,
                        PKDLLVersionsXML,
                        PKDependenciesXML});
            // Each string is replaced by its own reply element. Swapping two of these lines would
            // silently exchange the returned XML documents.
            VersionXML = ((string)(results[1]));
            PKDLLListXML = ((string)(results[2]));
            PKDLLVersionsXML = ((string)(results[3]));
            PKDependenciesXML = ((string)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// All seven values are sent, including the current XML strings, although only the End
        /// method hands back the replacements.
        /// </summary>
        public System.IAsyncResult BeginGetVersionID2(System.Guid configuratorID, int configuratorVersion, int pkVersion, string VersionXML, string PKDLLListXML, string PKDLLVersionsXML, string PKDependenciesXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVersionID2", new object[] {
                        configuratorID,
                        configuratorVersion,
                        pkVersion,
                        VersionXML,
                        PKDLLListXML,
                        PKDLLVersionsXML,
                        PKDependenciesXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the four XML strings from positions 1 to 4, aligned with GetVersionID2.
        /// </summary>
        public ReturnCodes EndGetVersionID2(System.IAsyncResult asyncResult, out string VersionXML, out string PKDLLListXML, out string PKDLLVersionsXML, out string PKDependenciesXML) {
            object[] results = this.EndInvoke(asyncResult);
            VersionXML = ((string)(results[1]));
            PKDLLListXML = ((string)(results[2]));
            PKDLLVersionsXML = ((string)(results[3]));
            PKDependenciesXML = ((string)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetVersionID2Completed.
        /// </summary>
        public void GetVersionID2Async(System.Guid configuratorID, int configuratorVersion, int pkVersion, string VersionXML, string PKDLLListXML, string PKDLLVersionsXML, string PKDependenciesXML) {
            this.GetVersionID2Async(configuratorID, configuratorVersion, pkVersion, VersionXML, PKDLLListXML, PKDLLVersionsXML, PKDependenciesXML, null);
        }
        
        /// <summary>
        /// Caches the delegate and sends the seven values in the blocking method's order.
        /// </summary>
        public void GetVersionID2Async(System.Guid configuratorID, int configuratorVersion, int pkVersion, string VersionXML, string PKDLLListXML, string PKDLLVersionsXML, string PKDependenciesXML, object userState) {
            if ((this.GetVersionID2OperationCompleted == null)) {
                this.GetVersionID2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetVersionID2OperationCompleted);
            }
            this.InvokeAsync("GetVersionID2", new object[] {
                        configuratorID,
                        configuratorVersion,
                        pkVersion,
                        VersionXML,
                        PKDLLListXML,
                        PKDLLVersionsXML,
                        PKDependenciesXML}, this.GetVersionID2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetVersionID2Completed with the reply when a handler is subscribed.
        /// </summary>
        private void OnGetVersionID2OperationCompleted(object arg) {
            if ((this.GetVersionID2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetVersionID2Completed(this, new GetVersionID2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKVersionInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKVersionInformation(string InputParams, ref string OutputParams) {
            // OutputParams is sent with InputParams because it is ref. Only OutputParams comes
            // back, at position 1.
            object[] results = this.Invoke("GetPKVersionInformation", new object[] {
                        InputParams,
                        OutputParams});
            // On success the caller's OutputParams is overwritten; InputParams is never changed by
            // this call.
            OutputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Both strings are sent; the returned OutputParams is read through
        /// EndGetPKVersionInformation.
        /// </summary>
        public System.IAsyncResult BeginGetPKVersionInformation(string InputParams, string OutputParams, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPKVersionInformation", new object[] {
                        InputParams,
                        OutputParams}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads OutputParams from position 1 and the code from position 0.
        /// </summary>
        public ReturnCodes EndGetPKVersionInformation(System.IAsyncResult asyncResult, out string OutputParams) {
            object[] results = this.EndInvoke(asyncResult);
            OutputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload with a null userState; results arrive through GetPKVersionInformationCompleted.
        /// </summary>
        public void GetPKVersionInformationAsync(string InputParams, string OutputParams) {
            this.GetPKVersionInformationAsync(InputParams, OutputParams, null);
        }
        
        /// <summary>
        /// Caches the completion delegate on first use and starts the call with both strings in the
        /// blocking method's order.
        /// </summary>
        public void GetPKVersionInformationAsync(string InputParams, string OutputParams, object userState) {
            if ((this.GetPKVersionInformationOperationCompleted == null)) {
                this.GetPKVersionInformationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKVersionInformationOperationCompleted);
            }
            this.InvokeAsync("GetPKVersionInformation", new object[] {
                        InputParams,
                        OutputParams}, this.GetPKVersionInformationOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards completion to GetPKVersionInformationCompleted; with no subscriber the result
        /// and any error are dropped.
        /// </summary>
        private void OnGetPKVersionInformationOperationCompleted(object arg) {
            if ((this.GetPKVersionInformationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPKVersionInformationCompleted(this, new GetPKVersionInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
