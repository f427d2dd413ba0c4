/*
 * Client-side SOAP proxy operations for reading quote and line-item history, checking purchase
 * order numbers, credit limits and line-item IDs, saving user pricing and discount data, booking a
 * quote and fetching a stock unit's configuration. Each operation comes in up to three shapes, and
 * each shape goes through the base SoapHttpClientProtocol: a blocking method over Invoke, a
 * Begin/End pair over BeginInvoke and EndInvoke, and an event-based XxxAsync pair over InvokeAsync
 * whose private OnXxxOperationCompleted handler raises the public XxxCompleted event. The blocking
 * and End methods unpack one result array: slot 0 is cast to ReturnCodes and later slots to the
 * out or ref values in declared order. Each SOAP method declared here sends and receives the
 * ZALDETIASoapHeaderValue header, so that member is state shared by every call on one instance.
 * Warning 1591 (missing XML documentation) is turned off for these public members and turned back
 * on at the end.
 */
#pragma warning disable 1591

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
        public void GetLineItemHistoryLineNumbersAsync(System.Guid quoteID, object userState) {
            // The SendOrPostCallback is built on first use and cached in the field, so later calls
            // reuse one delegate instead of allocating a new one each time. Every XxxAsync method
            // below guards its own cached field with this same lazy check.
            if ((this.GetLineItemHistoryLineNumbersOperationCompleted == null)) {
                this.GetLineItemHistoryLineNumbersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLineItemHistoryLineNumbersOperationCompleted);
            }
            // InvokeAsync returns at once. When the reply is processed, the cached callback runs
            // with an InvokeCompletedEventArgs, posted through the synchronization context
            // captured when this call was made, or on a pool thread when there was none. A UI
            // caller therefore gets the completion on its own thread.
            this.InvokeAsync("GetLineItemHistoryLineNumbers", new object[] {
                        quoteID}, this.GetLineItemHistoryLineNumbersOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once per finished asynchronous call. The public event is read when the call
        /// completes, not when it starts, so a handler attached after the Async call but before the
        /// reply still receives it. With no handler attached, the result and any error are
        /// discarded without notice.
        /// </summary>
        private void OnGetLineItemHistoryLineNumbersOperationCompleted(object arg) {
            if ((this.GetLineItemHistoryLineNumbersCompleted != null)) {
                // The object passed back by InvokeAsync is an InvokeCompletedEventArgs. Its
                // Results array has the same layout as the blocking method's result array. Error
                // or Cancelled is set when the call failed or was cancelled.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are handed to the typed args in that
                // constructor order. UserState is the object given to the Async call, which lets
                // one handler tell overlapping calls apart.
                this.GetLineItemHistoryLineNumbersCompleted(this, new GetLineItemHistoryLineNumbersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadLineItemMasterHistory", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadLineItemMasterHistory(System.Guid quoteID, int majorNumber, out string compressedHistoryEntryList) {
            // Invoke finds the SOAP settings by this operation name and serializes the array by
            // position against this method's parameters, so the count and order must match the
            // signature. Because the header is InOut, ZALDETIASoapHeaderValue is sent with the
            // request and replaced by the header the response carries. The results array holds the
            // return code in slot 0, then out values in declared order.
            object[] results = this.Invoke("LoadLineItemMasterHistory", new object[] {
                        quoteID,
                        majorNumber});
            // The compressed history list is the only out value, so it sits in slot 1. The proxy
            // decodes nothing and returns the string exactly as the reply deserialized it.
            compressedHistoryEntryList = ((string)(results[1]));
            // A failure the server reports as a ReturnCodes value still leaves the out string
            // assigned. A SOAP fault or transport failure instead throws from Invoke, and neither
            // value is assigned.
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginLoadLineItemMasterHistory(System.Guid quoteID, int majorNumber, System.AsyncCallback callback, object asyncState) {
            // Sends the same request without blocking and returns the IAsyncResult that must later
            // be passed to EndLoadLineItemMasterHistory. The callback and asyncState go to the
            // base class untouched.
            return this.BeginInvoke("LoadLineItemMasterHistory", new object[] {
                        quoteID,
                        majorNumber}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadLineItemMasterHistory(System.IAsyncResult asyncResult, out string compressedHistoryEntryList) {
            // EndInvoke blocks until the reply arrives if it has not yet come, and rethrows any
            // failure of the call. The out value is therefore assigned only when a reply was
            // decoded.
            object[] results = this.EndInvoke(asyncResult);
            // Same slot layout as the blocking method: the history string in slot 1 and the code
            // in slot 0.
            compressedHistoryEntryList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadLineItemMasterHistoryAsync(System.Guid quoteID, int majorNumber) {
            // Convenience overload that forwards with a null userState, so the completed event's
            // UserState will be null.
            this.LoadLineItemMasterHistoryAsync(quoteID, majorNumber, null);
        }
        
        /// <remarks/>
        public void LoadLineItemMasterHistoryAsync(System.Guid quoteID, int majorNumber, object userState) {
            // Lazy creation of this operation's own callback, separate from the other operations'
            // fields, so completions never cross between operations.
            if ((this.LoadLineItemMasterHistoryOperationCompleted == null)) {
                this.LoadLineItemMasterHistoryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadLineItemMasterHistoryOperationCompleted);
            }
            // The argument order here must match the blocking call, because the same operation
            // metadata, looked up by name, serializes both.
            this.InvokeAsync("LoadLineItemMasterHistory", new object[] {
                        quoteID,
                        majorNumber}, this.LoadLineItemMasterHistoryOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises LoadLineItemMasterHistoryCompleted only if a handler is attached when the reply
        /// arrives; otherwise the outcome is dropped.
        /// </summary>
        private void OnLoadLineItemMasterHistoryOperationCompleted(object arg) {
            if ((this.LoadLineItemMasterHistoryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadLineItemMasterHistoryCompleted(this, new LoadLineItemMasterHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadLineItemHistory", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadLineItemHistory(System.Guid quoteID, int majorNumber, int minorNumber, out string compressedHistoryEntryList) {
            // Three inputs in declared order. The minor number travels alongside the major number,
            // whereas LoadLineItemMasterHistory sends only the major number.
            object[] results = this.Invoke("LoadLineItemHistory", new object[] {
                        quoteID,
                        majorNumber,
                        minorNumber});
            // One out value again, so the compressed list is in slot 1 and the code in slot 0.
            compressedHistoryEntryList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginLoadLineItemHistory(System.Guid quoteID, int majorNumber, int minorNumber, System.AsyncCallback callback, object asyncState) {
            // The Begin form sends the same three inputs in the same order. Its result comes only
            // through EndLoadLineItemHistory.
            return this.BeginInvoke("LoadLineItemHistory", new object[] {
                        quoteID,
                        majorNumber,
                        minorNumber}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadLineItemHistory(System.IAsyncResult asyncResult, out string compressedHistoryEntryList) {
            // Blocks if needed, then rethrows a failed call's exception before any slot is read.
            object[] results = this.EndInvoke(asyncResult);
            compressedHistoryEntryList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadLineItemHistoryAsync(System.Guid quoteID, int majorNumber, int minorNumber) {
            // Forwards with a null userState.
            this.LoadLineItemHistoryAsync(quoteID, majorNumber, minorNumber, null);
        }
        
        /// <remarks/>
        public void LoadLineItemHistoryAsync(System.Guid quoteID, int majorNumber, int minorNumber, object userState) {
            // Same lazy, per-operation callback caching as the other Async methods.
            if ((this.LoadLineItemHistoryOperationCompleted == null)) {
                this.LoadLineItemHistoryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadLineItemHistoryOperationCompleted);
            }
            this.InvokeAsync("LoadLineItemHistory", new object[] {
                        quoteID,
                        majorNumber,
                        minorNumber}, this.LoadLineItemHistoryOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for LoadLineItemHistoryAsync. It does nothing when no handler is
        /// attached.
        /// </summary>
        private void OnLoadLineItemHistoryOperationCompleted(object arg) {
            if ((this.LoadLineItemHistoryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadLineItemHistoryCompleted(this, new LoadLineItemHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadQuoteHistory", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadQuoteHistory(System.Guid quoteID, out string compressedHistoryEntryList) {
            // Only the quote ID is sent. The reply has the same shape as the two line-item history
            // calls, with the compressed list in slot 1.
            object[] results = this.Invoke("LoadQuoteHistory", new object[] {
                        quoteID});
            compressedHistoryEntryList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginLoadQuoteHistory(System.Guid quoteID, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start. The IAsyncResult it returns must be given to
            // EndLoadQuoteHistory.
            return this.BeginInvoke("LoadQuoteHistory", new object[] {
                        quoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadQuoteHistory(System.IAsyncResult asyncResult, out string compressedHistoryEntryList) {
            // EndInvoke waits for the reply and rethrows a failure before the out string is set.
            object[] results = this.EndInvoke(asyncResult);
            compressedHistoryEntryList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadQuoteHistoryAsync(System.Guid quoteID) {
            // Forwards with a null userState.
            this.LoadQuoteHistoryAsync(quoteID, null);
        }
        
        /// <remarks/>
        public void LoadQuoteHistoryAsync(System.Guid quoteID, object userState) {
            // Creates this operation's callback once and reuses it afterwards.
            if ((this.LoadQuoteHistoryOperationCompleted == null)) {
                this.LoadQuoteHistoryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadQuoteHistoryOperationCompleted);
            }
            this.InvokeAsync("LoadQuoteHistory", new object[] {
                        quoteID}, this.LoadQuoteHistoryOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises LoadQuoteHistoryCompleted when a handler is present; otherwise the reply is
        /// dropped.
        /// </summary>
        private void OnLoadQuoteHistoryOperationCompleted(object arg) {
            if ((this.LoadQuoteHistoryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadQuoteHistoryCompleted(this, new LoadQuoteHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateChildQuoteFlag", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateChildQuoteFlag(System.Guid quotationID, int childQuotesCount) {
            // Two inputs and no out parameters. The reply carries only a return code.
            object[] results = this.Invoke("UpdateChildQuoteFlag", new object[] {
                        quotationID,
                        childQuotesCount});
            // With no out values, only slot 0 is read.
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginUpdateChildQuoteFlag(System.Guid quotationID, int childQuotesCount, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start of the same two-argument request.
            return this.BeginInvoke("UpdateChildQuoteFlag", new object[] {
                        quotationID,
                        childQuotesCount}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdateChildQuoteFlag(System.IAsyncResult asyncResult) {
            // The End form also returns just the code. A failed call throws here instead of
            // returning one.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdateChildQuoteFlagAsync(System.Guid quotationID, int childQuotesCount) {
            // Forwards with a null userState.
            this.UpdateChildQuoteFlagAsync(quotationID, childQuotesCount, null);
        }
        
        /// <remarks/>
        public void UpdateChildQuoteFlagAsync(System.Guid quotationID, int childQuotesCount, object userState) {
            // Lazy callback creation for this operation.
            if ((this.UpdateChildQuoteFlagOperationCompleted == null)) {
                this.UpdateChildQuoteFlagOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateChildQuoteFlagOperationCompleted);
            }
            this.InvokeAsync("UpdateChildQuoteFlag", new object[] {
                        quotationID,
                        childQuotesCount}, this.UpdateChildQuoteFlagOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UpdateChildQuoteFlagAsync. It does nothing without a subscriber.
        /// </summary>
        private void OnUpdateChildQuoteFlagOperationCompleted(object arg) {
            if ((this.UpdateChildQuoteFlagCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateChildQuoteFlagCompleted(this, new UpdateChildQuoteFlagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DuplicatePONumber", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DuplicatePONumber(string PONumber, System.Guid ClientID, ref bool Duplicate) {
            // Duplicate is a ref parameter, so its current value is serialized into the request as
            // the third argument, and the value in the reply replaces it.
            object[] results = this.Invoke("DuplicatePONumber", new object[] {
                        PONumber,
                        ClientID,
                        Duplicate});
            // Slot 1 holds Duplicate's returned value. The caller's variable is overwritten on
            // every successful call, even when the server returns the same value it was sent.
            Duplicate = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDuplicatePONumber(string PONumber, System.Guid ClientID, bool Duplicate, System.AsyncCallback callback, object asyncState) {
            // In the Begin form Duplicate is a plain input, so the variable passed here is never
            // updated. The returned value arrives only through the out parameter of
            // EndDuplicatePONumber.
            return this.BeginInvoke("DuplicatePONumber", new object[] {
                        PONumber,
                        ClientID,
                        Duplicate}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDuplicatePONumber(System.IAsyncResult asyncResult, out bool Duplicate) {
            // Rethrows a failed call's error before the returned flag is read from slot 1.
            object[] results = this.EndInvoke(asyncResult);
            Duplicate = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DuplicatePONumberAsync(string PONumber, System.Guid ClientID, bool Duplicate) {
            // Forwards all three inputs with a null userState. The returned flag reaches the
            // caller only through the completed event's args.
            this.DuplicatePONumberAsync(PONumber, ClientID, Duplicate, null);
        }
        
        /// <remarks/>
        public void DuplicatePONumberAsync(string PONumber, System.Guid ClientID, bool Duplicate, object userState) {
            // Lazy callback creation for this operation.
            if ((this.DuplicatePONumberOperationCompleted == null)) {
                this.DuplicatePONumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDuplicatePONumberOperationCompleted);
            }
            // Duplicate is sent as the third argument, as in the blocking call.
            this.InvokeAsync("DuplicatePONumber", new object[] {
                        PONumber,
                        ClientID,
                        Duplicate}, this.DuplicatePONumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for DuplicatePONumberAsync. It does nothing without a subscriber.
        /// </summary>
        private void OnDuplicatePONumberOperationCompleted(object arg) {
            if ((this.DuplicatePONumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DuplicatePONumberCompleted(this, new DuplicatePONumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WillQuoteExceedClientCreditLimit", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes WillQuoteExceedClientCreditLimit(System.Guid ClientID, System.Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity, out bool ExceedsCreditLimit) {
            // Ten inputs whose order and types must follow the signature exactly. QuotePrice is a
            // double and CashDeposits a decimal, each serialized in its own XML number form. Six
            // of the inputs are bools, so swapping two adjacent flags here or at a call site still
            // compiles but silently changes the request.
            object[] results = this.Invoke("WillQuoteExceedClientCreditLimit", new object[] {
                        ClientID,
                        QuoteID,
                        QuotePrice,
                        CashDeposits,
                        CalculateQuoteInfoOnServer,
                        CheckOutstandingQuotes,
                        DeductCashDeposits,
                        DeductCreditMemos,
                        PackingChargeInHandling,
                        PackingChargeUseQuantity});
            // ExceedsCreditLimit is the only out value and sits in slot 1.
            ExceedsCreditLimit = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginWillQuoteExceedClientCreditLimit(System.Guid ClientID, System.Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity, System.AsyncCallback callback, object asyncState) {
            // The Begin form sends the ten inputs in the same order as the blocking call.
            return this.BeginInvoke("WillQuoteExceedClientCreditLimit", new object[] {
                        ClientID,
                        QuoteID,
                        QuotePrice,
                        CashDeposits,
                        CalculateQuoteInfoOnServer,
                        CheckOutstandingQuotes,
                        DeductCashDeposits,
                        DeductCreditMemos,
                        PackingChargeInHandling,
                        PackingChargeUseQuantity}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndWillQuoteExceedClientCreditLimit(System.IAsyncResult asyncResult, out bool ExceedsCreditLimit) {
            // Rethrows a failed call's error before ExceedsCreditLimit is assigned.
            object[] results = this.EndInvoke(asyncResult);
            ExceedsCreditLimit = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void WillQuoteExceedClientCreditLimitAsync(System.Guid ClientID, System.Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity) {
            // Passes the ten inputs straight through in the same order and adds a null userState.
            this.WillQuoteExceedClientCreditLimitAsync(ClientID, QuoteID, QuotePrice, CashDeposits, CalculateQuoteInfoOnServer, CheckOutstandingQuotes, DeductCashDeposits, DeductCreditMemos, PackingChargeInHandling, PackingChargeUseQuantity, null);
        }
        
        /// <remarks/>
        public void WillQuoteExceedClientCreditLimitAsync(System.Guid ClientID, System.Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity, object userState) {
            // Lazy callback creation for this operation.
            if ((this.WillQuoteExceedClientCreditLimitOperationCompleted == null)) {
                this.WillQuoteExceedClientCreditLimitOperationCompleted = new System.Threading.SendOrPostCallback(this.OnWillQuoteExceedClientCreditLimitOperationCompleted);
            }
            // Same ten-argument order as the blocking method. Any change to the order must be made
            // in all three shapes together.
            this.InvokeAsync("WillQuoteExceedClientCreditLimit", new object[] {
                        ClientID,
                        QuoteID,
                        QuotePrice,
                        CashDeposits,
                        CalculateQuoteInfoOnServer,
                        CheckOutstandingQuotes,
                        DeductCashDeposits,
                        DeductCreditMemos,
                        PackingChargeInHandling,
                        PackingChargeUseQuantity}, this.WillQuoteExceedClientCreditLimitOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for WillQuoteExceedClientCreditLimitAsync. It does nothing when no
        /// handler is attached.
        /// </summary>
        private void OnWillQuoteExceedClientCreditLimitOperationCompleted(object arg) {
            if ((this.WillQuoteExceedClientCreditLimitCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.WillQuoteExceedClientCreditLimitCompleted(this, new WillQuoteExceedClientCreditLimitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateLineItemMasterIDs", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ValidateLineItemMasterIDs(System.Guid QuoteID, System.Guid[] LineItemMasterIDs, out bool Valid) {
            // The Guid array is serialized as an XML array under the LineItemMasterIDs element.
            // The reply returns a single flag.
            object[] results = this.Invoke("ValidateLineItemMasterIDs", new object[] {
                        QuoteID,
                        LineItemMasterIDs});
            // Valid is the only out value and sits in slot 1.
            Valid = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginValidateLineItemMasterIDs(System.Guid QuoteID, System.Guid[] LineItemMasterIDs, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start of the same two-argument request.
            return this.BeginInvoke("ValidateLineItemMasterIDs", new object[] {
                        QuoteID,
                        LineItemMasterIDs}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndValidateLineItemMasterIDs(System.IAsyncResult asyncResult, out bool Valid) {
            // Rethrows a failed call's error before Valid is read.
            object[] results = this.EndInvoke(asyncResult);
            Valid = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void ValidateLineItemMasterIDsAsync(System.Guid QuoteID, System.Guid[] LineItemMasterIDs) {
            // Forwards with a null userState.
            this.ValidateLineItemMasterIDsAsync(QuoteID, LineItemMasterIDs, null);
        }
        
        /// <remarks/>
        public void ValidateLineItemMasterIDsAsync(System.Guid QuoteID, System.Guid[] LineItemMasterIDs, object userState) {
            // Lazy callback creation for this operation.
            if ((this.ValidateLineItemMasterIDsOperationCompleted == null)) {
                this.ValidateLineItemMasterIDsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnValidateLineItemMasterIDsOperationCompleted);
            }
            this.InvokeAsync("ValidateLineItemMasterIDs", new object[] {
                        QuoteID,
                        LineItemMasterIDs}, this.ValidateLineItemMasterIDsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for ValidateLineItemMasterIDsAsync. It does nothing without a
        /// subscriber.
        /// </summary>
        private void OnValidateLineItemMasterIDsOperationCompleted(object arg) {
            if ((this.ValidateLineItemMasterIDsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ValidateLineItemMasterIDsCompleted(this, new ValidateLineItemMasterIDsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUserPricingPreferences", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUserPricingPreferences(string serializedInput, out string serializedOutput) {
            // The input and output are opaque strings to this proxy. Callers produce and parse
            // their contents; the proxy only carries them across.
            object[] results = this.Invoke("SaveUserPricingPreferences", new object[] {
                        serializedInput});
            // The serialized output is the only out value and sits in slot 1, assigned as
            // received.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveUserPricingPreferences(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start. The IAsyncResult must be given to EndSaveUserPricingPreferences.
            return this.BeginInvoke("SaveUserPricingPreferences", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveUserPricingPreferences(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Rethrows a failed call's error before the output string is assigned.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveUserPricingPreferencesAsync(string serializedInput) {
            // Forwards with a null userState.
            this.SaveUserPricingPreferencesAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void SaveUserPricingPreferencesAsync(string serializedInput, object userState) {
            // Lazy callback creation for this operation.
            if ((this.SaveUserPricingPreferencesOperationCompleted == null)) {
                this.SaveUserPricingPreferencesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveUserPricingPreferencesOperationCompleted);
            }
            this.InvokeAsync("SaveUserPricingPreferences", new object[] {
                        serializedInput}, this.SaveUserPricingPreferencesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SaveUserPricingPreferencesAsync. It does nothing without a
        /// subscriber.
        /// </summary>
        private void OnSaveUserPricingPreferencesOperationCompleted(object arg) {
            if ((this.SaveUserPricingPreferencesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveUserPricingPreferencesCompleted(this, new SaveUserPricingPreferencesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUserDiscountCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUserDiscountCodes(string serializedInput, out string serializedOutput) {
            // Same one-string-in, one-string-out shape as SaveUserPricingPreferences, but a
            // different operation name on the server.
            object[] results = this.Invoke("SaveUserDiscountCodes", new object[] {
                        serializedInput});
            // Slot 1 holds the serialized output string.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveUserDiscountCodes(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start. The IAsyncResult must be given to EndSaveUserDiscountCodes.
            return this.BeginInvoke("SaveUserDiscountCodes", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveUserDiscountCodes(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Rethrows a failed call's error before the output is assigned.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveUserDiscountCodesAsync(string serializedInput) {
            // Forwards with a null userState.
            this.SaveUserDiscountCodesAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void SaveUserDiscountCodesAsync(string serializedInput, object userState) {
            // Lazy callback creation for this operation.
            if ((this.SaveUserDiscountCodesOperationCompleted == null)) {
                this.SaveUserDiscountCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveUserDiscountCodesOperationCompleted);
            }
            this.InvokeAsync("SaveUserDiscountCodes", new object[] {
                        serializedInput}, this.SaveUserDiscountCodesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SaveUserDiscountCodesAsync. It does nothing without a subscriber.
        /// </summary>
        private void OnSaveUserDiscountCodesOperationCompleted(object arg) {
            if ((this.SaveUserDiscountCodesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveUserDiscountCodesCompleted(this, new SaveUserDiscountCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CompressedQuoteBook3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CompressedQuoteBook3(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string clientFormat, ref string booking, System.Guid QueueID, string sQuoteNumber, bool UpdateQuoteStatus) {
            // booking is a ref parameter, so it is sent as the seventh argument and replaced by
            // the server's returned value. The other nine inputs, including the long key array and
            // the three Guids, are only sent.
            object[] results = this.Invoke("CompressedQuoteBook3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        clientFormat,
                        booking,
                        QueueID,
                        sQuoteNumber,
                        UpdateQuoteStatus});
            // Of all ten arguments only booking comes back, so it occupies slot 1 and overwrites
            // the caller's string.
            booking = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginCompressedQuoteBook3(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string clientFormat, string booking, System.Guid QueueID, string sQuoteNumber, bool UpdateQuoteStatus, System.AsyncCallback callback, object asyncState) {
            // In the Begin form booking is passed by value and serves only as input. The updated
            // value is returned by EndCompressedQuoteBook3's out parameter.
            return this.BeginInvoke("CompressedQuoteBook3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        clientFormat,
                        booking,
                        QueueID,
                        sQuoteNumber,
                        UpdateQuoteStatus}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndCompressedQuoteBook3(System.IAsyncResult asyncResult, out string booking) {
            // Rethrows a failed call's error before booking is assigned.
            object[] results = this.EndInvoke(asyncResult);
            booking = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        public void CompressedQuoteBook3Async(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string clientFormat, string booking, System.Guid QueueID, string sQuoteNumber, bool UpdateQuoteStatus)
        {
            // Forwards with a null userState. The cast only names the parameter type; the
            // 11-argument overload is the only match either way.
            CompressedQuoteBook3Async(arKeys, userID, machineID, quoteID, quoteLastUpdated, clientFormat, booking, QueueID, sQuoteNumber, UpdateQuoteStatus, (object)null);
        }

        public void CompressedQuoteBook3Async(long[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quoteLastUpdated, string clientFormat, string booking, System.Guid QueueID, string sQuoteNumber, bool UpdateQuoteStatus, object userState)
        {
            // Lazy callback creation for this operation, so repeated bookings reuse one delegate.
            if ((this.CompressedQuoteBook3OperationCompleted == null))
            {
                this.CompressedQuoteBook3OperationCompleted = new System.Threading.SendOrPostCallback(this.OnCompressedQuoteBook3OperationCompleted);
            }
            // Argument order matches the blocking and Begin forms, with booking again in seventh
            // position.
            this.InvokeAsync("CompressedQuoteBook3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        quoteLastUpdated,
                        clientFormat,
                        booking,
                        QueueID,
                        sQuoteNumber,
                        UpdateQuoteStatus}, this.CompressedQuoteBook3OperationCompleted, userState);
        }

        /// <summary>
        /// Completion handler for CompressedQuoteBook3Async. It does nothing when no handler is
        /// attached when the reply arrives.
        /// </summary>
        private void OnCompressedQuoteBook3OperationCompleted(object arg)
        {
            if ((this.CompressedQuoteBook3Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args receive the raw Results, so the returned booking string can be
                // read from them just as slot 1 is read here.
                this.CompressedQuoteBook3Completed(this, new CompressedQuoteBook3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtainStockUnitUnitConfiguration", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ObtainStockUnitUnitConfiguration(int SKUID, out string UnitConfiguration, out int Version, out string HashCode, out int HashCodeCheckDigit) {
            // Only the SKU ID is sent. Four out values come back, so the result array has five
            // slots.
            object[] results = this.Invoke("ObtainStockUnitUnitConfiguration", new object[] {
                        SKUID});
            // Slots 1 to 4 map to UnitConfiguration, Version, HashCode and HashCodeCheckDigit in
            // declared order. Reordering the out parameters without changing these indices would
            // misassign values, and an int cast applied to a string slot would throw
            // InvalidCastException.
            UnitConfiguration = ((string)(results[1]));
            Version = ((int)(results[2]));
            HashCode = ((string)(results[3]));
            HashCodeCheckDigit = ((int)(results[4]));
            // The return code is read after all four out values have been assigned from a decoded
            // reply.
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginObtainStockUnitUnitConfiguration(int SKUID, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start with the single SKU ID. The IAsyncResult must be given to
            // EndObtainStockUnitUnitConfiguration.
            return this.BeginInvoke("ObtainStockUnitUnitConfiguration", new object[] {
                        SKUID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndObtainStockUnitUnitConfiguration(System.IAsyncResult asyncResult, out string UnitConfiguration, out int Version, out string HashCode, out int HashCodeCheckDigit) {
            // Rethrows a failed call's error before any of the four out values is assigned.
            object[] results = this.EndInvoke(asyncResult);
            // Same slot layout as the blocking method: configuration, version, hash and check
            // digit in slots 1 to 4.
            UnitConfiguration = ((string)(results[1]));
            Version = ((int)(results[2]));
            HashCode = ((string)(results[3]));
            HashCodeCheckDigit = ((int)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void ObtainStockUnitUnitConfigurationAsync(int SKUID) {
            // Forwards the SKU ID with a null userState to the overload that takes one.
            this.ObtainStockUnitUnitConfigurationAsync(SKUID, null);
        }
    }
}

#pragma warning restore 1591
