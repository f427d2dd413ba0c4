/*
 * A client-side proxy for a SOAP web service that works with projects, project and quote locks,
 * quote workflow status, dealer vendor purchase-order data, deferred conversion data and dealer
 * integration status. Each operation comes in up to four forms: a blocking call, a Begin/End pair
 * built on IAsyncResult, and an event-based Async call whose completion goes through a private
 * handler that raises a Completed event. Every form passes the operation name and an object array
 * of inputs to the base SoapHttpClientProtocol. The base class returns an object array in which
 * element 0 is the ReturnCodes value and the later elements are the out and ref values, in the
 * order they are declared. The attributed blocking methods carry the SOAP action, the wrapped
 * literal encoding and an in/out ZALDETIASoapHeaderValue header, and the Begin and Async forms
 * find that metadata through the same method name string.
 */
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectLastServerUpdateAndHashcode", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProjectLastServerUpdateAndHashcode(int projectID, out System.DateTime lastServerUpdate, out int hashCode, out bool success) {
            // The base class serializes the inputs by position against this attributed method's
            // parameters, so the array order must match the signature. The call blocks until the
            // response is parsed, and a transport error or SOAP fault surfaces as an exception
            // before any out parameter is set.
            object[] results = this.Invoke("GetProjectLastServerUpdateAndHashcode", new object[] {
                        projectID});
            // Response layout for this operation is [ReturnCodes, lastServerUpdate, hashCode,
            // success], so the indexes here are 1, 2 and 3. Reordering the out parameters in the
            // signature shifts these indexes.
            lastServerUpdate = ((System.DateTime)(results[1]));
            hashCode = ((int)(results[2]));
            success = ((bool)(results[3]));
            // The return code sits at index 0 even though it is read last. Every cast here
            // unboxes, so each element must hold exactly the declared type.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProjectLastServerUpdateAndHashcode(int projectID, System.AsyncCallback callback, object asyncState) {
            // Sends the same request without blocking. The returned handle is the only way to get
            // the result, through EndGetProjectLastServerUpdateAndHashcode; callback and
            // asyncState are given to the base class with it.
            return this.BeginInvoke("GetProjectLastServerUpdateAndHashcode", new object[] {
                        projectID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProjectLastServerUpdateAndHashcode(System.IAsyncResult asyncResult, out System.DateTime lastServerUpdate, out int hashCode, out bool success) {
            // EndInvoke waits if the call started by the matching Begin method has not finished,
            // and it rethrows that call's failure. In that case none of the out values below are
            // assigned.
            object[] results = this.EndInvoke(asyncResult);
            // Same index layout as the blocking form: the timestamp is at 1, the hash code at 2
            // and the success flag at 3.
            lastServerUpdate = ((System.DateTime)(results[1]));
            hashCode = ((int)(results[2]));
            success = ((bool)(results[3]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProjectLastServerUpdateAndHashcodeAsync(int projectID) {
            // Forwards a null userState, so nothing identifies this call in the Completed event
            // arguments or to CancelAsync.
            this.GetProjectLastServerUpdateAndHashcodeAsync(projectID, null);
        }
        
        /// <remarks/>
        public void GetProjectLastServerUpdateAndHashcodeAsync(int projectID, object userState) {
            // The SendOrPostCallback is created on the first event-based call and kept in the
            // field. Every later call on this instance reuses it instead of allocating a new
            // delegate.
            if ((this.GetProjectLastServerUpdateAndHashcodeOperationCompleted == null)) {
                this.GetProjectLastServerUpdateAndHashcodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProjectLastServerUpdateAndHashcodeOperationCompleted);
            }
            // InvokeAsync returns at once. When the call ends, the base class posts the stored
            // callback through the synchronization context that was current here, so a UI thread
            // caller receives the completion on its own thread.
            this.InvokeAsync("GetProjectLastServerUpdateAndHashcode", new object[] {
                        projectID}, this.GetProjectLastServerUpdateAndHashcodeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Turns the base class's completion data into the typed event arguments and raises
        /// GetProjectLastServerUpdateAndHashcodeCompleted.
        /// </summary>
        private void OnGetProjectLastServerUpdateAndHashcodeOperationCompleted(object arg) {
            // If nobody subscribes, the outcome, including any error, is discarded unread.
            if ((this.GetProjectLastServerUpdateAndHashcodeCompleted != null)) {
                // Results holds the same object array the blocking form reads. Error carries any
                // exception, and Cancelled reports a call stopped through CancelAsync.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The sender is this proxy instance, and UserState is the object given to the
                // Async overload, so one handler can tell overlapping calls apart.
                this.GetProjectLastServerUpdateAndHashcodeCompleted(this, new GetProjectLastServerUpdateAndHashcodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProjectID(string projectName, out int projectID) {
            // The only input is projectName. The response holds the ReturnCodes at index 0 and the
            // project identifier at index 1.
            object[] results = this.Invoke("GetProjectID", new object[] {
                        projectName});
            // projectID is filled from index 1 whatever the return code is, so its meaning when
            // the code is not a success is up to the service.
            projectID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProjectID(string projectName, System.AsyncCallback callback, object asyncState) {
            // Begin form of GetProjectID. Keep the returned IAsyncResult and pass it to
            // EndGetProjectID to read the two-element response.
            return this.BeginInvoke("GetProjectID", new object[] {
                        projectName}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProjectID(System.IAsyncResult asyncResult, out int projectID) {
            // Reads the same layout as the blocking call: the code at 0 and the identifier at 1.
            object[] results = this.EndInvoke(asyncResult);
            projectID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProjectIDAsync(string projectName) {
            // Convenience overload that forwards a null userState.
            this.GetProjectIDAsync(projectName, null);
        }
        
        /// <remarks/>
        public void GetProjectIDAsync(string projectName, object userState) {
            // Same lazy delegate setup as the other Async methods. The field is shared by every
            // GetProjectID event-based call on this instance.
            if ((this.GetProjectIDOperationCompleted == null)) {
                this.GetProjectIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProjectIDOperationCompleted);
            }
            // Each call produces its own completion, so overlapping GetProjectIDAsync calls each
            // raise GetProjectIDCompleted once, and the caller can match them by userState.
            this.InvokeAsync("GetProjectID", new object[] {
                        projectName}, this.GetProjectIDOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs when a GetProjectIDAsync call finishes and wraps the base class's
        /// InvokeCompletedEventArgs for subscribers.
        /// </summary>
        private void OnGetProjectIDOperationCompleted(object arg) {
            // No subscriber means the project identifier from this call is dropped.
            if ((this.GetProjectIDCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw results array is handed over unchanged, so the event argument type
                // decides how indexes 0 and 1 become readable values.
                this.GetProjectIDCompleted(this, new GetProjectIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectIDVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProjectIDVersioned(string serializedInput, out string serializedOutput) {
            // At this layer, input and output are opaque strings. The proxy only carries
            // serializedInput out and takes serializedOutput back from index 1, and it neither
            // builds nor parses either one.
            object[] results = this.Invoke("GetProjectIDVersioned", new object[] {
                        serializedInput});
            // serializedOutput is assigned from the response before the return code is read,
            // whatever that code turns out to be.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProjectIDVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Non-blocking form. The serialized string is sent as the single input, and
            // EndGetProjectIDVersioned returns its counterpart.
            return this.BeginInvoke("GetProjectIDVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProjectIDVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Same two-element layout as the blocking form: the code at 0 and the serialized
            // output at 1.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProjectIDVersionedAsync(string serializedInput) {
            // Forwards a null userState to the full overload.
            this.GetProjectIDVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetProjectIDVersionedAsync(string serializedInput, object userState) {
            // The delegate is built once per proxy instance and then reused for all
            // GetProjectIDVersioned event-based calls.
            if ((this.GetProjectIDVersionedOperationCompleted == null)) {
                this.GetProjectIDVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProjectIDVersionedOperationCompleted);
            }
            // Queues the request and returns. The result arrives through
            // OnGetProjectIDVersionedOperationCompleted.
            this.InvokeAsync("GetProjectIDVersioned", new object[] {
                        serializedInput}, this.GetProjectIDVersionedOperationCompleted, userState);
        }
        
        private void OnGetProjectIDVersionedOperationCompleted(object arg) {
            // The result is only surfaced when a handler is attached to
            // GetProjectIDVersionedCompleted.
            if ((this.GetProjectIDVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error, Cancelled and UserState are copied as given, next to the results array.
                this.GetProjectIDVersionedCompleted(this, new GetProjectIDVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProjectName(int projectID, out string projectName) {
            // Takes an integer identifier and returns a name at index 1, the reverse parameter
            // shape of GetProjectID.
            object[] results = this.Invoke("GetProjectName", new object[] {
                        projectID});
            // projectName is cast from index 1, so it is null when that element is null.
            projectName = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProjectName(int projectID, System.AsyncCallback callback, object asyncState) {
            // Begin form of GetProjectName, completed by EndGetProjectName with the returned
            // handle.
            return this.BeginInvoke("GetProjectName", new object[] {
                        projectID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProjectName(System.IAsyncResult asyncResult, out string projectName) {
            // Waits for the matching Begin call if needed. It reads the code at 0 and the name at
            // 1.
            object[] results = this.EndInvoke(asyncResult);
            projectName = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProjectNameAsync(int projectID) {
            // Null userState overload.
            this.GetProjectNameAsync(projectID, null);
        }
        
        /// <remarks/>
        public void GetProjectNameAsync(int projectID, object userState) {
            // Lazy, per-instance creation of the completion delegate for GetProjectName.
            if ((this.GetProjectNameOperationCompleted == null)) {
                this.GetProjectNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProjectNameOperationCompleted);
            }
            // The identifier is the only element in the request array.
            this.InvokeAsync("GetProjectName", new object[] {
                        projectID}, this.GetProjectNameOperationCompleted, userState);
        }
        
        private void OnGetProjectNameOperationCompleted(object arg) {
            // Raises GetProjectNameCompleted only when a subscriber exists.
            if ((this.GetProjectNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed arguments get the raw results, together with the error, cancellation
                // flag and caller state.
                this.GetProjectNameCompleted(this, new GetProjectNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnlockProject", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UnlockProject(int projectID, out bool success) {
            // The response has two parts, a ReturnCodes value at index 0 and a separate success
            // flag at index 1, so the caller gets both a status code and a boolean.
            object[] results = this.Invoke("UnlockProject", new object[] {
                        projectID});
            // The success flag comes from index 1 and does not depend on the return code read
            // next.
            success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUnlockProject(int projectID, System.AsyncCallback callback, object asyncState) {
            // Begin form. Only projectID is sent, and EndUnlockProject unpacks the flag.
            return this.BeginInvoke("UnlockProject", new object[] {
                        projectID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUnlockProject(System.IAsyncResult asyncResult, out bool success) {
            // Reads the code at 0 and the success flag at 1 from the finished call.
            object[] results = this.EndInvoke(asyncResult);
            success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UnlockProjectAsync(int projectID) {
            // Forwards a null userState.
            this.UnlockProjectAsync(projectID, null);
        }
        
        /// <remarks/>
        public void UnlockProjectAsync(int projectID, object userState) {
            // The completion delegate is created on first use and shared by later
            // UnlockProjectAsync calls.
            if ((this.UnlockProjectOperationCompleted == null)) {
                this.UnlockProjectOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUnlockProjectOperationCompleted);
            }
            // Returns immediately. The outcome is delivered through
            // OnUnlockProjectOperationCompleted.
            this.InvokeAsync("UnlockProject", new object[] {
                        projectID}, this.UnlockProjectOperationCompleted, userState);
        }
        
        private void OnUnlockProjectOperationCompleted(object arg) {
            // Without a subscriber to UnlockProjectCompleted, the unlock result is not reported
            // anywhere.
            if ((this.UnlockProjectCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Passes the base class's results, error, cancellation flag and user state into
                // UnlockProjectCompletedEventArgs.
                this.UnlockProjectCompleted(this, new UnlockProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectLock", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProjectLock(int projectID, System.Guid userID, bool stealLock, out int reason, out int prevReason) {
            // Three inputs, in the order projectID, userID, stealLock. The response is
            // [ReturnCodes, reason, prevReason], so a call yields one code and two integers that
            // the proxy passes on without interpreting them.
            object[] results = this.Invoke("GetProjectLock", new object[] {
                        projectID,
                        userID,
                        stealLock});
            // reason comes from index 1 and prevReason from index 2, in the order the out
            // parameters are declared.
            reason = ((int)(results[1]));
            prevReason = ((int)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProjectLock(int projectID, System.Guid userID, bool stealLock, System.AsyncCallback callback, object asyncState) {
            // Begin form with the same three inputs in the same order, followed by the callback
            // and state.
            return this.BeginInvoke("GetProjectLock", new object[] {
                        projectID,
                        userID,
                        stealLock}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProjectLock(System.IAsyncResult asyncResult, out int reason, out int prevReason) {
            // Same layout as the blocking call: the code at 0, reason at 1 and prevReason at 2.
            object[] results = this.EndInvoke(asyncResult);
            reason = ((int)(results[1]));
            prevReason = ((int)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProjectLockAsync(int projectID, System.Guid userID, bool stealLock) {
            // Forwards a null userState, keeping the three lock inputs unchanged.
            this.GetProjectLockAsync(projectID, userID, stealLock, null);
        }
        
        /// <remarks/>
        public void GetProjectLockAsync(int projectID, System.Guid userID, bool stealLock, object userState) {
            // Lazy creation of the GetProjectLock completion delegate, reused after the first
            // call.
            if ((this.GetProjectLockOperationCompleted == null)) {
                this.GetProjectLockOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProjectLockOperationCompleted);
            }
            // The input order must match the blocking method's signature, here the same as in the
            // other two forms.
            this.InvokeAsync("GetProjectLock", new object[] {
                        projectID,
                        userID,
                        stealLock}, this.GetProjectLockOperationCompleted, userState);
        }
        
        private void OnGetProjectLockOperationCompleted(object arg) {
            // Only raised when GetProjectLockCompleted has a handler.
            if ((this.GetProjectLockCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw three-element results array is handed to
                // GetProjectLockCompletedEventArgs.
                this.GetProjectLockCompleted(this, new GetProjectLockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteLock", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteLock(System.Guid QuoteID, System.Guid UserID, ref string Reason) {
            // Reason is a ref parameter, so the caller's current string is sent as the third
            // input. It is then replaced by the string at index 1 of the response.
            object[] results = this.Invoke("GetQuoteLock", new object[] {
                        QuoteID,
                        UserID,
                        Reason});
            // This assignment overwrites the value the caller passed in, whatever it was.
            Reason = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteLock(System.Guid QuoteID, System.Guid UserID, string Reason, System.AsyncCallback callback, object asyncState) {
            // In the Begin form the ref parameter becomes a plain input. The updated Reason only
            // comes back through EndGetQuoteLock's out parameter.
            return this.BeginInvoke("GetQuoteLock", new object[] {
                        QuoteID,
                        UserID,
                        Reason}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuoteLock(System.IAsyncResult asyncResult, out string Reason) {
            // The ref value that the blocking form would update is delivered here as an out
            // parameter from index 1.
            object[] results = this.EndInvoke(asyncResult);
            Reason = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteLockAsync(System.Guid QuoteID, System.Guid UserID, string Reason) {
            // Null userState overload. Reason is passed as an input only.
            this.GetQuoteLockAsync(QuoteID, UserID, Reason, null);
        }
        
        /// <remarks/>
        public void GetQuoteLockAsync(System.Guid QuoteID, System.Guid UserID, string Reason, object userState) {
            // The completion delegate is created on first use and reused by later
            // GetQuoteLockAsync calls.
            if ((this.GetQuoteLockOperationCompleted == null)) {
                this.GetQuoteLockOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteLockOperationCompleted);
            }
            // Same input order as the blocking call: QuoteID, UserID, Reason.
            this.InvokeAsync("GetQuoteLock", new object[] {
                        QuoteID,
                        UserID,
                        Reason}, this.GetQuoteLockOperationCompleted, userState);
        }
        
        private void OnGetQuoteLockOperationCompleted(object arg) {
            // Skips the event when no handler is attached, so the returned Reason is then lost.
            if ((this.GetQuoteLockCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The returned Reason stays inside the raw results array that goes to the event
                // arguments.
                this.GetQuoteLockCompleted(this, new GetQuoteLockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteUnLock", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteUnLock(System.Guid QuoteID, ref bool Success) {
            // Success is ref, so the caller's flag goes out as the second input and the response
            // flag at index 1 replaces it.
            object[] results = this.Invoke("GetQuoteUnLock", new object[] {
                        QuoteID,
                        Success});
            // The caller's variable now holds the service's value, not the one it sent.
            Success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteUnLock(System.Guid QuoteID, bool Success, System.AsyncCallback callback, object asyncState) {
            // In the Begin form, Success is only an input. EndGetQuoteUnLock returns the service's
            // flag.
            return this.BeginInvoke("GetQuoteUnLock", new object[] {
                        QuoteID,
                        Success}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuoteUnLock(System.IAsyncResult asyncResult, out bool Success) {
            // Reads the code at 0 and the returned flag at 1.
            object[] results = this.EndInvoke(asyncResult);
            Success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteUnLockAsync(System.Guid QuoteID, bool Success) {
            // Forwards a null userState.
            this.GetQuoteUnLockAsync(QuoteID, Success, null);
        }
        
        /// <remarks/>
        public void GetQuoteUnLockAsync(System.Guid QuoteID, bool Success, object userState) {
            // The delegate is built on the first GetQuoteUnLockAsync call and reused after that.
            if ((this.GetQuoteUnLockOperationCompleted == null)) {
                this.GetQuoteUnLockOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteUnLockOperationCompleted);
            }
            // The caller's Success value travels with QuoteID, as in the blocking form.
            this.InvokeAsync("GetQuoteUnLock", new object[] {
                        QuoteID,
                        Success}, this.GetQuoteUnLockOperationCompleted, userState);
        }
        
        private void OnGetQuoteUnLockOperationCompleted(object arg) {
            // The result is reported only when GetQuoteUnLockCompleted has a subscriber.
            if ((this.GetQuoteUnLockCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Wraps the two-element results along with the error, cancellation flag and user
                // state.
                this.GetQuoteUnLockCompleted(this, new GetQuoteUnLockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateQuoteWorkflowStatus", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateQuoteWorkflowStatus(System.Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo) {
            // Four inputs in the order QuoteID, WorkflowStatus, AddHistory, isUndo. With no out or
            // ref parameters, the response array is read only at index 0.
            object[] results = this.Invoke("UpdateQuoteWorkflowStatus", new object[] {
                        QuoteID,
                        WorkflowStatus,
                        AddHistory,
                        isUndo});
            // The ReturnCodes value is the only outcome this operation reports.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUpdateQuoteWorkflowStatus(System.Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo, System.AsyncCallback callback, object asyncState) {
            // Begin form with the same four inputs in the same order.
            return this.BeginInvoke("UpdateQuoteWorkflowStatus", new object[] {
                        QuoteID,
                        WorkflowStatus,
                        AddHistory,
                        isUndo}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdateQuoteWorkflowStatus(System.IAsyncResult asyncResult) {
            // Only index 0 is read, because the operation returns nothing else.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdateQuoteWorkflowStatusAsync(System.Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo) {
            // Forwards a null userState.
            this.UpdateQuoteWorkflowStatusAsync(QuoteID, WorkflowStatus, AddHistory, isUndo, null);
        }
        
        /// <remarks/>
        public void UpdateQuoteWorkflowStatusAsync(System.Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo, object userState) {
            // Per-instance lazy creation of the UpdateQuoteWorkflowStatus completion delegate.
            if ((this.UpdateQuoteWorkflowStatusOperationCompleted == null)) {
                this.UpdateQuoteWorkflowStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateQuoteWorkflowStatusOperationCompleted);
            }
            // Queues the update and returns. The outcome arrives through
            // OnUpdateQuoteWorkflowStatusOperationCompleted.
            this.InvokeAsync("UpdateQuoteWorkflowStatus", new object[] {
                        QuoteID,
                        WorkflowStatus,
                        AddHistory,
                        isUndo}, this.UpdateQuoteWorkflowStatusOperationCompleted, userState);
        }
        
        private void OnUpdateQuoteWorkflowStatusOperationCompleted(object arg) {
            // Raises UpdateQuoteWorkflowStatusCompleted only when a handler is attached.
            if ((this.UpdateQuoteWorkflowStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The results array carries just the return code, along with the error and
                // cancellation flag.
                this.UpdateQuoteWorkflowStatusCompleted(this, new UpdateQuoteWorkflowStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadWorkflowInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadWorkflowInfo(ref string sXML, string StatusIDs) {
            // sXML is ref and declared first, so it is input 0 and comes back at index 1.
            // StatusIDs is an input only.
            object[] results = this.Invoke("LoadWorkflowInfo", new object[] {
                        sXML,
                        StatusIDs});
            // Replaces the caller's sXML string with the one the service returned.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginLoadWorkflowInfo(string sXML, string StatusIDs, System.AsyncCallback callback, object asyncState) {
            // Begin form. sXML is sent as a plain input, and its updated value comes back from
            // EndLoadWorkflowInfo.
            return this.BeginInvoke("LoadWorkflowInfo", new object[] {
                        sXML,
                        StatusIDs}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadWorkflowInfo(System.IAsyncResult asyncResult, out string sXML) {
            // The updated XML string is read from index 1 once the call ends.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadWorkflowInfoAsync(string sXML, string StatusIDs) {
            // Forwards a null userState.
            this.LoadWorkflowInfoAsync(sXML, StatusIDs, null);
        }
        
        /// <remarks/>
        public void LoadWorkflowInfoAsync(string sXML, string StatusIDs, object userState) {
            // Delegate created once per instance for LoadWorkflowInfo event-based calls.
            if ((this.LoadWorkflowInfoOperationCompleted == null)) {
                this.LoadWorkflowInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadWorkflowInfoOperationCompleted);
            }
            // Same input order as the blocking form: sXML, then StatusIDs.
            this.InvokeAsync("LoadWorkflowInfo", new object[] {
                        sXML,
                        StatusIDs}, this.LoadWorkflowInfoOperationCompleted, userState);
        }
        
        private void OnLoadWorkflowInfoOperationCompleted(object arg) {
            // Without a LoadWorkflowInfoCompleted handler, the returned XML is dropped.
            if ((this.LoadWorkflowInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The returned XML remains at index 1 of the results passed to the event
                // arguments.
                this.LoadWorkflowInfoCompleted(this, new LoadWorkflowInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDealerVendorPOData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDealerVendorPOData(bool GeneratePOs, System.Guid QuoteID, ref string sXML) {
            // sXML is the third input but the only ref parameter, so it is the first output and is
            // read from index 1.
            object[] results = this.Invoke("GetDealerVendorPOData", new object[] {
                        GeneratePOs,
                        QuoteID,
                        sXML});
            // The caller's sXML is overwritten with the service's string.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetDealerVendorPOData(bool GeneratePOs, System.Guid QuoteID, string sXML, System.AsyncCallback callback, object asyncState) {
            // Begin form with GeneratePOs, QuoteID and sXML in the blocking method's order.
            return this.BeginInvoke("GetDealerVendorPOData", new object[] {
                        GeneratePOs,
                        QuoteID,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetDealerVendorPOData(System.IAsyncResult asyncResult, out string sXML) {
            // Reads the code at 0 and the returned XML at 1.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetDealerVendorPODataAsync(bool GeneratePOs, System.Guid QuoteID, string sXML) {
            // Forwards a null userState.
            this.GetDealerVendorPODataAsync(GeneratePOs, QuoteID, sXML, null);
        }
        
        /// <remarks/>
        public void GetDealerVendorPODataAsync(bool GeneratePOs, System.Guid QuoteID, string sXML, object userState) {
            // Lazy creation of the GetDealerVendorPOData completion delegate, reused on later
            // calls.
            if ((this.GetDealerVendorPODataOperationCompleted == null)) {
                this.GetDealerVendorPODataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDealerVendorPODataOperationCompleted);
            }
            // Returns at once. The result is delivered through
            // OnGetDealerVendorPODataOperationCompleted.
            this.InvokeAsync("GetDealerVendorPOData", new object[] {
                        GeneratePOs,
                        QuoteID,
                        sXML}, this.GetDealerVendorPODataOperationCompleted, userState);
        }
        
        private void OnGetDealerVendorPODataOperationCompleted(object arg) {
            // Raises GetDealerVendorPODataCompleted only when it has a subscriber.
            if ((this.GetDealerVendorPODataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Hands over the raw results together with the error, cancellation flag and caller
                // state.
                this.GetDealerVendorPODataCompleted(this, new GetDealerVendorPODataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDeferredConversionData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDeferredConversionData(ref string sXML) {
            // sXML is both the only input and the only output: it is sent as element 0 and
            // replaced by index 1 of the response.
            object[] results = this.Invoke("GetDeferredConversionData", new object[] {
                        sXML});
            // The returned string overwrites what the caller sent.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetDeferredConversionData(string sXML, System.AsyncCallback callback, object asyncState) {
            // Begin form. The string is sent as input, and its replacement comes back through
            // EndGetDeferredConversionData.
            return this.BeginInvoke("GetDeferredConversionData", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetDeferredConversionData(System.IAsyncResult asyncResult, out string sXML) {
            // The replacement string is read from index 1.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetDeferredConversionDataAsync(string sXML) {
            // Forwards a null userState.
            this.GetDeferredConversionDataAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetDeferredConversionDataAsync(string sXML, object userState) {
            // Delegate created on the first GetDeferredConversionDataAsync call.
            if ((this.GetDeferredConversionDataOperationCompleted == null)) {
                this.GetDeferredConversionDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDeferredConversionDataOperationCompleted);
            }
            // Queues the call. The result arrives through
            // OnGetDeferredConversionDataOperationCompleted.
            this.InvokeAsync("GetDeferredConversionData", new object[] {
                        sXML}, this.GetDeferredConversionDataOperationCompleted, userState);
        }
        
        private void OnGetDeferredConversionDataOperationCompleted(object arg) {
            // The result is surfaced only when GetDeferredConversionDataCompleted has a handler.
            if ((this.GetDeferredConversionDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The results array, error, cancellation flag and user state go into the typed
                // arguments.
                this.GetDeferredConversionDataCompleted(this, new GetDeferredConversionDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateDealerIntegrationStatus", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateDealerIntegrationStatus(System.Guid QuoteID, int Status, string IntegrationDate, string clientFormat) {
            // IntegrationDate is sent as a string, not a DateTime, so caller and service have to
            // agree on its text form; clientFormat goes with it as the fourth input.
            object[] results = this.Invoke("UpdateDealerIntegrationStatus", new object[] {
                        QuoteID,
                        Status,
                        IntegrationDate,
                        clientFormat});
            // Only the ReturnCodes at index 0 is returned, because there are no out or ref
            // parameters.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUpdateDealerIntegrationStatus(System.Guid QuoteID, int Status, string IntegrationDate, string clientFormat, System.AsyncCallback callback, object asyncState) {
            // Begin form with the same four inputs in the same order.
            return this.BeginInvoke("UpdateDealerIntegrationStatus", new object[] {
                        QuoteID,
                        Status,
                        IntegrationDate,
                        clientFormat}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdateDealerIntegrationStatus(System.IAsyncResult asyncResult) {
            // Reads only the return code from the finished call.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdateDealerIntegrationStatusAsync(System.Guid QuoteID, int Status, string IntegrationDate, string clientFormat) {
            // Forwards a null userState.
            this.UpdateDealerIntegrationStatusAsync(QuoteID, Status, IntegrationDate, clientFormat, null);
        }
        
        /// <remarks/>
        public void UpdateDealerIntegrationStatusAsync(System.Guid QuoteID, int Status, string IntegrationDate, string clientFormat, object userState) {
            // The completion delegate is created on first use and kept for later calls on this
            // instance.
            if ((this.UpdateDealerIntegrationStatusOperationCompleted == null)) {
                this.UpdateDealerIntegrationStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateDealerIntegrationStatusOperationCompleted);
            }
            // Returns immediately. The posted callback is
            // OnUpdateDealerIntegrationStatusOperationCompleted.
            this.InvokeAsync("UpdateDealerIntegrationStatus", new object[] {
                        QuoteID,
                        Status,
                        IntegrationDate,
                        clientFormat}, this.UpdateDealerIntegrationStatusOperationCompleted, userState);
        }
    }
}
