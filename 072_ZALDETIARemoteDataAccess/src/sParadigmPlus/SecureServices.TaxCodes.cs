/*
 * Client-side SOAP calls for a set of lookup operations on a remote service, all built on the
 * SoapHttpClientProtocol base. Most operations come in several forms: a blocking call, a Begin/End
 * pair, and an event-based Async method whose completion runs through a private On...Completed
 * handler that raises a typed event. Requests are positional object arrays that must line up with
 * the proxy method's in-parameters. Every reply read here is an object array whose element 0 is
 * cast to ReturnCodes and element 1 to the returned string. The two versioned operations exchange
 * the ZALDETIASoapHeaderValue header and a single payload string, while the others pass XML by ref
 * alongside parameters such as UserID, Password, ClientID or earliestChangeDate.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Completion callback for the GetCustomLineTypesVersioned async call, reached through the
        /// SendOrPostCallback handed to InvokeAsync. When nothing is subscribed it does nothing, so
        /// the reply, including any error it carries, is silently dropped.
        /// </summary>
        private void OnGetCustomLineTypesVersionedOperationCompleted(object arg) {
            if ((this.GetCustomLineTypesVersionedCompleted != null)) {
                // The base class passes the outcome as a plain object; the cast holds because
                // InvokeAsync completes with an InvokeCompletedEventArgs.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are wrapped in operation-specific args
                // so subscribers read a typed result instead of indexing the raw array; UserState
                // is whatever the caller gave the Async overload, or null from the short one.
                this.GetCustomLineTypesVersionedCompleted(this, new GetCustomLineTypesVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The SoapHeader attribute sends the ZALDETIASoapHeaderValue member with the request.
        /// Because the direction is InOut, that member is then replaced by the header the service
        /// returns. A caller that reuses this proxy therefore sends whatever the last versioned
        /// reply left there. Versioned operations take only one serialized payload and no UserID or
        /// Password parameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeForBillingVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeForBillingVersioned(string serializedInput, out string serializedOutput) {
            // Invoke looks up the proxy method by this name string, so it must match the C# method
            // name exactly. Only serializedInput is sent, because serializedOutput is out-only and
            // has no request element.
            object[] results = this.Invoke("GetTaxCodeForBillingVersioned", new object[] {
                        serializedInput});
            // Invoke puts the return value first and then out or ref values in declaration order:
            // element 0 is the ReturnCodes, element 1 the serialized reply.
            serializedOutput = ((string)(results[1]));
            // If Invoke throws, for example a SoapException for a service fault or a WebException
            // for a transport failure, the exception propagates and neither the out value nor a
            // ReturnCodes is produced.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start of the same operation; BeginInvoke resolves the operation by the same
        /// name string, so the wire request matches the blocking call. The caller must later pass
        /// the returned IAsyncResult to EndGetTaxCodeForBillingVersioned.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeForBillingVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeForBillingVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke waits for the reply if it has not arrived yet and rethrows any failure from
        /// the call here rather than in Begin.
        /// </summary>
        public ReturnCodes EndGetTaxCodeForBillingVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            object[] results = this.EndInvoke(asyncResult);
            // Same result layout as the blocking call: index 1 is the serialized reply, index 0
            // the status.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passing null as userState means completion args from overlapping calls can't be told
        /// apart by their state.
        /// </summary>
        public void GetTaxCodeForBillingVersionedAsync(string serializedInput) {
            this.GetTaxCodeForBillingVersionedAsync(serializedInput, null);
        }
        
        public void GetTaxCodeForBillingVersionedAsync(string serializedInput, object userState) {
            // The delegate is created on first use and cached in the field, so later calls reuse
            // it and every completion of this operation runs through the same handler.
            if ((this.GetTaxCodeForBillingVersionedOperationCompleted == null)) {
                this.GetTaxCodeForBillingVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeForBillingVersionedOperationCompleted);
            }
            // Returns at once; the outcome reaches the caller only through the
            // GetTaxCodeForBillingVersionedCompleted event, raised via the cached callback.
            this.InvokeAsync("GetTaxCodeForBillingVersioned", new object[] {
                        serializedInput}, this.GetTaxCodeForBillingVersionedOperationCompleted, userState);
        }
        
        /// <summary>
        /// A versioned completion still updates ZALDETIASoapHeaderValue as part of the reply,
        /// whether or not a handler is attached.
        /// </summary>
        private void OnGetTaxCodeForBillingVersionedOperationCompleted(object arg) {
            if ((this.GetTaxCodeForBillingVersionedCompleted != null)) {
                // Cast is valid for the same reason as in the other completion handlers:
                // InvokeAsync always reports with InvokeCompletedEventArgs.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled are forwarded unchanged, so subscribers must check them
                // before reading the result.
                this.GetTaxCodeForBillingVersionedCompleted(this, new GetTaxCodeForBillingVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No SoapHeader attribute here, so this call neither sends nor changes
        /// ZALDETIASoapHeaderValue; UserID and Password go as ordinary body parameters on every
        /// call.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeForBilling", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeForBilling(ref string sXML, System.Guid UserID, string Password) {
            // Array order sXML, UserID, Password follows the method's parameters; each position is
            // serialized as the parameter at that position.
            object[] results = this.Invoke("GetTaxCodeForBilling", new object[] {
                        sXML,
                        UserID,
                        Password});
            // Because sXML is ref, the caller's request XML is overwritten by the string the
            // service returns; a caller needing the original text must keep its own copy first.
            sXML = ((string)(results[1]));
            // The status is read after sXML is updated, so even a non-success ReturnCodes still
            // leaves sXML replaced by whatever the service returned.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin takes sXML by value because a ref parameter can't outlive the call; the returned
        /// XML comes back through the out parameter of EndGetTaxCodeForBilling.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeForBilling(string sXML, System.Guid UserID, string Password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeForBilling", new object[] {
                        sXML,
                        UserID,
                        Password}, callback, asyncState);
        }
        
        public ReturnCodes EndGetTaxCodeForBilling(System.IAsyncResult asyncResult, out string sXML) {
            // Blocks until the reply arrives if it has not already; any SOAP fault or transport
            // error surfaces here.
            object[] results = this.EndInvoke(asyncResult);
            // Index 1 holds the returned XML, matching the ref position in the blocking call.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeForBillingAsync(string sXML, System.Guid UserID, string Password) {
            // Short form with a null userState; it forwards to the four-argument overload below.
            this.GetTaxCodeForBillingAsync(sXML, UserID, Password, null);
        }
        
        public void GetTaxCodeForBillingAsync(string sXML, System.Guid UserID, string Password, object userState) {
            // Lazy one-time creation of the SendOrPostCallback; without the null check a new
            // delegate would be allocated on every call, though it would behave the same.
            if ((this.GetTaxCodeForBillingOperationCompleted == null)) {
                this.GetTaxCodeForBillingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeForBillingOperationCompleted);
            }
            // The three in-parameters are sent in the same order as the blocking call; the updated
            // XML is delivered later through GetTaxCodeForBillingCompleted.
            this.InvokeAsync("GetTaxCodeForBilling", new object[] {
                        sXML,
                        UserID,
                        Password}, this.GetTaxCodeForBillingOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeForBillingOperationCompleted(object arg) {
            // With no subscriber the completed result, including the returned XML and any error,
            // is discarded.
            if ((this.GetTaxCodeForBillingCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args expose the raw Results array positions from the reply to
                // subscribers.
                this.GetTaxCodeForBillingCompleted(this, new GetTaxCodeForBillingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Adds earliestChangeDate as a fourth parameter. XmlSerializer writes a DateTime according
        /// to its Kind: Utc gets a Z suffix, Local gets the local offset, Unspecified gets none, so
        /// the same clock value can reach the service as different instants.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeForBillingByDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeForBillingByDate(ref string sXML, System.Guid UserID, string Password, System.DateTime earliestChangeDate) {
            // Four elements in method order: sXML, UserID, Password, earliestChangeDate.
            object[] results = this.Invoke("GetTaxCodeForBillingByDate", new object[] {
                        sXML,
                        UserID,
                        Password,
                        earliestChangeDate});
            // The reply holds only the return value and the updated sXML; earliestChangeDate is
            // in-only and is not echoed back.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Same four in-values as the blocking form plus callback and state; the DateTime is copied
        /// into the request array at call time.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeForBillingByDate(string sXML, System.Guid UserID, string Password, System.DateTime earliestChangeDate, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeForBillingByDate", new object[] {
                        sXML,
                        UserID,
                        Password,
                        earliestChangeDate}, callback, asyncState);
        }
        
        /// <summary>
        /// Pair with the IAsyncResult from BeginGetTaxCodeForBillingByDate; the result layout
        /// matches the blocking call.
        /// </summary>
        public ReturnCodes EndGetTaxCodeForBillingByDate(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeForBillingByDateAsync(string sXML, System.Guid UserID, string Password, System.DateTime earliestChangeDate) {
            // Null userState overload forwarding to the five-argument form.
            this.GetTaxCodeForBillingByDateAsync(sXML, UserID, Password, earliestChangeDate, null);
        }
        
        public void GetTaxCodeForBillingByDateAsync(string sXML, System.Guid UserID, string Password, System.DateTime earliestChangeDate, object userState) {
            // Caches the completion delegate on first use, shared by every later async call of
            // this operation.
            if ((this.GetTaxCodeForBillingByDateOperationCompleted == null)) {
                this.GetTaxCodeForBillingByDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeForBillingByDateOperationCompleted);
            }
            // Request contents are identical to the blocking form; completion goes to
            // OnGetTaxCodeForBillingByDateOperationCompleted.
            this.InvokeAsync("GetTaxCodeForBillingByDate", new object[] {
                        sXML,
                        UserID,
                        Password,
                        earliestChangeDate}, this.GetTaxCodeForBillingByDateOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeForBillingByDateOperationCompleted(object arg) {
            // Nothing is raised when no handler is attached.
            if ((this.GetTaxCodeForBillingByDateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Wraps the raw outcome in GetTaxCodeForBillingByDateCompletedEventArgs for
                // subscribers.
                this.GetTaxCodeForBillingByDateCompleted(this, new GetTaxCodeForBillingByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// ClientID is a second Guid after Password. Since UserID and ClientID share a type,
        /// swapping them at a call site still compiles but sends each value under the other
        /// element.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeForBillingList", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeForBillingList(ref string sXML, System.Guid UserID, string Password, System.Guid ClientID) {
            // Four-element request: sXML, UserID, Password, ClientID, in that order.
            object[] results = this.Invoke("GetTaxCodeForBillingList", new object[] {
                        sXML,
                        UserID,
                        Password,
                        ClientID});
            // Returned XML replaces the caller's sXML, as in the other ref-based calls.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form of the list call; ClientID travels in the same fourth position.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeForBillingList(string sXML, System.Guid UserID, string Password, System.Guid ClientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeForBillingList", new object[] {
                        sXML,
                        UserID,
                        Password,
                        ClientID}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads index 1 as the returned XML and index 0 as the status, the same layout as every
        /// other End method here.
        /// </summary>
        public ReturnCodes EndGetTaxCodeForBillingList(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeForBillingListAsync(string sXML, System.Guid UserID, string Password, System.Guid ClientID) {
            // Forwards with null userState.
            this.GetTaxCodeForBillingListAsync(sXML, UserID, Password, ClientID, null);
        }
        
        public void GetTaxCodeForBillingListAsync(string sXML, System.Guid UserID, string Password, System.Guid ClientID, object userState) {
            // One-time delegate creation; the field keeps it for all later list calls.
            if ((this.GetTaxCodeForBillingListOperationCompleted == null)) {
                this.GetTaxCodeForBillingListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeForBillingListOperationCompleted);
            }
            // Completion arrives through GetTaxCodeForBillingListCompleted; the caller's sXML
            // string is not modified by the async form.
            this.InvokeAsync("GetTaxCodeForBillingList", new object[] {
                        sXML,
                        UserID,
                        Password,
                        ClientID}, this.GetTaxCodeForBillingListOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeForBillingListOperationCompleted(object arg) {
            // Skips raising the event when there are no subscribers.
            if ((this.GetTaxCodeForBillingListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Typed args carry the reply, error, cancellation flag and caller state.
                this.GetTaxCodeForBillingListCompleted(this, new GetTaxCodeForBillingListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Widest request in this file: five parameters, with earliestChangeDate last. The same
        /// DateTime Kind rules as the other ByDate calls apply when it is serialized.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeForBillingListByDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeForBillingListByDate(ref string sXML, System.Guid UserID, string Password, System.Guid ClientID, System.DateTime earliestChangeDate) {
            // Five elements: sXML, UserID, Password, ClientID, earliestChangeDate; positions must
            // follow the method's parameter order.
            object[] results = this.Invoke("GetTaxCodeForBillingListByDate", new object[] {
                        sXML,
                        UserID,
                        Password,
                        ClientID,
                        earliestChangeDate});
            // Only sXML comes back; ClientID and the date are in-only.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The five values are captured in the request array when Begin is called.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeForBillingListByDate(string sXML, System.Guid UserID, string Password, System.Guid ClientID, System.DateTime earliestChangeDate, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeForBillingListByDate", new object[] {
                        sXML,
                        UserID,
                        Password,
                        ClientID,
                        earliestChangeDate}, callback, asyncState);
        }
        
        /// <summary>
        /// Matching End for the list-by-date Begin; result layout is status then XML.
        /// </summary>
        public ReturnCodes EndGetTaxCodeForBillingListByDate(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeForBillingListByDateAsync(string sXML, System.Guid UserID, string Password, System.Guid ClientID, System.DateTime earliestChangeDate) {
            // Short overload with null userState.
            this.GetTaxCodeForBillingListByDateAsync(sXML, UserID, Password, ClientID, earliestChangeDate, null);
        }
        
        public void GetTaxCodeForBillingListByDateAsync(string sXML, System.Guid UserID, string Password, System.Guid ClientID, System.DateTime earliestChangeDate, object userState) {
            // Creates and caches the completion delegate the first time an async list-by-date call
            // is made.
            if ((this.GetTaxCodeForBillingListByDateOperationCompleted == null)) {
                this.GetTaxCodeForBillingListByDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeForBillingListByDateOperationCompleted);
            }
            // Sends the same five values; the result is delivered through
            // GetTaxCodeForBillingListByDateCompleted.
            this.InvokeAsync("GetTaxCodeForBillingListByDate", new object[] {
                        sXML,
                        UserID,
                        Password,
                        ClientID,
                        earliestChangeDate}, this.GetTaxCodeForBillingListByDateOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeForBillingListByDateOperationCompleted(object arg) {
            // Drops the outcome when nothing is subscribed.
            if ((this.GetTaxCodeForBillingListByDateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Builds the operation-specific args from the base class's completion data.
                this.GetTaxCodeForBillingListByDateCompleted(this, new GetTaxCodeForBillingListByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Like GetTaxCodeForBillingVersioned, this sends and refreshes the ZALDETIASoapHeaderValue
        /// header. Any call made through this proxy can therefore change the header that the next
        /// versioned call sends.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodesForClientVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodesForClientVersioned(string serializedInput, out string serializedOutput) {
            // Single-element request like the other versioned call; serializedOutput is out-only
            // and is not sent.
            object[] results = this.Invoke("GetTaxCodesForClientVersioned", new object[] {
                        serializedInput});
            // Index 1 is the serialized reply, index 0 the ReturnCodes.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start for the client versioned lookup; finish with
        /// EndGetTaxCodesForClientVersioned.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodesForClientVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodesForClientVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for and unpacks the reply; failures from the call are rethrown here.
        /// </summary>
        public ReturnCodes EndGetTaxCodesForClientVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodesForClientVersionedAsync(string serializedInput) {
            // Forwards with null userState.
            this.GetTaxCodesForClientVersionedAsync(serializedInput, null);
        }
        
        public void GetTaxCodesForClientVersionedAsync(string serializedInput, object userState) {
            // Lazily creates the completion delegate, then reuses it for later calls.
            if ((this.GetTaxCodesForClientVersionedOperationCompleted == null)) {
                this.GetTaxCodesForClientVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodesForClientVersionedOperationCompleted);
            }
            // Only serializedInput is sent; the result reaches subscribers of
            // GetTaxCodesForClientVersionedCompleted.
            this.InvokeAsync("GetTaxCodesForClientVersioned", new object[] {
                        serializedInput}, this.GetTaxCodesForClientVersionedOperationCompleted, userState);
        }
        
        private void OnGetTaxCodesForClientVersionedOperationCompleted(object arg) {
            // When unsubscribed, the reply is ignored.
            if ((this.GetTaxCodesForClientVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Subscribers get a typed wrapper around the raw result array.
                this.GetTaxCodesForClientVersionedCompleted(this, new GetTaxCodesForClientVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends only sXML: no credentials, no date and no header attribute, so
        /// ZALDETIASoapHeaderValue is left untouched.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeGroups", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeGroups(ref string sXML) {
            // One-element request; the string name must match the proxy method for Invoke to find
            // it.
            object[] results = this.Invoke("GetTaxCodeGroups", new object[] {
                        sXML});
            // Returned groups XML replaces the caller's sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; the XML comes back through EndGetTaxCodeGroups.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeGroups(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeGroups", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Same two-element result layout as the blocking call.
        /// </summary>
        public ReturnCodes EndGetTaxCodeGroups(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeGroupsAsync(string sXML) {
            // Forwards with null userState.
            this.GetTaxCodeGroupsAsync(sXML, null);
        }
        
        public void GetTaxCodeGroupsAsync(string sXML, object userState) {
            // One-time delegate creation for group lookups.
            if ((this.GetTaxCodeGroupsOperationCompleted == null)) {
                this.GetTaxCodeGroupsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeGroupsOperationCompleted);
            }
            // Result is delivered only via GetTaxCodeGroupsCompleted.
            this.InvokeAsync("GetTaxCodeGroups", new object[] {
                        sXML}, this.GetTaxCodeGroupsOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeGroupsOperationCompleted(object arg) {
            // No subscribers means no notification and the reply is lost.
            if ((this.GetTaxCodeGroupsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Wraps the base class's completion data in GetTaxCodeGroupsCompletedEventArgs.
                this.GetTaxCodeGroupsCompleted(this, new GetTaxCodeGroupsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Adds earliestChangeDate to the plain group call; as elsewhere, its DateTimeKind decides
        /// how the instant is written.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeGroupsByDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeGroupsByDate(ref string sXML, System.DateTime earliestChangeDate) {
            // Two-element request: sXML then earliestChangeDate.
            object[] results = this.Invoke("GetTaxCodeGroupsByDate", new object[] {
                        sXML,
                        earliestChangeDate});
            // Returned XML overwrites the caller's sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Date is captured when Begin is called.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeGroupsByDate(string sXML, System.DateTime earliestChangeDate, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeGroupsByDate", new object[] {
                        sXML,
                        earliestChangeDate}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks status and XML from the finished call.
        /// </summary>
        public ReturnCodes EndGetTaxCodeGroupsByDate(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeGroupsByDateAsync(string sXML, System.DateTime earliestChangeDate) {
            this.GetTaxCodeGroupsByDateAsync(sXML, earliestChangeDate, null);
        }
        
        public void GetTaxCodeGroupsByDateAsync(string sXML, System.DateTime earliestChangeDate, object userState) {
            // Cached delegate, created on first use.
            if ((this.GetTaxCodeGroupsByDateOperationCompleted == null)) {
                this.GetTaxCodeGroupsByDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeGroupsByDateOperationCompleted);
            }
            // Completion goes through OnGetTaxCodeGroupsByDateOperationCompleted.
            this.InvokeAsync("GetTaxCodeGroupsByDate", new object[] {
                        sXML,
                        earliestChangeDate}, this.GetTaxCodeGroupsByDateOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeGroupsByDateOperationCompleted(object arg) {
            // Silent when unsubscribed.
            if ((this.GetTaxCodeGroupsByDateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTaxCodeGroupsByDateCompleted(this, new GetTaxCodeGroupsByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same parameters and result layout as GetTaxCodeGroupsByDate; only the operation name and
        /// SOAPAction differ, so the choice between them is which service operation is reached.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeGroupsByDateObj", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeGroupsByDateObj(ref string sXML, System.DateTime earliestChangeDate) {
            // The name string selects the Obj operation; reusing the ByDate name here would send
            // the request to the other operation.
            object[] results = this.Invoke("GetTaxCodeGroupsByDateObj", new object[] {
                        sXML,
                        earliestChangeDate});
            // Returned string replaces sXML as in the ByDate form.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form of the Obj variant; finish with EndGetTaxCodeGroupsByDateObj.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeGroupsByDateObj(string sXML, System.DateTime earliestChangeDate, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeGroupsByDateObj", new object[] {
                        sXML,
                        earliestChangeDate}, callback, asyncState);
        }
        
        /// <summary>
        /// Status at index 0, returned string at index 1.
        /// </summary>
        public ReturnCodes EndGetTaxCodeGroupsByDateObj(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeGroupsByDateObjAsync(string sXML, System.DateTime earliestChangeDate) {
            this.GetTaxCodeGroupsByDateObjAsync(sXML, earliestChangeDate, null);
        }
        
        public void GetTaxCodeGroupsByDateObjAsync(string sXML, System.DateTime earliestChangeDate, object userState) {
            // Separate cached delegate from the ByDate variant, so the two operations raise
            // different events.
            if ((this.GetTaxCodeGroupsByDateObjOperationCompleted == null)) {
                this.GetTaxCodeGroupsByDateObjOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeGroupsByDateObjOperationCompleted);
            }
            // Result arrives via GetTaxCodeGroupsByDateObjCompleted.
            this.InvokeAsync("GetTaxCodeGroupsByDateObj", new object[] {
                        sXML,
                        earliestChangeDate}, this.GetTaxCodeGroupsByDateObjOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeGroupsByDateObjOperationCompleted(object arg) {
            // Nothing happens without a subscriber.
            if ((this.GetTaxCodeGroupsByDateObjCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTaxCodeGroupsByDateObjCompleted(this, new GetTaxCodeGroupsByDateObjCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Single sXML parameter, no credentials or header.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeSchedule", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeSchedule(ref string sXML) {
            // One-element request matched to the method's only parameter.
            object[] results = this.Invoke("GetTaxCodeSchedule", new object[] {
                        sXML});
            // The schedule XML returned by the service replaces sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; results are taken from EndGetTaxCodeSchedule.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeSchedule(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeSchedule", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Same status-then-XML layout as the blocking call.
        /// </summary>
        public ReturnCodes EndGetTaxCodeSchedule(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeScheduleAsync(string sXML) {
            this.GetTaxCodeScheduleAsync(sXML, null);
        }
        
        public void GetTaxCodeScheduleAsync(string sXML, object userState) {
            // Delegate created once and reused.
            if ((this.GetTaxCodeScheduleOperationCompleted == null)) {
                this.GetTaxCodeScheduleOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeScheduleOperationCompleted);
            }
            // Completion is raised through GetTaxCodeScheduleCompleted.
            this.InvokeAsync("GetTaxCodeSchedule", new object[] {
                        sXML}, this.GetTaxCodeScheduleOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeScheduleOperationCompleted(object arg) {
            // No event when unsubscribed.
            if ((this.GetTaxCodeScheduleCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTaxCodeScheduleCompleted(this, new GetTaxCodeScheduleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Schedule lookup with an added earliestChangeDate, serialized by its DateTimeKind like
        /// the other dated calls.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeScheduleByDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeScheduleByDate(ref string sXML, System.DateTime earliestChangeDate) {
            // Two elements: sXML, then the date.
            object[] results = this.Invoke("GetTaxCodeScheduleByDate", new object[] {
                        sXML,
                        earliestChangeDate});
            // Only sXML is returned; the date is in-only.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form capturing both values at call time.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeScheduleByDate(string sXML, System.DateTime earliestChangeDate, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeScheduleByDate", new object[] {
                        sXML,
                        earliestChangeDate}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks the finished schedule-by-date call.
        /// </summary>
        public ReturnCodes EndGetTaxCodeScheduleByDate(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeScheduleByDateAsync(string sXML, System.DateTime earliestChangeDate) {
            this.GetTaxCodeScheduleByDateAsync(sXML, earliestChangeDate, null);
        }
        
        public void GetTaxCodeScheduleByDateAsync(string sXML, System.DateTime earliestChangeDate, object userState) {
            // Lazily cached completion delegate.
            if ((this.GetTaxCodeScheduleByDateOperationCompleted == null)) {
                this.GetTaxCodeScheduleByDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeScheduleByDateOperationCompleted);
            }
            // Result goes to GetTaxCodeScheduleByDateCompleted.
            this.InvokeAsync("GetTaxCodeScheduleByDate", new object[] {
                        sXML,
                        earliestChangeDate}, this.GetTaxCodeScheduleByDateOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeScheduleByDateOperationCompleted(object arg) {
            // Skips raising when nothing listens.
            if ((this.GetTaxCodeScheduleByDateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTaxCodeScheduleByDateCompleted(this, new GetTaxCodeScheduleByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same request shape as GetTaxCodeScheduleByDate; only the operation name and SOAPAction
        /// differ.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxCodeScheduleByDateObj", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTaxCodeScheduleByDateObj(ref string sXML, System.DateTime earliestChangeDate) {
            // The name string picks the Obj operation on the service.
            object[] results = this.Invoke("GetTaxCodeScheduleByDateObj", new object[] {
                        sXML,
                        earliestChangeDate});
            // Returned string replaces sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; pair with EndGetTaxCodeScheduleByDateObj.
        /// </summary>
        public System.IAsyncResult BeginGetTaxCodeScheduleByDateObj(string sXML, System.DateTime earliestChangeDate, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTaxCodeScheduleByDateObj", new object[] {
                        sXML,
                        earliestChangeDate}, callback, asyncState);
        }
        
        /// <summary>
        /// Status at index 0, returned string at index 1.
        /// </summary>
        public ReturnCodes EndGetTaxCodeScheduleByDateObj(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTaxCodeScheduleByDateObjAsync(string sXML, System.DateTime earliestChangeDate) {
            this.GetTaxCodeScheduleByDateObjAsync(sXML, earliestChangeDate, null);
        }
        
        public void GetTaxCodeScheduleByDateObjAsync(string sXML, System.DateTime earliestChangeDate, object userState) {
            // Its own cached delegate, separate from the non-Obj schedule call.
            if ((this.GetTaxCodeScheduleByDateObjOperationCompleted == null)) {
                this.GetTaxCodeScheduleByDateObjOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTaxCodeScheduleByDateObjOperationCompleted);
            }
            // Result arrives via GetTaxCodeScheduleByDateObjCompleted.
            this.InvokeAsync("GetTaxCodeScheduleByDateObj", new object[] {
                        sXML,
                        earliestChangeDate}, this.GetTaxCodeScheduleByDateObjOperationCompleted, userState);
        }
        
        private void OnGetTaxCodeScheduleByDateObjOperationCompleted(object arg) {
            // No subscriber, no notification.
            if ((this.GetTaxCodeScheduleByDateObjCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTaxCodeScheduleByDateObjCompleted(this, new GetTaxCodeScheduleByDateObjCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Single sXML parameter with no credentials, date or header.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReasonCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetReasonCodes(ref string sXML) {
            // One-element request; the name string must match this method.
            object[] results = this.Invoke("GetReasonCodes", new object[] {
                        sXML});
            // Returned reason-code XML overwrites the caller's sXML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form; the XML is returned through EndGetReasonCodes.
        /// </summary>
        public System.IAsyncResult BeginGetReasonCodes(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetReasonCodes", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Same two-element result layout as the other End methods.
        /// </summary>
        public ReturnCodes EndGetReasonCodes(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetReasonCodesAsync(string sXML) {
            // Forwards with a null userState to the two-argument GetReasonCodesAsync overload.
            this.GetReasonCodesAsync(sXML, null);
        }
    }
}
