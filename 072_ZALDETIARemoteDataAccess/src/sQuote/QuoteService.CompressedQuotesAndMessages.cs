namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllCompressedMessagesForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetAllCompressedMessagesForUser(System.Guid key, System.Guid userID, System.Guid machineID, ref string MessagesXML) {
            // Invoke locates the web method by this name string, so it must match exactly, and the
            // array order must follow the declared parameters because the base class serializes it
            // positionally into the wrapped request. Because MessagesXML is ref, the caller's
            // current text is sent in the request as well as being read back.
            object[] results = this.Invoke("GetAllCompressedMessagesForUser", new object[] {
                        key,
                        userID,
                        machineID,
                        MessagesXML});
            // The results array holds the return value first and then each ref or out parameter in
            // declaration order; with one ref parameter here, results[1] is the reply's
            // MessagesXML and overwrites the caller's variable.
            MessagesXML = ((string)(results[1]));
            // A SOAP fault surfaces as an exception from Invoke before this line, so the
            // ReturnCodes value is the service's own status and still needs checking by the
            // caller.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetAllCompressedMessagesForUser(System.Guid key, System.Guid userID, System.Guid machineID, string MessagesXML, System.AsyncCallback callback, object asyncState) {
            // MessagesXML is taken by value here because the updated text only becomes available
            // from EndGetAllCompressedMessagesForUser; callback and asyncState go to BeginInvoke
            // unchanged.
            return this.BeginInvoke("GetAllCompressedMessagesForUser", new object[] {
                        key,
                        userID,
                        machineID,
                        MessagesXML}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndGetAllCompressedMessagesForUser(System.IAsyncResult asyncResult, out string MessagesXML) {
            // EndInvoke waits if the request is still running and rethrows any failure from it; it
            // must receive the IAsyncResult returned by the matching Begin call.
            object[] results = this.EndInvoke(asyncResult);
            // Same layout as the blocking call: index 1 is the reply's MessagesXML, handed back
            // through an out parameter because the Begin call had no ref to fill.
            MessagesXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetAllCompressedMessagesForUserAsync(System.Guid key, System.Guid userID, System.Guid machineID, string MessagesXML) {
            // Completions started through this overload carry a null UserState, so concurrent
            // calls cannot be told apart by state; use the overload with userState when that
            // matters.
            this.GetAllCompressedMessagesForUserAsync(key, userID, machineID, MessagesXML, null);
        }

        /// <remarks/>
        public void GetAllCompressedMessagesForUserAsync(System.Guid key, System.Guid userID, System.Guid machineID, string MessagesXML, object userState) {
            // The delegate is built on first use and kept in a field, so later event-based calls
            // of this method reuse it instead of allocating a new one.
            if ((this.GetAllCompressedMessagesForUserOperationCompleted == null)) {
                this.GetAllCompressedMessagesForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllCompressedMessagesForUserOperationCompleted);
            }
            // InvokeAsync returns at once; when the request ends the base class posts the stored
            // callback through the synchronization context captured at this call, so a caller on a
            // UI thread gets the completion back on that thread.
            this.InvokeAsync("GetAllCompressedMessagesForUser", new object[] {
                        key,
                        userID,
                        machineID,
                        MessagesXML}, this.GetAllCompressedMessagesForUserOperationCompleted, userState);
        }

        /// <summary>
        /// Turns the completion posted by InvokeAsync into the public
        /// GetAllCompressedMessagesForUserCompleted event.
        /// </summary>
        private void OnGetAllCompressedMessagesForUserOperationCompleted(object arg) {
            // With no subscriber the result, including any error, is discarded without notice;
            // subscribe before calling the Async method to observe it.
            if ((this.GetAllCompressedMessagesForUserCompleted != null)) {
                // The base class posts an InvokeCompletedEventArgs as the callback argument, which
                // is why this cast matches calls started above.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are handed on together; Results keeps
                // the same two-element layout as the blocking call, return code first and
                // MessagesXML second.
                this.GetAllCompressedMessagesForUserCompleted(this, new GetAllCompressedMessagesForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCompressedQuotePackage", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetCompressedQuotePackage(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string quotePackage) {
            // Five arguments go out in declaration order with quotePackage last; being ref, its
            // current content travels in the request and the reply replaces it.
            object[] results = this.Invoke("GetCompressedQuotePackage", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        quotePackage});
            // Input and output positions differ: quotePackage is the fifth request argument but,
            // as the only ref value, it comes back at results[1].
            quotePackage = ((string)(results[1]));
            // The cast unboxes the enum status from the first result slot.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetCompressedQuotePackage(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quotePackage, System.AsyncCallback callback, object asyncState) {
            // quotePackage is sent by value; its returned content is read only in
            // EndGetCompressedQuotePackage.
            return this.BeginInvoke("GetCompressedQuotePackage", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        quotePackage}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndGetCompressedQuotePackage(System.IAsyncResult asyncResult, out string quotePackage) {
            // Must be given the IAsyncResult from BeginGetCompressedQuotePackage; a request
            // failure is rethrown here rather than at Begin.
            object[] results = this.EndInvoke(asyncResult);
            // Fills the out parameter from slot 1, matching the blocking variant's layout.
            quotePackage = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetCompressedQuotePackageAsync(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quotePackage) {
            // Forwards with a null userState to the full overload below.
            this.GetCompressedQuotePackageAsync(key, userID, machineID, quoteID, quotePackage, null);
        }

        /// <remarks/>
        public void GetCompressedQuotePackageAsync(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quotePackage, object userState) {
            // Created once per instance and reused by every later GetCompressedQuotePackageAsync
            // call.
            if ((this.GetCompressedQuotePackageOperationCompleted == null)) {
                this.GetCompressedQuotePackageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCompressedQuotePackageOperationCompleted);
            }
            // Non-blocking: the outcome arrives only through GetCompressedQuotePackageCompleted,
            // where the returned package is in Results at index 1.
            this.InvokeAsync("GetCompressedQuotePackage", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        quotePackage}, this.GetCompressedQuotePackageOperationCompleted, userState);
        }

        /// <summary>
        /// Receives the completion for GetCompressedQuotePackageAsync on the captured context.
        /// </summary>
        private void OnGetCompressedQuotePackageOperationCompleted(object arg) {
            // Without a handler attached the completion, and any error in it, is dropped.
            if ((this.GetCompressedQuotePackageCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event args take the raw results array, so a consumer reading the package
                // relies on the same index-1 position as the blocking call.
                this.GetCompressedQuotePackageCompleted(this, new GetCompressedQuotePackageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InitializeAllMessagesForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes InitializeAllMessagesForUser(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID) {
            // Here the ref parameter comes first: arKeys is the first request element and also the
            // only value returned. A null array is sent as given; the proxy does not check it.
            object[] results = this.Invoke("InitializeAllMessagesForUser", new object[] {
                        arKeys,
                        userID,
                        machineID});
            // The returned array replaces the caller's reference rather than filling the old
            // array, so any other reference to the original array keeps its previous contents.
            arKeys = ((System.Guid[])(results[1]));
            // Return code from slot 0, as in every call in this class.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInitializeAllMessagesForUser(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.AsyncCallback callback, object asyncState) {
            // arKeys is sent by value here; the replacement array comes back through
            // EndInitializeAllMessagesForUser.
            return this.BeginInvoke("InitializeAllMessagesForUser", new object[] {
                        arKeys,
                        userID,
                        machineID}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndInitializeAllMessagesForUser(System.IAsyncResult asyncResult, out System.Guid[] arKeys) {
            // Completes the call started by BeginInitializeAllMessagesForUser, waiting if needed
            // and rethrowing a failed request.
            object[] results = this.EndInvoke(asyncResult);
            // The out array is the deserialized reply at index 1, a new array rather than the one
            // passed to Begin.
            arKeys = ((System.Guid[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InitializeAllMessagesForUserAsync(System.Guid[] arKeys, System.Guid userID, System.Guid machineID) {
            // Uses a null userState; see the overload below for correlating concurrent calls.
            this.InitializeAllMessagesForUserAsync(arKeys, userID, machineID, null);
        }

        /// <remarks/>
        public void InitializeAllMessagesForUserAsync(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, object userState) {
            // One shared delegate per instance for all InitializeAllMessagesForUserAsync calls.
            if ((this.InitializeAllMessagesForUserOperationCompleted == null)) {
                this.InitializeAllMessagesForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeAllMessagesForUserOperationCompleted);
            }
            // Returns immediately; the key array from the reply reaches subscribers through the
            // completed event's Results.
            this.InvokeAsync("InitializeAllMessagesForUser", new object[] {
                        arKeys,
                        userID,
                        machineID}, this.InitializeAllMessagesForUserOperationCompleted, userState);
        }

        /// <summary>
        /// Raises InitializeAllMessagesForUserCompleted from the posted completion.
        /// </summary>
        private void OnInitializeAllMessagesForUserOperationCompleted(object arg) {
            // The event is raised only when at least one handler is attached.
            if ((this.InitializeAllMessagesForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled are forwarded with the results so the handler can tell a
                // failed or cancelled call from one that returned keys.
                this.InitializeAllMessagesForUserCompleted(this, new InitializeAllMessagesForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InitializeLineItemMasterHashCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes InitializeLineItemMasterHashCodes(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID) {
            // Same shape as InitializeAllMessagesForUser plus quoteID as the fourth argument;
            // arKeys, first in the request, is the only ref value.
            object[] results = this.Invoke("InitializeLineItemMasterHashCodes", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID});
            // As with the other key array, the reply's array replaces the caller's reference at
            // results[1].
            arKeys = ((System.Guid[])(results[1]));
            // The status code is unboxed from slot 0.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInitializeLineItemMasterHashCodes(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, System.AsyncCallback callback, object asyncState) {
            // arKeys goes out by value; the returned array is only reachable through
            // EndInitializeLineItemMasterHashCodes.
            return this.BeginInvoke("InitializeLineItemMasterHashCodes", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndInitializeLineItemMasterHashCodes(System.IAsyncResult asyncResult, out System.Guid[] arKeys) {
            // Waits for and finishes the matching Begin call, rethrowing a request failure.
            object[] results = this.EndInvoke(asyncResult);
            // Index 1 of the reply becomes the out array.
            arKeys = ((System.Guid[])(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InitializeLineItemMasterHashCodesAsync(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID) {
            // Delegates with a null userState to the full overload.
            this.InitializeLineItemMasterHashCodesAsync(arKeys, userID, machineID, quoteID, null);
        }

        /// <remarks/>
        public void InitializeLineItemMasterHashCodesAsync(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, object userState) {
            // The callback field is initialized once and then reused for this operation.
            if ((this.InitializeLineItemMasterHashCodesOperationCompleted == null)) {
                this.InitializeLineItemMasterHashCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeLineItemMasterHashCodesOperationCompleted);
            }
            // Fire-and-continue: the caller's thread is not held, and the reply array is delivered
            // through InitializeLineItemMasterHashCodesCompleted.
            this.InvokeAsync("InitializeLineItemMasterHashCodes", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID}, this.InitializeLineItemMasterHashCodesOperationCompleted, userState);
        }

        /// <summary>
        /// Bridges the posted completion to the InitializeLineItemMasterHashCodesCompleted event.
        /// </summary>
        private void OnInitializeLineItemMasterHashCodesOperationCompleted(object arg) {
            // No subscriber means the completion is ignored.
            if ((this.InitializeLineItemMasterHashCodesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are forwarded unchanged in one event
                // args object.
                this.InitializeLineItemMasterHashCodesCompleted(this, new InitializeLineItemMasterHashCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertCompressedMessagesNQuotes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes InsertCompressedMessagesNQuotes(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, char[] chunkData) {
            // chunkSeq and chunkData are forwarded as given; the proxy neither orders chunks nor
            // checks chunkSeq's range, so a caller sending data in pieces numbers and sends them
            // itself.
            object[] results = this.Invoke("InsertCompressedMessagesNQuotes", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        chunkSeq,
                        chunkData});
            // With no ref or out parameter the results array holds only the return code, at index
            // 0.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInsertCompressedMessagesNQuotes(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, char[] chunkData, System.AsyncCallback callback, object asyncState) {
            // All six arguments are plain inputs, so the Begin form mirrors the blocking signature
            // plus callback and state.
            return this.BeginInvoke("InsertCompressedMessagesNQuotes", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        chunkSeq,
                        chunkData}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndInsertCompressedMessagesNQuotes(System.IAsyncResult asyncResult) {
            // Finishes the matching Begin call; a failed request is rethrown here.
            object[] results = this.EndInvoke(asyncResult);
            // Only the status comes back; there is no out value to fill.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InsertCompressedMessagesNQuotesAsync(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, char[] chunkData) {
            // Passes a null userState to the full overload.
            this.InsertCompressedMessagesNQuotesAsync(key, userID, machineID, quoteID, chunkSeq, chunkData, null);
        }

        /// <remarks/>
        public void InsertCompressedMessagesNQuotesAsync(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, char[] chunkData, object userState) {
            // Lazily creates the shared completion delegate for this operation.
            if ((this.InsertCompressedMessagesNQuotesOperationCompleted == null)) {
                this.InsertCompressedMessagesNQuotesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInsertCompressedMessagesNQuotesOperationCompleted);
            }
            // The call is queued and returns immediately; the status arrives through
            // InsertCompressedMessagesNQuotesCompleted.
            this.InvokeAsync("InsertCompressedMessagesNQuotes", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        chunkSeq,
                        chunkData}, this.InsertCompressedMessagesNQuotesOperationCompleted, userState);
        }

        /// <summary>
        /// Converts the posted completion into the InsertCompressedMessagesNQuotesCompleted event.
        /// </summary>
        private void OnInsertCompressedMessagesNQuotesOperationCompleted(object arg) {
            // Skipped entirely when nothing is subscribed.
            if ((this.InsertCompressedMessagesNQuotesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The forwarded Results array has a single element, the return code.
                this.InsertCompressedMessagesNQuotesCompleted(this, new InsertCompressedMessagesNQuotesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertCompressedMessagesNQuotes2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes InsertCompressedMessagesNQuotes2(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, string chunkData) {
            // Same arguments as InsertCompressedMessagesNQuotes except that chunkData is a string,
            // so it is written as XML text rather than as a char array.
            object[] results = this.Invoke("InsertCompressedMessagesNQuotes2", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        chunkSeq,
                        chunkData});
            // Only the return code is returned; results has one element.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInsertCompressedMessagesNQuotes2(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, string chunkData, System.AsyncCallback callback, object asyncState) {
            // Plain inputs only, so nothing has to be held back for the End call.
            return this.BeginInvoke("InsertCompressedMessagesNQuotes2", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        chunkSeq,
                        chunkData}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndInsertCompressedMessagesNQuotes2(System.IAsyncResult asyncResult) {
            // Must get the IAsyncResult from BeginInsertCompressedMessagesNQuotes2; rethrows on
            // failure.
            object[] results = this.EndInvoke(asyncResult);
            // Status is the sole result.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InsertCompressedMessagesNQuotes2Async(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, string chunkData) {
            // Null userState overload.
            this.InsertCompressedMessagesNQuotes2Async(key, userID, machineID, quoteID, chunkSeq, chunkData, null);
        }

        /// <remarks/>
        public void InsertCompressedMessagesNQuotes2Async(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, int chunkSeq, string chunkData, object userState) {
            // The delegate is created on the first Async call and reused afterwards.
            if ((this.InsertCompressedMessagesNQuotes2OperationCompleted == null)) {
                this.InsertCompressedMessagesNQuotes2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInsertCompressedMessagesNQuotes2OperationCompleted);
            }
            // Returns at once; the outcome is reported by
            // InsertCompressedMessagesNQuotes2Completed.
            this.InvokeAsync("InsertCompressedMessagesNQuotes2", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        chunkSeq,
                        chunkData}, this.InsertCompressedMessagesNQuotes2OperationCompleted, userState);
        }

        /// <summary>
        /// Raises InsertCompressedMessagesNQuotes2Completed for the posted completion.
        /// </summary>
        private void OnInsertCompressedMessagesNQuotes2OperationCompleted(object arg) {
            // Completion is dropped when no handler is attached.
            if ((this.InsertCompressedMessagesNQuotes2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The handler receives a one-element Results array together with Error, Cancelled
                // and UserState.
                this.InsertCompressedMessagesNQuotes2Completed(this, new InsertCompressedMessagesNQuotes2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertCompressedMessagesNQuotes3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes InsertCompressedMessagesNQuotes3(ref long key, System.Guid userID, System.Guid machineID, System.Guid tableID, CompressedMessagesNQuotesTables type, int chunkSeq, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] chunkData) {
            // Seven arguments go out in order: key as the caller's long, then the identifiers, the
            // CompressedMessagesNQuotesTables value, the sequence number and the bytes. chunkData
            // is marked base64Binary, so it is written as one base64 text element about a third
            // larger, for example 300 bytes become 400 characters.
            object[] results = this.Invoke("InsertCompressedMessagesNQuotes3", new object[] {
                        key,
                        userID,
                        machineID,
                        tableID,
                        type,
                        chunkSeq,
                        chunkData});
            // key is ref and the only returned value, so results[1] is unboxed into the caller's
            // long.
            key = ((long)(results[1]));
            // The status code from slot 0.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInsertCompressedMessagesNQuotes3(long key, System.Guid userID, System.Guid machineID, System.Guid tableID, CompressedMessagesNQuotesTables type, int chunkSeq, byte[] chunkData, System.AsyncCallback callback, object asyncState) {
            // key is passed by value; the updated key is delivered only by
            // EndInsertCompressedMessagesNQuotes3.
            return this.BeginInvoke("InsertCompressedMessagesNQuotes3", new object[] {
                        key,
                        userID,
                        machineID,
                        tableID,
                        type,
                        chunkSeq,
                        chunkData}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndInsertCompressedMessagesNQuotes3(System.IAsyncResult asyncResult, out long key) {
            // Waits for the matching Begin call and rethrows a failed request.
            object[] results = this.EndInvoke(asyncResult);
            // Fills the out key from slot 1, matching the blocking call.
            key = ((long)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InsertCompressedMessagesNQuotes3Async(long key, System.Guid userID, System.Guid machineID, System.Guid tableID, CompressedMessagesNQuotesTables type, int chunkSeq, byte[] chunkData) {
            // Forwards with a null userState.
            this.InsertCompressedMessagesNQuotes3Async(key, userID, machineID, tableID, type, chunkSeq, chunkData, null);
        }

        /// <remarks/>
        public void InsertCompressedMessagesNQuotes3Async(long key, System.Guid userID, System.Guid machineID, System.Guid tableID, CompressedMessagesNQuotesTables type, int chunkSeq, byte[] chunkData, object userState) {
            // Per-instance delegate created once for InsertCompressedMessagesNQuotes3Async.
            if ((this.InsertCompressedMessagesNQuotes3OperationCompleted == null)) {
                this.InsertCompressedMessagesNQuotes3OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInsertCompressedMessagesNQuotes3OperationCompleted);
            }
            // The updated key is not written back to any variable here; it reaches the caller only
            // through Results in the completed event.
            this.InvokeAsync("InsertCompressedMessagesNQuotes3", new object[] {
                        key,
                        userID,
                        machineID,
                        tableID,
                        type,
                        chunkSeq,
                        chunkData}, this.InsertCompressedMessagesNQuotes3OperationCompleted, userState);
        }

        /// <summary>
        /// Turns the posted completion into InsertCompressedMessagesNQuotes3Completed.
        /// </summary>
        private void OnInsertCompressedMessagesNQuotes3OperationCompleted(object arg) {
            // Nothing happens when no handler is attached.
            if ((this.InsertCompressedMessagesNQuotes3Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results carries the return code at index 0 and the updated key at index 1.
                this.InsertCompressedMessagesNQuotes3Completed(this, new InsertCompressedMessagesNQuotes3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DuplicatePONumberWithOrder", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes DuplicatePONumberWithOrder(string PONumber, System.Guid ClientID, string OrderNumber, ref bool Duplicate) {
            // Unlike the other methods this sends no key, user or machine GUIDs: only the PO
            // number, client ID, order number and the caller's current Duplicate flag.
            object[] results = this.Invoke("DuplicatePONumberWithOrder", new object[] {
                        PONumber,
                        ClientID,
                        OrderNumber,
                        Duplicate});
            // Duplicate is overwritten with the flag from the reply, so the value passed in does
            // not survive the call.
            Duplicate = ((bool)(results[1]));
            // The status is separate from the Duplicate flag; the flag is read before the return
            // code is returned.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDuplicatePONumberWithOrder(string PONumber, System.Guid ClientID, string OrderNumber, bool Duplicate, System.AsyncCallback callback, object asyncState) {
            // Duplicate goes out by value; the answer is read through
            // EndDuplicatePONumberWithOrder.
            return this.BeginInvoke("DuplicatePONumberWithOrder", new object[] {
                        PONumber,
                        ClientID,
                        OrderNumber,
                        Duplicate}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndDuplicatePONumberWithOrder(System.IAsyncResult asyncResult, out bool Duplicate) {
            // Finishes the matching Begin call, rethrowing any failure.
            object[] results = this.EndInvoke(asyncResult);
            // The out flag comes from slot 1.
            Duplicate = ((bool)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void DuplicatePONumberWithOrderAsync(string PONumber, System.Guid ClientID, string OrderNumber, bool Duplicate) {
            // Uses a null userState.
            this.DuplicatePONumberWithOrderAsync(PONumber, ClientID, OrderNumber, Duplicate, null);
        }

        /// <remarks/>
        public void DuplicatePONumberWithOrderAsync(string PONumber, System.Guid ClientID, string OrderNumber, bool Duplicate, object userState) {
            // The completion delegate is created once and kept for later calls.
            if ((this.DuplicatePONumberWithOrderOperationCompleted == null)) {
                this.DuplicatePONumberWithOrderOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDuplicatePONumberWithOrderOperationCompleted);
            }
            // Returns immediately; the Duplicate answer arrives through
            // DuplicatePONumberWithOrderCompleted.
            this.InvokeAsync("DuplicatePONumberWithOrder", new object[] {
                        PONumber,
                        ClientID,
                        OrderNumber,
                        Duplicate}, this.DuplicatePONumberWithOrderOperationCompleted, userState);
        }

        /// <summary>
        /// Raises DuplicatePONumberWithOrderCompleted from the posted completion.
        /// </summary>
        private void OnDuplicatePONumberWithOrderOperationCompleted(object arg) {
            // Only runs the event when a handler exists.
            if ((this.DuplicatePONumberWithOrderCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results holds the return code and then the Duplicate flag.
                this.DuplicatePONumberWithOrderCompleted(this, new DuplicatePONumberWithOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveCompressedQuoteToServer3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes SaveCompressedQuoteToServer3(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, ref string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus) {
            // Eleven arguments in declaration order; arKeys is a long array here, unlike the Guid
            // arrays of the initialize methods, and status is an enum sent by its XML form. Only
            // sXML is ref, so it is the one value read back.
            object[] results = this.Invoke("SaveCompressedQuoteToServer3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        sXML,
                        clientFormat,
                        status,
                        QueueID,
                        quoteNumber,
                        UpdateQuoteStatus});
            // Eleven values go out but results has two entries: index 0 the return code and index
            // 1 the reply's sXML.
            sXML = ((string)(results[1]));
            // Status from slot 0.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveCompressedQuoteToServer3(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus, System.AsyncCallback callback, object asyncState) {
            // sXML is sent by value; its returned content is read through
            // EndSaveCompressedQuoteToServer3.
            return this.BeginInvoke("SaveCompressedQuoteToServer3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        sXML,
                        clientFormat,
                        status,
                        QueueID,
                        quoteNumber,
                        UpdateQuoteStatus}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndSaveCompressedQuoteToServer3(System.IAsyncResult asyncResult, out string sXML) {
            // Must be paired with BeginSaveCompressedQuoteToServer3; a failed request is rethrown
            // here.
            object[] results = this.EndInvoke(asyncResult);
            // Slot 1 becomes the out sXML.
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void SaveCompressedQuoteToServer3Async(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus) {
            // Forwards all eleven values with a null userState.
            this.SaveCompressedQuoteToServer3Async(arKeys, userID, machineID, quoteID, quoteLastUpdated, sXML, clientFormat, status, QueueID, quoteNumber, UpdateQuoteStatus, null);
        }

        /// <remarks/>
        public void SaveCompressedQuoteToServer3Async(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus, object userState) {
            // Shared delegate, created once for this operation.
            if ((this.SaveCompressedQuoteToServer3OperationCompleted == null)) {
                this.SaveCompressedQuoteToServer3OperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveCompressedQuoteToServer3OperationCompleted);
            }
            // Non-blocking; the updated sXML reaches the caller only through
            // SaveCompressedQuoteToServer3Completed.
            this.InvokeAsync("SaveCompressedQuoteToServer3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        sXML,
                        clientFormat,
                        status,
                        QueueID,
                        quoteNumber,
                        UpdateQuoteStatus}, this.SaveCompressedQuoteToServer3OperationCompleted, userState);
        }

        /// <summary>
        /// Converts the posted completion into SaveCompressedQuoteToServer3Completed.
        /// </summary>
        private void OnSaveCompressedQuoteToServer3OperationCompleted(object arg) {
            // Dropped when there is no subscriber.
            if ((this.SaveCompressedQuoteToServer3Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results carries the return code and the reply's sXML.
                this.SaveCompressedQuoteToServer3Completed(this, new SaveCompressedQuoteToServer3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveCompressedQuoteToServer4", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes SaveCompressedQuoteToServer4(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, ref string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus, bool KeepCertifiedStatus) {
            // Same as SaveCompressedQuoteToServer3 with KeepCertifiedStatus appended as the
            // twelfth argument; the order must stay in step with the declared parameters.
            object[] results = this.Invoke("SaveCompressedQuoteToServer4", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        sXML,
                        clientFormat,
                        status,
                        QueueID,
                        quoteNumber,
                        UpdateQuoteStatus,
                        KeepCertifiedStatus});
            // sXML is still the only ref parameter, so it is again results[1] despite twelve
            // arguments sent.
            sXML = ((string)(results[1]));
            // Status from slot 0.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveCompressedQuoteToServer4(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus, bool KeepCertifiedStatus, System.AsyncCallback callback, object asyncState) {
            // Twelve inputs plus callback and state; sXML goes out by value.
            return this.BeginInvoke("SaveCompressedQuoteToServer4", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        sXML,
                        clientFormat,
                        status,
                        QueueID,
                        quoteNumber,
                        UpdateQuoteStatus,
                        KeepCertifiedStatus}, callback, asyncState);
        }

        /// <remarks/>
        public WeltaRia.WebCommon.ReturnCodes EndSaveCompressedQuoteToServer4(System.IAsyncResult asyncResult, out string sXML) {
            // Finishes the call begun by BeginSaveCompressedQuoteToServer4, rethrowing a failed
            // request.
            object[] results = this.EndInvoke(asyncResult);
            // The out sXML comes from slot 1.
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void SaveCompressedQuoteToServer4Async(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus, bool KeepCertifiedStatus) {
            // Passes a null userState to the full overload.
            this.SaveCompressedQuoteToServer4Async(arKeys, userID, machineID, quoteID, quoteLastUpdated, sXML, clientFormat, status, QueueID, quoteNumber, UpdateQuoteStatus, KeepCertifiedStatus, null);
        }

        /// <remarks/>
        public void SaveCompressedQuoteToServer4Async(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string sXML, string clientFormat, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, System.Guid QueueID, string quoteNumber, bool UpdateQuoteStatus, bool KeepCertifiedStatus, object userState) {
            // Creates the completion delegate on first use and reuses it afterwards.
            if ((this.SaveCompressedQuoteToServer4OperationCompleted == null)) {
                this.SaveCompressedQuoteToServer4OperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveCompressedQuoteToServer4OperationCompleted);
            }
            // Returns at once; the result is handed to the stored callback on the synchronization
            // context captured by this call.
            this.InvokeAsync("SaveCompressedQuoteToServer4", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        sXML,
                        clientFormat,
                        status,
                        QueueID,
                        quoteNumber,
                        UpdateQuoteStatus,
                        KeepCertifiedStatus}, this.SaveCompressedQuoteToServer4OperationCompleted, userState);
        }
    }
}
