/*
 * Client-side proxy for a SOAP quote service, built on SoapHttpClientProtocol. Each remote
 * operation here comes in up to three forms: a blocking call, a Begin/End pair, and an event-based
 * Async call. The blocking and Begin forms put the in and ref arguments into an object array in
 * signature order. The reply comes back as an object array with the service's return value in slot
 * 0 and the out or ref values after it in declared order, and each is cast back out. The
 * event-based form creates one SendOrPostCallback per operation on first use, keeps it in a
 * per-operation field, and on completion raises that operation's Completed event with the raw
 * results, error, cancel flag and user state.
 */
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.IDataAccess;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Web.Services;
    
    
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <remarks/>
        public void SaveQuotePaymentAsync(System.Guid gQuoteID, string sXML, object userState) {
            // The callback delegate is created only on the first async call and reused after that,
            // so every SaveQuotePaymentAsync on this instance completes through the same handler.
            if ((this.SaveQuotePaymentOperationCompleted == null)) {
                this.SaveQuotePaymentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveQuotePaymentOperationCompleted);
            }
            // InvokeAsync returns at once. The outcome is posted later to
            // OnSaveQuotePaymentOperationCompleted through the synchronization context captured
            // when this call began, so a UI caller gets the event back on its own thread.
            // userState is what lets the event handler tell overlapping calls apart.
            this.InvokeAsync("SaveQuotePayment", new object[] {
                        gQuoteID,
                        sXML}, this.SaveQuotePaymentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Bridges the base class's untyped callback to the typed SaveQuotePaymentCompleted event;
        /// arg is the InvokeCompletedEventArgs the base class built for this call.
        /// </summary>
        private void OnSaveQuotePaymentOperationCompleted(object arg) {
            // With no subscriber, the outcome of the call, including any error, is dropped without
            // notice.
            if ((this.SaveQuotePaymentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled are handed to subscribers rather than thrown, so a handler
                // must check them before it reads any result from the event args.
                this.SaveQuotePaymentCompleted(this, new SaveQuotePaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuotePaymentsToRefund", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuotePaymentsToRefund(System.Guid clientID, out string XML) {
            // The name string must stay equal to this method's name: Invoke uses it to find the
            // SOAP action, namespaces and header binding declared in the attributes above. A SOAP
            // fault or a transport failure surfaces as an exception thrown from Invoke, so a
            // ReturnCodes value is only seen when an exchange completed.
            object[] results = this.Invoke("GetQuotePaymentsToRefund", new object[] {
                        clientID});
            // The reply array carries the return code at index 0 and the only out value at index
            // 1. A two-slot reply {code, text} therefore sets XML to text and returns code.
            XML = ((string)(results[1]));
            // The cast unboxes slot 0. If the reply carried a different type there, this throws
            // InvalidCastException instead of returning a code.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuotePaymentsToRefund(System.Guid clientID, System.AsyncCallback callback, object asyncState) {
            // Passing the synchronous method's name lets BeginInvoke reuse the attributes declared
            // on GetQuotePaymentsToRefund. The returned IAsyncResult must later go to
            // EndGetQuotePaymentsToRefund to get XML back.
            return this.BeginInvoke("GetQuotePaymentsToRefund", new object[] {
                        clientID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuotePaymentsToRefund(System.IAsyncResult asyncResult, out string XML) {
            // EndInvoke blocks if the call has not finished yet, and it rethrows any failure from
            // the exchange here rather than in BeginGetQuotePaymentsToRefund.
            object[] results = this.EndInvoke(asyncResult);
            // Same slot layout as the blocking form: index 1 holds the XML out value.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetQuotePaymentsToRefundAsync(System.Guid clientID) {
            // Forwards with a null userState, so the Completed event cannot tell this call apart
            // from other calls that also pass null.
            this.GetQuotePaymentsToRefundAsync(clientID, null);
        }
        
        /// <remarks/>
        public void GetQuotePaymentsToRefundAsync(System.Guid clientID, object userState) {
            // Same lazy, one-time creation of the completion delegate as the other Async methods;
            // the field is shared by every GetQuotePaymentsToRefundAsync call on this instance.
            if ((this.GetQuotePaymentsToRefundOperationCompleted == null)) {
                this.GetQuotePaymentsToRefundOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuotePaymentsToRefundOperationCompleted);
            }
            this.InvokeAsync("GetQuotePaymentsToRefund", new object[] {
                        clientID}, this.GetQuotePaymentsToRefundOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the raw results in GetQuotePaymentsToRefundCompletedEventArgs so that subscribers
        /// get the reply with the same slot layout as EndGetQuotePaymentsToRefund.
        /// </summary>
        private void OnGetQuotePaymentsToRefundOperationCompleted(object arg) {
            if ((this.GetQuotePaymentsToRefundCompleted != null)) {
                // The cast is safe only because the base class always passes
                // InvokeCompletedEventArgs to callbacks registered through InvokeAsync.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuotePaymentsToRefundCompleted(this, new GetQuotePaymentsToRefundCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetQuoteStatus", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SetQuoteStatus(System.Guid gQuote, QuoteStatus eStatus) {
            // Because the header attribute is InOut, the ZALDETIASoapHeaderValue member goes out
            // with this request and is replaced by the header that comes back. Its value after a
            // call may differ from what was set before it.
            object[] results = this.Invoke("SetQuoteStatus", new object[] {
                        gQuote,
                        eStatus});
            // SetQuoteStatus has no out or ref values, so slot 0 is the only part of the reply
            // that is read.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSetQuoteStatus(System.Guid gQuote, QuoteStatus eStatus, System.AsyncCallback callback, object asyncState) {
            // eStatus goes into the request as an enum value; XmlSerializer writes enum members by
            // name, so renaming a QuoteStatus member changes what is sent.
            return this.BeginInvoke("SetQuoteStatus", new object[] {
                        gQuote,
                        eStatus}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSetQuoteStatus(System.IAsyncResult asyncResult) {
            // Any fault from the call is rethrown here; otherwise only the return code is read.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SetQuoteStatusAsync(System.Guid gQuote, QuoteStatus eStatus) {
            // Forwards with a null userState.
            this.SetQuoteStatusAsync(gQuote, eStatus, null);
        }
        
        /// <remarks/>
        public void SetQuoteStatusAsync(System.Guid gQuote, QuoteStatus eStatus, object userState) {
            // Creates the completion delegate on first use; later calls reuse it.
            if ((this.SetQuoteStatusOperationCompleted == null)) {
                this.SetQuoteStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetQuoteStatusOperationCompleted);
            }
            // The argument order, gQuote then eStatus, must match the signature of SetQuoteStatus,
            // because the base class serializes the array against that method's parameters.
            this.InvokeAsync("SetQuoteStatus", new object[] {
                        gQuote,
                        eStatus}, this.SetQuoteStatusOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SetQuoteStatusCompleted only if a handler is attached.
        /// </summary>
        private void OnSetQuoteStatusOperationCompleted(object arg) {
            if ((this.SetQuoteStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SetQuoteStatusCompleted(this, new SetQuoteStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddToRestoreQuoteQueue", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddToRestoreQuoteQueue(System.Guid[] quoteIDs, System.Guid userID, System.Guid machineID, ref QuoteInfo[] quoteInfoList, ref string errorMessage) {
            // Both ref arguments are sent in the request as well as read back, so whatever
            // quoteInfoList and errorMessage hold before the call travels to the service along
            // with the IDs.
            object[] results = this.Invoke("AddToRestoreQuoteQueue", new object[] {
                        quoteIDs,
                        userID,
                        machineID,
                        quoteInfoList,
                        errorMessage});
            // The reply slots follow the order of the ref parameters: 1 is quoteInfoList and 2 is
            // errorMessage. A three-slot reply {code, list, text} overwrites both caller variables
            // and returns code.
            quoteInfoList = ((QuoteInfo[])(results[1]));
            errorMessage = ((string)(results[2]));
            // The caller's variables are already replaced before the code is returned, even when
            // the code reports a failure.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginAddToRestoreQuoteQueue(System.Guid[] quoteIDs, System.Guid userID, System.Guid machineID, QuoteInfo[] quoteInfoList, string errorMessage, System.AsyncCallback callback, object asyncState) {
            // The Begin form takes the ref values by value, because an asynchronous call cannot
            // write back into the caller's variables; the updated values come only from
            // EndAddToRestoreQuoteQueue.
            return this.BeginInvoke("AddToRestoreQuoteQueue", new object[] {
                        quoteIDs,
                        userID,
                        machineID,
                        quoteInfoList,
                        errorMessage}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndAddToRestoreQuoteQueue(System.IAsyncResult asyncResult, out QuoteInfo[] quoteInfoList, out string errorMessage) {
            // Any fault is rethrown here, before the out parameters are assigned.
            object[] results = this.EndInvoke(asyncResult);
            // Slots 1 and 2 become out parameters here, in the same order the blocking form uses
            // for its ref parameters.
            quoteInfoList = ((QuoteInfo[])(results[1]));
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void AddToRestoreQuoteQueueAsync(System.Guid[] quoteIDs, System.Guid userID, System.Guid machineID, QuoteInfo[] quoteInfoList, string errorMessage) {
            // Forwards with a null userState.
            this.AddToRestoreQuoteQueueAsync(quoteIDs, userID, machineID, quoteInfoList, errorMessage, null);
        }
        
        /// <remarks/>
        public void AddToRestoreQuoteQueueAsync(System.Guid[] quoteIDs, System.Guid userID, System.Guid machineID, QuoteInfo[] quoteInfoList, string errorMessage, object userState) {
            // One completion delegate per instance, created lazily like the other operations.
            if ((this.AddToRestoreQuoteQueueOperationCompleted == null)) {
                this.AddToRestoreQuoteQueueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddToRestoreQuoteQueueOperationCompleted);
            }
            // The async form also sends the current quoteInfoList and errorMessage; the service's
            // replacements reach the caller only inside AddToRestoreQuoteQueueCompletedEventArgs.
            this.InvokeAsync("AddToRestoreQuoteQueue", new object[] {
                        quoteIDs,
                        userID,
                        machineID,
                        quoteInfoList,
                        errorMessage}, this.AddToRestoreQuoteQueueOperationCompleted, userState);
        }
        
        /// <summary>
        /// Without a subscriber to AddToRestoreQuoteQueueCompleted, the returned quote list and
        /// error text are lost.
        /// </summary>
        private void OnAddToRestoreQuoteQueueOperationCompleted(object arg) {
            if ((this.AddToRestoreQuoteQueueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddToRestoreQuoteQueueCompleted(this, new AddToRestoreQuoteQueueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetArchivedQuoteNumber", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetArchivedQuoteNumber(System.Guid quoteID, ref string quoteNumber, ref string errorMessage) {
            // quoteNumber and errorMessage are sent with their current values and replaced by the
            // reply, so a caller can pass any starting value and must read them again after the
            // call.
            object[] results = this.Invoke("GetArchivedQuoteNumber", new object[] {
                        quoteID,
                        quoteNumber,
                        errorMessage});
            // Slot 1 is quoteNumber and slot 2 is errorMessage, matching the order of the ref
            // parameters in the signature.
            quoteNumber = ((string)(results[1]));
            errorMessage = ((string)(results[2]));
            // The code is returned after both strings are written back, whatever the code says.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetArchivedQuoteNumber(System.Guid quoteID, string quoteNumber, string errorMessage, System.AsyncCallback callback, object asyncState) {
            // Both strings are taken by value here; their updated values come out of
            // EndGetArchivedQuoteNumber.
            return this.BeginInvoke("GetArchivedQuoteNumber", new object[] {
                        quoteID,
                        quoteNumber,
                        errorMessage}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetArchivedQuoteNumber(System.IAsyncResult asyncResult, out string quoteNumber, out string errorMessage) {
            // Rethrows any failure from the exchange before reading the slots.
            object[] results = this.EndInvoke(asyncResult);
            // The same layout as the blocking form: 1 is quoteNumber, 2 is errorMessage.
            quoteNumber = ((string)(results[1]));
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetArchivedQuoteNumberAsync(System.Guid quoteID, string quoteNumber, string errorMessage) {
            // Forwards with a null userState.
            this.GetArchivedQuoteNumberAsync(quoteID, quoteNumber, errorMessage, null);
        }
        
        /// <remarks/>
        public void GetArchivedQuoteNumberAsync(System.Guid quoteID, string quoteNumber, string errorMessage, object userState) {
            // Creates the completion delegate only on the first call.
            if ((this.GetArchivedQuoteNumberOperationCompleted == null)) {
                this.GetArchivedQuoteNumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetArchivedQuoteNumberOperationCompleted);
            }
            // Sends the starting values of quoteNumber and errorMessage; the results arrive
            // through GetArchivedQuoteNumberCompleted.
            this.InvokeAsync("GetArchivedQuoteNumber", new object[] {
                        quoteID,
                        quoteNumber,
                        errorMessage}, this.GetArchivedQuoteNumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes the base class's results, error, cancel flag and user state on unchanged.
        /// </summary>
        private void OnGetArchivedQuoteNumberOperationCompleted(object arg) {
            if ((this.GetArchivedQuoteNumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetArchivedQuoteNumberCompleted(this, new GetArchivedQuoteNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveLineLevelInstallationCharges", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveLineLevelInstallationCharges(System.Guid LineItemID, string sXML, bool UpdateLIMHashCode, System.Guid LineItemMasterID, string HashCode, System.Guid QuoteID) {
            // Six inputs are sent in signature order: LineItemID, sXML, UpdateLIMHashCode,
            // LineItemMasterID, HashCode, QuoteID. Reordering the array without the signature
            // would serialize values under the wrong element names or fail on type.
            object[] results = this.Invoke("SaveLineLevelInstallationCharges", new object[] {
                        LineItemID,
                        sXML,
                        UpdateLIMHashCode,
                        LineItemMasterID,
                        HashCode,
                        QuoteID});
            // The reply carries only the return code, so nothing is written back to the caller.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveLineLevelInstallationCharges(System.Guid LineItemID, string sXML, bool UpdateLIMHashCode, System.Guid LineItemMasterID, string HashCode, System.Guid QuoteID, System.AsyncCallback callback, object asyncState) {
            // The same six inputs in the same order as the blocking form, so both forms send
            // identical requests.
            return this.BeginInvoke("SaveLineLevelInstallationCharges", new object[] {
                        LineItemID,
                        sXML,
                        UpdateLIMHashCode,
                        LineItemMasterID,
                        HashCode,
                        QuoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveLineLevelInstallationCharges(System.IAsyncResult asyncResult) {
            // Any failure is rethrown here; otherwise only the code is read.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveLineLevelInstallationChargesAsync(System.Guid LineItemID, string sXML, bool UpdateLIMHashCode, System.Guid LineItemMasterID, string HashCode, System.Guid QuoteID) {
            // Forwards with a null userState.
            this.SaveLineLevelInstallationChargesAsync(LineItemID, sXML, UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID, null);
        }
        
        /// <remarks/>
        public void SaveLineLevelInstallationChargesAsync(System.Guid LineItemID, string sXML, bool UpdateLIMHashCode, System.Guid LineItemMasterID, string HashCode, System.Guid QuoteID, object userState) {
            // One completion delegate per instance, created lazily and reused.
            if ((this.SaveLineLevelInstallationChargesOperationCompleted == null)) {
                this.SaveLineLevelInstallationChargesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveLineLevelInstallationChargesOperationCompleted);
            }
            // The argument order must stay aligned with the signature of
            // SaveLineLevelInstallationCharges, whose metadata drives serialization.
            this.InvokeAsync("SaveLineLevelInstallationCharges", new object[] {
                        LineItemID,
                        sXML,
                        UpdateLIMHashCode,
                        LineItemMasterID,
                        HashCode,
                        QuoteID}, this.SaveLineLevelInstallationChargesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SaveLineLevelInstallationChargesCompleted only when a handler is attached.
        /// </summary>
        private void OnSaveLineLevelInstallationChargesOperationCompleted(object arg) {
            if ((this.SaveLineLevelInstallationChargesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveLineLevelInstallationChargesCompleted(this, new SaveLineLevelInstallationChargesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveQuoteNotes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveQuoteNotes(System.Guid quoteID, string quoteNotes) {
            // The notes text goes in the request as a plain string; the proxy does not check or
            // trim it.
            object[] results = this.Invoke("SaveQuoteNotes", new object[] {
                        quoteID,
                        quoteNotes});
            // SaveQuoteNotes has no out values, so only slot 0 is read.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveQuoteNotes(System.Guid quoteID, string quoteNotes, System.AsyncCallback callback, object asyncState) {
            // The Begin form for SaveQuoteNotes, paired with EndSaveQuoteNotes.
            return this.BeginInvoke("SaveQuoteNotes", new object[] {
                        quoteID,
                        quoteNotes}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveQuoteNotes(System.IAsyncResult asyncResult) {
            // Blocks until the call ends and rethrows any fault before returning the code.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveQuoteNotesAsync(System.Guid quoteID, string quoteNotes) {
            // Forwards with a null userState.
            this.SaveQuoteNotesAsync(quoteID, quoteNotes, null);
        }
        
        /// <remarks/>
        public void SaveQuoteNotesAsync(System.Guid quoteID, string quoteNotes, object userState) {
            // Creates the completion delegate on first use.
            if ((this.SaveQuoteNotesOperationCompleted == null)) {
                this.SaveQuoteNotesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveQuoteNotesOperationCompleted);
            }
            this.InvokeAsync("SaveQuoteNotes", new object[] {
                        quoteID,
                        quoteNotes}, this.SaveQuoteNotesOperationCompleted, userState);
        }
        
        /// <summary>
        /// The SaveQuoteNotes completion path; the outcome is dropped if no handler is attached.
        /// </summary>
        private void OnSaveQuoteNotesOperationCompleted(object arg) {
            if ((this.SaveQuoteNotesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveQuoteNotesCompleted(this, new SaveQuoteNotesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetResourceSchedulingSearchResultInfoForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetResourceSchedulingSearchResultInfoForQuote(ref string XML, System.Guid quoteID) {
            // XML comes first in both the request array and the signature, then quoteID. Its
            // current value is sent, and the reply's value replaces it.
            object[] results = this.Invoke("GetResourceSchedulingSearchResultInfoForQuote", new object[] {
                        XML,
                        quoteID});
            // Slot 1 is the XML returned by the service and overwrites the caller's variable.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetResourceSchedulingSearchResultInfoForQuote(string XML, System.Guid quoteID, System.AsyncCallback callback, object asyncState) {
            // The Begin form sends XML by value; the replacement text comes only from
            // EndGetResourceSchedulingSearchResultInfoForQuote.
            return this.BeginInvoke("GetResourceSchedulingSearchResultInfoForQuote", new object[] {
                        XML,
                        quoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetResourceSchedulingSearchResultInfoForQuote(System.IAsyncResult asyncResult, out string XML) {
            // Any fault from the exchange is rethrown here.
            object[] results = this.EndInvoke(asyncResult);
            // XML becomes an out parameter here, read from slot 1 as in the blocking form.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetResourceSchedulingSearchResultInfoForQuoteAsync(string XML, System.Guid quoteID) {
            // Forwards with a null userState.
            this.GetResourceSchedulingSearchResultInfoForQuoteAsync(XML, quoteID, null);
        }
        
        /// <remarks/>
        public void GetResourceSchedulingSearchResultInfoForQuoteAsync(string XML, System.Guid quoteID, object userState) {
            // One completion delegate per instance, created lazily.
            if ((this.GetResourceSchedulingSearchResultInfoForQuoteOperationCompleted == null)) {
                this.GetResourceSchedulingSearchResultInfoForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetResourceSchedulingSearchResultInfoForQuoteOperationCompleted);
            }
            this.InvokeAsync("GetResourceSchedulingSearchResultInfoForQuote", new object[] {
                        XML,
                        quoteID}, this.GetResourceSchedulingSearchResultInfoForQuoteOperationCompleted, userState);
        }
        
        /// <summary>
        /// The returned XML reaches the caller only through this event's args.
        /// </summary>
        private void OnGetResourceSchedulingSearchResultInfoForQuoteOperationCompleted(object arg) {
            if ((this.GetResourceSchedulingSearchResultInfoForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetResourceSchedulingSearchResultInfoForQuoteCompleted(this, new GetResourceSchedulingSearchResultInfoForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteNotesForQuotes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteNotesForQuotes(string serializedInput, out string serializedOutput) {
            // Input and output are both opaque strings here; this method does not parse or
            // validate either of them.
            object[] results = this.Invoke("GetQuoteNotesForQuotes", new object[] {
                        serializedInput});
            // Slot 1 is the serialized output, returned exactly as the reply carried it.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteNotesForQuotes(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Only serializedInput is sent; the output comes from EndGetQuoteNotesForQuotes.
            return this.BeginInvoke("GetQuoteNotesForQuotes", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuoteNotesForQuotes(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Rethrows any failure before reading the reply.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteNotesForQuotesAsync(string serializedInput) {
            // Forwards with a null userState.
            this.GetQuoteNotesForQuotesAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetQuoteNotesForQuotesAsync(string serializedInput, object userState) {
            // Creates the completion delegate on first use.
            if ((this.GetQuoteNotesForQuotesOperationCompleted == null)) {
                this.GetQuoteNotesForQuotesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteNotesForQuotesOperationCompleted);
            }
            this.InvokeAsync("GetQuoteNotesForQuotes", new object[] {
                        serializedInput}, this.GetQuoteNotesForQuotesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Delivers the reply for GetQuoteNotesForQuotes only to attached handlers.
        /// </summary>
        private void OnGetQuoteNotesForQuotesOperationCompleted(object arg) {
            if ((this.GetQuoteNotesForQuotesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteNotesForQuotesCompleted(this, new GetQuoteNotesForQuotesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNextChildQuoteNumber", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetNextChildQuoteNumber(System.Guid gQuoteID, out string sNextChildQuoteNumber) {
            // Only the parent quote's ID is sent; the next child number comes back as text rather
            // than as a numeric value.
            object[] results = this.Invoke("GetNextChildQuoteNumber", new object[] {
                        gQuoteID});
            // Slot 1 holds the child number string; the proxy does no formatting or parsing of it.
            sNextChildQuoteNumber = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetNextChildQuoteNumber(System.Guid gQuoteID, System.AsyncCallback callback, object asyncState) {
            // The Begin form for GetNextChildQuoteNumber, paired with EndGetNextChildQuoteNumber.
            return this.BeginInvoke("GetNextChildQuoteNumber", new object[] {
                        gQuoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetNextChildQuoteNumber(System.IAsyncResult asyncResult, out string sNextChildQuoteNumber) {
            // Rethrows any fault from the call before reading the slots.
            object[] results = this.EndInvoke(asyncResult);
            sNextChildQuoteNumber = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetNextChildQuoteNumberAsync(System.Guid gQuoteID) {
            // Forwards with a null userState.
            this.GetNextChildQuoteNumberAsync(gQuoteID, null);
        }
        
        /// <remarks/>
        public void GetNextChildQuoteNumberAsync(System.Guid gQuoteID, object userState) {
            // Creates the completion delegate on first use.
            if ((this.GetNextChildQuoteNumberOperationCompleted == null)) {
                this.GetNextChildQuoteNumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetNextChildQuoteNumberOperationCompleted);
            }
            this.InvokeAsync("GetNextChildQuoteNumber", new object[] {
                        gQuoteID}, this.GetNextChildQuoteNumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Delivers the child number to handlers of GetNextChildQuoteNumberCompleted.
        /// </summary>
        private void OnGetNextChildQuoteNumberOperationCompleted(object arg) {
            if ((this.GetNextChildQuoteNumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetNextChildQuoteNumberCompleted(this, new GetNextChildQuoteNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNextQuotenumber", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetNextQuotenumber(out string quoteNumber) {
            // The operation takes no inputs, but Invoke still needs an array, so an empty one is
            // passed. The reply still carries the code at 0 and the number at 1.
            object[] results = this.Invoke("GetNextQuotenumber", new object[0]);
            // The new quote number is read from slot 1 as a string.
            quoteNumber = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetNextQuotenumber(System.AsyncCallback callback, object asyncState) {
            // The empty argument array matches the blocking form, so both send the same empty
            // request body.
            return this.BeginInvoke("GetNextQuotenumber", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetNextQuotenumber(System.IAsyncResult asyncResult, out string quoteNumber) {
            // Rethrows any failure before reading the number.
            object[] results = this.EndInvoke(asyncResult);
            quoteNumber = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetNextQuotenumberAsync() {
            // Forwards with a null userState.
            this.GetNextQuotenumberAsync(null);
        }
        
        /// <remarks/>
        public void GetNextQuotenumberAsync(object userState) {
            // One completion delegate per instance, created lazily.
            if ((this.GetNextQuotenumberOperationCompleted == null)) {
                this.GetNextQuotenumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetNextQuotenumberOperationCompleted);
            }
            // No arguments are sent; the number arrives only through GetNextQuotenumberCompleted.
            this.InvokeAsync("GetNextQuotenumber", new object[0], this.GetNextQuotenumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Adapts the untyped callback to the typed event for GetNextQuotenumber.
        /// </summary>
        private void OnGetNextQuotenumberOperationCompleted(object arg) {
            if ((this.GetNextQuotenumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetNextQuotenumberCompleted(this, new GetNextQuotenumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPreparedByUsername", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPreparedByUsername(System.Guid quoteID, out string username) {
            // The quote ID is the only input; the username is returned as an out string.
            object[] results = this.Invoke("GetPreparedByUsername", new object[] {
                        quoteID});
            // Slot 1 holds the username.
            username = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPreparedByUsername(System.Guid quoteID, System.AsyncCallback callback, object asyncState) {
            // The Begin form for GetPreparedByUsername, paired with EndGetPreparedByUsername.
            return this.BeginInvoke("GetPreparedByUsername", new object[] {
                        quoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPreparedByUsername(System.IAsyncResult asyncResult, out string username) {
            // Rethrows any fault before the username is read.
            object[] results = this.EndInvoke(asyncResult);
            username = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetPreparedByUsernameAsync(System.Guid quoteID) {
            // Forwards with a null userState.
            this.GetPreparedByUsernameAsync(quoteID, null);
        }
        
        /// <remarks/>
        public void GetPreparedByUsernameAsync(System.Guid quoteID, object userState) {
            // Creates the completion delegate on first use.
            if ((this.GetPreparedByUsernameOperationCompleted == null)) {
                this.GetPreparedByUsernameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPreparedByUsernameOperationCompleted);
            }
            this.InvokeAsync("GetPreparedByUsername", new object[] {
                        quoteID}, this.GetPreparedByUsernameOperationCompleted, userState);
        }

        /// <summary>
        /// The username reaches async callers only through this event's args.
        /// </summary>
        private void OnGetPreparedByUsernameOperationCompleted(object arg) {
            if ((this.GetPreparedByUsernameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPreparedByUsernameCompleted(this, new GetPreparedByUsernameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDXFForLineItem", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetDXFForLineItem(string quotePONumber, string lineNumber, bool includeDimensions, bool includeText, out string dxfData, out bool exportSuccess) {
            // Four inputs go out in signature order: the PO number and line number as strings,
            // then the two bool options.
            object[] results = this.Invoke("GetDXFForLineItem", new object[] {
                        quotePONumber,
                        lineNumber,
                        includeDimensions,
                        includeText});
            // Slot 1 is the DXF text and slot 2 is a separate success flag.
            dxfData = ((string)(results[1]));
            exportSuccess = ((bool)(results[2]));
            // Unlike every other operation here, slot 0 is a bool rather than ReturnCodes. This
            // return value and exportSuccess are separate values, so a caller has to read both.
            return ((bool)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetDXFForLineItem(string quotePONumber, string lineNumber, bool includeDimensions, bool includeText, System.AsyncCallback callback, object asyncState) {
            // Sends the same four inputs as the blocking form; both outputs come from
            // EndGetDXFForLineItem.
            return this.BeginInvoke("GetDXFForLineItem", new object[] {
                        quotePONumber,
                        lineNumber,
                        includeDimensions,
                        includeText}, callback, asyncState);
        }
        
        /// <remarks/>
        public bool EndGetDXFForLineItem(System.IAsyncResult asyncResult, out string dxfData, out bool exportSuccess) {
            // Rethrows any failure before the outputs are read.
            object[] results = this.EndInvoke(asyncResult);
            dxfData = ((string)(results[1]));
            exportSuccess = ((bool)(results[2]));
            // As in the blocking form, slot 0 is a bool return distinct from exportSuccess in slot
            // 2.
            return ((bool)(results[0]));
        }
        
        /// <remarks/>
        public void GetDXFForLineItemAsync(string quotePONumber, string lineNumber, bool includeDimensions, bool includeText) {
            // Forwards with a null userState.
            this.GetDXFForLineItemAsync(quotePONumber, lineNumber, includeDimensions, includeText, null);
        }
    }
}
