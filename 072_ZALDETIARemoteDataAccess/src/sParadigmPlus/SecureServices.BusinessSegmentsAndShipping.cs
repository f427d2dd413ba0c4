#pragma warning disable 1591

namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Web.Services;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetShippingBranches", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetShippingBranches(ref string sXML) {
            // Invoke blocks until the reply arrives and throws, for example a SoapException on a
            // SOAP fault, before any assignment below runs, so on failure the caller's sXML
            // variable keeps the value it was sent with.
            object[] results = this.Invoke("GetShippingBranches", new object[] {
                        sXML});
            // sXML is both sent and returned, and the response value replaces the caller's string
            // outright. The reply array is laid out as return value first and then ref and out
            // parameters in declaration order, so the XML is at index 1.
            sXML = ((string)(results[1]));
            // Index 0 is the service method's own result, and it is unboxed into the ReturnCodes
            // enum. Callers should check it as well as the returned XML, since a non-success code
            // arrives as a normal reply rather than as an exception.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetShippingBranches(string sXML, System.AsyncCallback callback, object asyncState) {
            // Begin takes sXML by value because no reply exists yet. The IAsyncResult must later
            // be handed to EndGetShippingBranches to get both the status and the new XML.
            return this.BeginInvoke("GetShippingBranches", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetShippingBranches(System.IAsyncResult asyncResult, out string sXML) {
            // EndInvoke waits if the request is still running and rethrows any exception it
            // raised. It needs the IAsyncResult from the matching BeginGetShippingBranches call.
            object[] results = this.EndInvoke(asyncResult);
            // This uses the same two-slot layout as the blocking call, and because this is an out
            // parameter the caller gets only what the service sent back.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetShippingBranchesAsync(string sXML) {
            // Forwards with a null userState. Use the other overload when overlapping calls must
            // be told apart in the Completed handler or cancelled one by one with CancelAsync.
            this.GetShippingBranchesAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetShippingBranchesAsync(string sXML, object userState) {
            // The callback delegate is created on the first async call and then reused by every
            // later GetShippingBranchesAsync on this instance, which avoids building a new
            // delegate per request.
            if ((this.GetShippingBranchesOperationCompleted == null)) {
                this.GetShippingBranchesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetShippingBranchesOperationCompleted);
            }
            // InvokeAsync returns at once. When the call ends, the callback is posted through the
            // synchronization context captured at this point, so in a UI application the handler
            // runs on the thread that started the call.
            this.InvokeAsync("GetShippingBranches", new object[] {
                        sXML}, this.GetShippingBranchesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Receives the InvokeCompletedEventArgs built by InvokeAsync and passes it on only when
        /// something has subscribed to GetShippingBranchesCompleted. With no subscriber, the reply
        /// and any error are dropped silently.
        /// </summary>
        private void OnGetShippingBranchesOperationCompleted(object arg) {
            if ((this.GetShippingBranchesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are handed over unchanged. After a
                // successful call, Results has the same [status, XML] layout as the blocking
                // method.
                this.GetShippingBranchesCompleted(this, new GetShippingBranchesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientExternalClientSearchUpdateTimeStamp", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientExternalClientSearchUpdateTimeStamp(System.Guid ClientID, out System.DateTime TimeStamp) {
            // Only ClientID is sent. TimeStamp is an out parameter, so the request has no element
            // for it, and its value comes solely from the reply.
            object[] results = this.Invoke("GetClientExternalClientSearchUpdateTimeStamp", new object[] {
                        ClientID});
            // Unboxes the returned time stamp from index 1. Both out values are assigned only
            // after Invoke has returned normally, so a thrown fault leaves the caller with no time
            // stamp.
            TimeStamp = ((System.DateTime)(results[1]));
            // The status code sits at index 0, ahead of the time stamp, as in every other
            // operation here.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientExternalClientSearchUpdateTimeStamp(System.Guid ClientID, System.AsyncCallback callback, object asyncState) {
            // The GUID is boxed into the argument array. The time stamp becomes available only
            // through EndGetClientExternalClientSearchUpdateTimeStamp with the IAsyncResult
            // returned here.
            return this.BeginInvoke("GetClientExternalClientSearchUpdateTimeStamp", new object[] {
                        ClientID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientExternalClientSearchUpdateTimeStamp(System.IAsyncResult asyncResult, out System.DateTime TimeStamp) {
            // Blocks until the matching Begin call completes and rethrows its failure before the
            // time stamp is read.
            object[] results = this.EndInvoke(asyncResult);
            TimeStamp = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientExternalClientSearchUpdateTimeStampAsync(System.Guid ClientID) {
            // Null userState version; the completion event will carry null as its UserState.
            this.GetClientExternalClientSearchUpdateTimeStampAsync(ClientID, null);
        }
        
        /// <remarks/>
        public void GetClientExternalClientSearchUpdateTimeStampAsync(System.Guid ClientID, object userState) {
            // Created once per instance and reused, like the other OperationCompleted callbacks in
            // this class.
            if ((this.GetClientExternalClientSearchUpdateTimeStampOperationCompleted == null)) {
                this.GetClientExternalClientSearchUpdateTimeStampOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientExternalClientSearchUpdateTimeStampOperationCompleted);
            }
            // Sends ClientID alone. The time stamp reaches the caller only through the Completed
            // event's arguments.
            this.InvokeAsync("GetClientExternalClientSearchUpdateTimeStamp", new object[] {
                        ClientID}, this.GetClientExternalClientSearchUpdateTimeStampOperationCompleted, userState);
        }
        
        /// <summary>
        /// This is the bridge between InvokeAsync and the public
        /// GetClientExternalClientSearchUpdateTimeStampCompleted event. Nothing happens if that
        /// event has no handlers.
        /// </summary>
        private void OnGetClientExternalClientSearchUpdateTimeStampOperationCompleted(object arg) {
            if ((this.GetClientExternalClientSearchUpdateTimeStampCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event arguments wrap the raw reply. On success, index 1 of Results holds the
                // DateTime and index 0 holds the status code.
                this.GetClientExternalClientSearchUpdateTimeStampCompleted(this, new GetClientExternalClientSearchUpdateTimeStampCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientExternalClientSearchUpdateTimeStamp2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientExternalClientSearchUpdateTimeStamp2(System.Guid ClientID, int PKVendorID, out System.DateTime TimeStamp) {
            // The array order must follow the parameter order of the service method, ClientID then
            // PKVendorID, because values are serialized by position under those names. Swapping
            // them would put an int where a GUID is expected.
            object[] results = this.Invoke("GetClientExternalClientSearchUpdateTimeStamp2", new object[] {
                        ClientID,
                        PKVendorID});
            // PKVendorID is in-only and is not echoed back. For the two inputs (ClientID,
            // PKVendorID), the reply is [ReturnCodes, TimeStamp].
            TimeStamp = ((System.DateTime)(results[1]));
            // Reading the status is the last step, after the out value has been assigned, so both
            // out results are set whenever this method returns normally.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientExternalClientSearchUpdateTimeStamp2(System.Guid ClientID, int PKVendorID, System.AsyncCallback callback, object asyncState) {
            // Same positional rule as the blocking call: ClientID first, PKVendorID second.
            return this.BeginInvoke("GetClientExternalClientSearchUpdateTimeStamp2", new object[] {
                        ClientID,
                        PKVendorID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientExternalClientSearchUpdateTimeStamp2(System.IAsyncResult asyncResult, out System.DateTime TimeStamp) {
            // The reply layout does not depend on how many inputs were sent, so index 1 is the
            // time stamp here too.
            object[] results = this.EndInvoke(asyncResult);
            TimeStamp = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientExternalClientSearchUpdateTimeStamp2Async(System.Guid ClientID, int PKVendorID) {
            // Forwards with a null userState to the three-argument overload.
            this.GetClientExternalClientSearchUpdateTimeStamp2Async(ClientID, PKVendorID, null);
        }
        
        /// <remarks/>
        public void GetClientExternalClientSearchUpdateTimeStamp2Async(System.Guid ClientID, int PKVendorID, object userState) {
            // Creates the completion callback on first use only. Later calls reuse the delegate
            // stored in GetClientExternalClientSearchUpdateTimeStamp2OperationCompleted.
            if ((this.GetClientExternalClientSearchUpdateTimeStamp2OperationCompleted == null)) {
                this.GetClientExternalClientSearchUpdateTimeStamp2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientExternalClientSearchUpdateTimeStamp2OperationCompleted);
            }
            // Uses the same argument order as the synchronous method. A different order here would
            // send mismatched values under the parameter names.
            this.InvokeAsync("GetClientExternalClientSearchUpdateTimeStamp2", new object[] {
                        ClientID,
                        PKVendorID}, this.GetClientExternalClientSearchUpdateTimeStamp2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetClientExternalClientSearchUpdateTimeStamp2Completed only if it has
        /// subscribers, and otherwise discards the result.
        /// </summary>
        private void OnGetClientExternalClientSearchUpdateTimeStamp2OperationCompleted(object arg) {
            if ((this.GetClientExternalClientSearchUpdateTimeStamp2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw Results array, together with the error, cancellation flag and caller's
                // state, is wrapped for subscribers.
                this.GetClientExternalClientSearchUpdateTimeStamp2Completed(this, new GetClientExternalClientSearchUpdateTimeStamp2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetShippingMethods", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetShippingMethods(ref string sXML) {
            // The request body contains just the sXML string. Whatever filter or shape it carries
            // is interpreted by the service, not here.
            object[] results = this.Invoke("GetShippingMethods", new object[] {
                        sXML});
            // The service's XML replaces the caller's string through the ref parameter.
            sXML = ((string)(results[1]));
            // Status code from slot 0. A fault would have thrown in Invoke before this point.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetShippingMethods(string sXML, System.AsyncCallback callback, object asyncState) {
            // Only the current sXML value is captured. Later changes to the caller's variable do
            // not affect the request already started.
            return this.BeginInvoke("GetShippingMethods", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetShippingMethods(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows a failed request and otherwise splits the reply into status and XML.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetShippingMethodsAsync(string sXML) {
            // Convenience overload with no user state.
            this.GetShippingMethodsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetShippingMethodsAsync(string sXML, object userState) {
            // Lazily builds the callback for GetShippingMethods so repeated async calls share one
            // delegate.
            if ((this.GetShippingMethodsOperationCompleted == null)) {
                this.GetShippingMethodsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetShippingMethodsOperationCompleted);
            }
            // Starts the request without blocking. The outcome arrives through
            // OnGetShippingMethodsOperationCompleted on the captured synchronization context.
            this.InvokeAsync("GetShippingMethods", new object[] {
                        sXML}, this.GetShippingMethodsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Casts the posted object to InvokeCompletedEventArgs, which is the type InvokeAsync
        /// supplies, and forwards it only if GetShippingMethodsCompleted has handlers.
        /// </summary>
        private void OnGetShippingMethodsOperationCompleted(object arg) {
            if ((this.GetShippingMethodsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetShippingMethodsCompleted(this, new GetShippingMethodsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTwoStepCompaniesForClients", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTwoStepCompaniesForClients(System.Guid[] ClientIDs, ref string sXML) {
            // ClientIDs is sent as a repeated GUID element and sXML after it. Only sXML is ref, so
            // the array never comes back.
            object[] results = this.Invoke("GetTwoStepCompaniesForClients", new object[] {
                        ClientIDs,
                        sXML});
            // Worked example: for inputs (ClientIDs, sXML), the reply is [ReturnCodes, sXML], so
            // the XML is at index 1 even though it was the second argument.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetTwoStepCompaniesForClients(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            // Array first and XML second, matching the service method's parameter order.
            return this.BeginInvoke("GetTwoStepCompaniesForClients", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetTwoStepCompaniesForClients(System.IAsyncResult asyncResult, out string sXML) {
            // Waits for and completes the call started by BeginGetTwoStepCompaniesForClients and
            // rethrows its error if one occurred.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTwoStepCompaniesForClientsAsync(System.Guid[] ClientIDs, string sXML) {
            // Passes a null userState along with both inputs.
            this.GetTwoStepCompaniesForClientsAsync(ClientIDs, sXML, null);
        }
        
        /// <remarks/>
        public void GetTwoStepCompaniesForClientsAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            // Builds the callback on the first async call and keeps it for later ones.
            if ((this.GetTwoStepCompaniesForClientsOperationCompleted == null)) {
                this.GetTwoStepCompaniesForClientsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTwoStepCompaniesForClientsOperationCompleted);
            }
            // The ClientIDs array object is placed in the argument array as it is. If the caller
            // changes its contents before the request is serialized, the changed values may be
            // sent.
            this.InvokeAsync("GetTwoStepCompaniesForClients", new object[] {
                        ClientIDs,
                        sXML}, this.GetTwoStepCompaniesForClientsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the completed call to GetTwoStepCompaniesForClientsCompleted only when a
        /// handler is attached.
        /// </summary>
        private void OnGetTwoStepCompaniesForClientsOperationCompleted(object arg) {
            if ((this.GetTwoStepCompaniesForClientsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTwoStepCompaniesForClientsCompleted(this, new GetTwoStepCompaniesForClientsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetShippingZones", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetShippingZones(ref string sXML) {
            // Single in-out XML argument, the same pattern as GetShippingBranches and
            // GetShippingMethods.
            object[] results = this.Invoke("GetShippingZones", new object[] {
                        sXML});
            // Replaces the caller's sXML with the zones XML from the response.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetShippingZones(string sXML, System.AsyncCallback callback, object asyncState) {
            // Starts the request and returns the handle needed by EndGetShippingZones.
            return this.BeginInvoke("GetShippingZones", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetShippingZones(System.IAsyncResult asyncResult, out string sXML) {
            // Completes the request, and any exception from it surfaces here rather than in Begin.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetShippingZonesAsync(string sXML) {
            // No-state overload; the Completed event will report a null UserState.
            this.GetShippingZonesAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetShippingZonesAsync(string sXML, object userState) {
            // One callback delegate per instance is built here on first need.
            if ((this.GetShippingZonesOperationCompleted == null)) {
                this.GetShippingZonesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetShippingZonesOperationCompleted);
            }
            // Queues the zones request. Control returns to the caller before the reply arrives.
            this.InvokeAsync("GetShippingZones", new object[] {
                        sXML}, this.GetShippingZonesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetShippingZonesCompleted with the wrapped reply when a handler exists, and
        /// otherwise does nothing.
        /// </summary>
        private void OnGetShippingZonesOperationCompleted(object arg) {
            if ((this.GetShippingZonesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetShippingZonesCompleted(this, new GetShippingZonesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetBusinessSegments", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetBusinessSegments(ref string sXML, System.Guid UserID, string PassWord) {
            // UserID and PassWord follow sXML as ordinary elements of the request body. Both are
            // in-only, so the reply still has just two slots.
            object[] results = this.Invoke("GetBusinessSegments", new object[] {
                        sXML,
                        UserID,
                        PassWord});
            // Worked example: for inputs (sXML, UserID, PassWord), the reply is [ReturnCodes,
            // sXML], so index 1 is the updated XML, not the user ID.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetBusinessSegments(string sXML, System.Guid UserID, string PassWord, System.AsyncCallback callback, object asyncState) {
            // Keeps the same three-argument order as the blocking call, because the service reads
            // the values by position.
            return this.BeginInvoke("GetBusinessSegments", new object[] {
                        sXML,
                        UserID,
                        PassWord}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetBusinessSegments(System.IAsyncResult asyncResult, out string sXML) {
            // Only the XML and status come back. The credentials passed to Begin are not part of
            // the reply.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetBusinessSegmentsAsync(string sXML, System.Guid UserID, string PassWord) {
            // Forwards the three inputs with a null userState.
            this.GetBusinessSegmentsAsync(sXML, UserID, PassWord, null);
        }
        
        /// <remarks/>
        public void GetBusinessSegmentsAsync(string sXML, System.Guid UserID, string PassWord, object userState) {
            // Builds the business-segments completion callback the first time it is needed.
            if ((this.GetBusinessSegmentsOperationCompleted == null)) {
                this.GetBusinessSegmentsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetBusinessSegmentsOperationCompleted);
            }
            // Sends XML, user ID and password in the same order as GetBusinessSegments.
            this.InvokeAsync("GetBusinessSegments", new object[] {
                        sXML,
                        UserID,
                        PassWord}, this.GetBusinessSegmentsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Hands the reply to GetBusinessSegmentsCompleted subscribers, if any exist.
        /// </summary>
        private void OnGetBusinessSegmentsOperationCompleted(object arg) {
            if ((this.GetBusinessSegmentsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetBusinessSegmentsCompleted(this, new GetBusinessSegmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserBusinessSegments", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserBusinessSegments(ref string sXML, System.Guid UserID, string PassWord) {
            // Same argument shape as GetBusinessSegments, but it invokes a different service
            // method by name. Changing this string changes which operation is called.
            object[] results = this.Invoke("GetUserBusinessSegments", new object[] {
                        sXML,
                        UserID,
                        PassWord});
            // The user-specific XML replaces the caller's sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserBusinessSegments(string sXML, System.Guid UserID, string PassWord, System.AsyncCallback callback, object asyncState) {
            // Captures the XML, user ID and password at the moment of the call.
            return this.BeginInvoke("GetUserBusinessSegments", new object[] {
                        sXML,
                        UserID,
                        PassWord}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserBusinessSegments(System.IAsyncResult asyncResult, out string sXML) {
            // Completes the matching Begin call and rethrows on failure before reading the reply.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserBusinessSegmentsAsync(string sXML, System.Guid UserID, string PassWord) {
            // Null userState overload.
            this.GetUserBusinessSegmentsAsync(sXML, UserID, PassWord, null);
        }
        
        /// <remarks/>
        public void GetUserBusinessSegmentsAsync(string sXML, System.Guid UserID, string PassWord, object userState) {
            // Creates the callback for GetUserBusinessSegments once per instance.
            if ((this.GetUserBusinessSegmentsOperationCompleted == null)) {
                this.GetUserBusinessSegmentsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserBusinessSegmentsOperationCompleted);
            }
            // The argument order must match GetUserBusinessSegments, or values would be serialized
            // under the wrong element names.
            this.InvokeAsync("GetUserBusinessSegments", new object[] {
                        sXML,
                        UserID,
                        PassWord}, this.GetUserBusinessSegmentsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetUserBusinessSegmentsCompleted only when it has a handler.
        /// </summary>
        private void OnGetUserBusinessSegmentsOperationCompleted(object arg) {
            if ((this.GetUserBusinessSegmentsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserBusinessSegmentsCompleted(this, new GetUserBusinessSegmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserBusinessSegmentsVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserBusinessSegmentsVersioned(string serializedInput, out string serializedOutput) {
            // The InOut header attribute makes Invoke send the ZALDETIASoapHeaderValue member as a
            // SOAP header and then overwrite that member with the header from the response. Read
            // it after this call returns, not before.
            object[] results = this.Invoke("GetUserBusinessSegmentsVersioned", new object[] {
                        serializedInput});
            // Unlike the sXML methods, input and output are separate strings. serializedInput is
            // never overwritten, and results[1] is a new value for serializedOutput.
            serializedOutput = ((string)(results[1]));
            // The status code is read after the output string, at index 0 as in every other reply.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserBusinessSegmentsVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Only serializedInput goes into the request array, since serializedOutput exists only
            // on the End side.
            return this.BeginInvoke("GetUserBusinessSegmentsVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserBusinessSegmentsVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            object[] results = this.EndInvoke(asyncResult);
            // The reply is in serializedOutput, and the updated header is in
            // ZALDETIASoapHeaderValue once EndInvoke has returned.
            serializedOutput = ((string)(results[1]));
            // Status from slot 0, taken once the output string has been assigned.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserBusinessSegmentsVersionedAsync(string serializedInput) {
            // Forwards with a null userState.
            this.GetUserBusinessSegmentsVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetUserBusinessSegmentsVersionedAsync(string serializedInput, object userState) {
            // Lazily creates the callback for the versioned business-segments call.
            if ((this.GetUserBusinessSegmentsVersionedOperationCompleted == null)) {
                this.GetUserBusinessSegmentsVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserBusinessSegmentsVersionedOperationCompleted);
            }
            // The single input string is the only element of the argument array.
            this.InvokeAsync("GetUserBusinessSegmentsVersioned", new object[] {
                        serializedInput}, this.GetUserBusinessSegmentsVersionedOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes the finished call to GetUserBusinessSegmentsVersionedCompleted subscribers and
        /// drops it if there are none.
        /// </summary>
        private void OnGetUserBusinessSegmentsVersionedOperationCompleted(object arg) {
            if ((this.GetUserBusinessSegmentsVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserBusinessSegmentsVersionedCompleted(this, new GetUserBusinessSegmentsVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOrderTypes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetOrderTypes(ref string sXML) {
            // Single in-out XML argument, with no credentials in the request.
            object[] results = this.Invoke("GetOrderTypes", new object[] {
                        sXML});
            // The order-types XML from the reply replaces the caller's string.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetOrderTypes(string sXML, System.AsyncCallback callback, object asyncState) {
            // Returns the handle that EndGetOrderTypes needs.
            return this.BeginInvoke("GetOrderTypes", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetOrderTypes(System.IAsyncResult asyncResult, out string sXML) {
            // Blocks until the call finishes and rethrows any failure.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetOrderTypesAsync(string sXML) {
            // Convenience overload with a null userState.
            this.GetOrderTypesAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetOrderTypesAsync(string sXML, object userState) {
            // Builds the order-types callback on first use.
            if ((this.GetOrderTypesOperationCompleted == null)) {
                this.GetOrderTypesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetOrderTypesOperationCompleted);
            }
            // Starts the call and returns at once.
            this.InvokeAsync("GetOrderTypes", new object[] {
                        sXML}, this.GetOrderTypesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetOrderTypesCompleted if a handler is attached.
        /// </summary>
        private void OnGetOrderTypesOperationCompleted(object arg) {
            if ((this.GetOrderTypesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetOrderTypesCompleted(this, new GetOrderTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSecuritySettings", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSecuritySettings(System.Guid applicationID, ref string sXML) {
            // applicationID comes first and sXML second, matching the service method. Only sXML is
            // ref, so the GUID is not returned.
            object[] results = this.Invoke("GetSecuritySettings", new object[] {
                        applicationID,
                        sXML});
            // Worked example: for inputs (applicationID, sXML), the reply is [ReturnCodes, sXML],
            // so the settings XML is at index 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetSecuritySettings(System.Guid applicationID, string sXML, System.AsyncCallback callback, object asyncState) {
            // Same positional order as the blocking call: application GUID, then XML.
            return this.BeginInvoke("GetSecuritySettings", new object[] {
                        applicationID,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetSecuritySettings(System.IAsyncResult asyncResult, out string sXML) {
            // Completes the call and splits the reply into XML and status.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetSecuritySettingsAsync(System.Guid applicationID, string sXML) {
            // Null userState overload that keeps the two inputs in order.
            this.GetSecuritySettingsAsync(applicationID, sXML, null);
        }
        
        /// <remarks/>
        public void GetSecuritySettingsAsync(System.Guid applicationID, string sXML, object userState) {
            // Creates the callback for GetSecuritySettings once per instance.
            if ((this.GetSecuritySettingsOperationCompleted == null)) {
                this.GetSecuritySettingsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSecuritySettingsOperationCompleted);
            }
            // applicationID must stay ahead of sXML here as well.
            this.InvokeAsync("GetSecuritySettings", new object[] {
                        applicationID,
                        sXML}, this.GetSecuritySettingsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the result to GetSecuritySettingsCompleted subscribers.
        /// </summary>
        private void OnGetSecuritySettingsOperationCompleted(object arg) {
            if ((this.GetSecuritySettingsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSecuritySettingsCompleted(this, new GetSecuritySettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSecuritySettings2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSecuritySettings2(ref string sXML) {
            // Takes no separate application GUID; whatever selection is needed has to travel
            // inside sXML.
            object[] results = this.Invoke("GetSecuritySettings2", new object[] {
                        sXML});
            // The reply XML replaces the caller's string.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetSecuritySettings2(string sXML, System.AsyncCallback callback, object asyncState) {
            // Starts the request for GetSecuritySettings2 with only the XML.
            return this.BeginInvoke("GetSecuritySettings2", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetSecuritySettings2(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows a failed request and otherwise returns the status and new XML.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetSecuritySettings2Async(string sXML) {
            // Forwards with a null userState.
            this.GetSecuritySettings2Async(sXML, null);
        }
        
        /// <remarks/>
        public void GetSecuritySettings2Async(string sXML, object userState) {
            // Builds this operation's callback on first use and reuses it afterwards.
            if ((this.GetSecuritySettings2OperationCompleted == null)) {
                this.GetSecuritySettings2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSecuritySettings2OperationCompleted);
            }
            // Queues the call, and completion goes through
            // OnGetSecuritySettings2OperationCompleted.
            this.InvokeAsync("GetSecuritySettings2", new object[] {
                        sXML}, this.GetSecuritySettings2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetSecuritySettings2Completed only if it has subscribers.
        /// </summary>
        private void OnGetSecuritySettings2OperationCompleted(object arg) {
            if ((this.GetSecuritySettings2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSecuritySettings2Completed(this, new GetSecuritySettings2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomLineTypes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCustomLineTypes(ref string sXML, System.Guid UserID, string PassWord) {
            // Same credential-carrying shape as GetBusinessSegments: XML, then user ID, then
            // password, with only the XML returned.
            object[] results = this.Invoke("GetCustomLineTypes", new object[] {
                        sXML,
                        UserID,
                        PassWord});
            // The line-types XML from the response replaces the caller's sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCustomLineTypes(string sXML, System.Guid UserID, string PassWord, System.AsyncCallback callback, object asyncState) {
            // Keeps the three inputs in service order.
            return this.BeginInvoke("GetCustomLineTypes", new object[] {
                        sXML,
                        UserID,
                        PassWord}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetCustomLineTypes(System.IAsyncResult asyncResult, out string sXML) {
            // Completes the matching Begin call and reads slot 1 for the XML.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetCustomLineTypesAsync(string sXML, System.Guid UserID, string PassWord) {
            // Null userState version of the four-argument overload.
            this.GetCustomLineTypesAsync(sXML, UserID, PassWord, null);
        }
        
        /// <remarks/>
        public void GetCustomLineTypesAsync(string sXML, System.Guid UserID, string PassWord, object userState) {
            // Creates the custom-line-types callback on first use.
            if ((this.GetCustomLineTypesOperationCompleted == null)) {
                this.GetCustomLineTypesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCustomLineTypesOperationCompleted);
            }
            // Sends the same three values, in the same order, as the blocking call.
            this.InvokeAsync("GetCustomLineTypes", new object[] {
                        sXML,
                        UserID,
                        PassWord}, this.GetCustomLineTypesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the reply and raises GetCustomLineTypesCompleted when it has a handler.
        /// </summary>
        private void OnGetCustomLineTypesOperationCompleted(object arg) {
            if ((this.GetCustomLineTypesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCustomLineTypesCompleted(this, new GetCustomLineTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomLineTypesVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCustomLineTypesVersioned(string serializedInput, out string serializedOutput) {
            // This call exchanges headers the same way as GetUserBusinessSegmentsVersioned.
            // ZALDETIASoapHeaderValue goes out with the request and is replaced by the response
            // header, so concurrent versioned calls on one instance share and overwrite the same
            // member.
            object[] results = this.Invoke("GetCustomLineTypesVersioned", new object[] {
                        serializedInput});
            // As with the other versioned call, the output comes back in a separate string, and
            // serializedInput is left unchanged.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCustomLineTypesVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Only the serialized input goes into the request array.
            return this.BeginInvoke("GetCustomLineTypesVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetCustomLineTypesVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // EndInvoke blocks until the request finishes and rethrows its error before the output
            // string is read.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetCustomLineTypesVersionedAsync(string serializedInput) {
            // Forwards with a null userState to the two-argument overload.
            this.GetCustomLineTypesVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetCustomLineTypesVersionedAsync(string serializedInput, object userState) {
            // Builds the callback for the versioned custom-line-types call once and stores it for
            // later calls.
            if ((this.GetCustomLineTypesVersionedOperationCompleted == null)) {
                this.GetCustomLineTypesVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCustomLineTypesVersionedOperationCompleted);
            }
            // Starts the call without blocking, and the result is delivered through the callback
            // stored just above.
            this.InvokeAsync("GetCustomLineTypesVersioned", new object[] {
                        serializedInput}, this.GetCustomLineTypesVersionedOperationCompleted, userState);
        }
    }
}

#pragma warning restore 1591
