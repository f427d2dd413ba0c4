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
        
        /// <summary>
        /// Completion events for the event-based asynchronous pattern. Attach a handler before
        /// starting the matching Async method: as the relay methods below show, a completion that
        /// finds no subscriber is dropped rather than stored for later.
        /// </summary>
        public event ObtainStockUnitUnitConfigurationCompletedEventHandler ObtainStockUnitUnitConfigurationCompleted;
        
        public event InitializeUnitConfigurationHashCodesCompletedEventHandler InitializeUnitConfigurationHashCodesCompleted;
        
        public event InitializeUnitDrawingHashCodesCompletedEventHandler InitializeUnitDrawingHashCodesCompleted;
        
        public event IsClientOnCreditHoldCompletedEventHandler IsClientOnCreditHoldCompleted;
        
        public event GetPOOrderDateCompletedEventHandler GetPOOrderDateCompleted;
        
        public event GetQuotesNotIntegratedForUserCompletedEventHandler GetQuotesNotIntegratedForUserCompleted;
        
        public event GetQuotesNotIntegratedForClientCompletedEventHandler GetQuotesNotIntegratedForClientCompleted;
        
        public event GetQuotesNotIntegratedForUserInclCertifiedCompletedEventHandler GetQuotesNotIntegratedForUserInclCertifiedCompleted;
        
        public event GetQuotesNotIntegratedForClientInclCertifiedCompletedEventHandler GetQuotesNotIntegratedForClientInclCertifiedCompleted;
        
        public event UpdateProjectNameCompletedEventHandler UpdateProjectNameCompleted;
        
        public event LoadProjectQuestionsConfigCompletedEventHandler LoadProjectQuestionsConfigCompleted;
        
        public event AddOrSaveProjectCompletedEventHandler AddOrSaveProjectCompleted;
        
        public event LoadProjectCompletedEventHandler LoadProjectCompleted;
        
        public event GetProjectLastServerUpdateAndHashcodeCompletedEventHandler GetProjectLastServerUpdateAndHashcodeCompleted;
        
        public event GetProjectIDCompletedEventHandler GetProjectIDCompleted;
        
        public event GetProjectIDVersionedCompletedEventHandler GetProjectIDVersionedCompleted;
        
        public event GetProjectNameCompletedEventHandler GetProjectNameCompleted;
        
        public event UnlockProjectCompletedEventHandler UnlockProjectCompleted;
        
        public event GetProjectLockCompletedEventHandler GetProjectLockCompleted;
        
        public event GetQuoteLockCompletedEventHandler GetQuoteLockCompleted;
        
        public event GetQuoteUnLockCompletedEventHandler GetQuoteUnLockCompleted;
        
        public event UpdateQuoteWorkflowStatusCompletedEventHandler UpdateQuoteWorkflowStatusCompleted;
        
        public event LoadWorkflowInfoCompletedEventHandler LoadWorkflowInfoCompleted;
        
        public event GetDealerVendorPODataCompletedEventHandler GetDealerVendorPODataCompleted;
        
        public event GetDeferredConversionDataCompletedEventHandler GetDeferredConversionDataCompleted;
        
        public event UpdateDealerIntegrationStatusCompletedEventHandler UpdateDealerIntegrationStatusCompleted;
        
        public event GetServerPKInfoCompletedEventHandler GetServerPKInfoCompleted;
        
        public event GetQuoteLastUpdatedCompletedEventHandler GetQuoteLastUpdatedCompleted;
        
        public event GetInfoForQuoteWithNoChangedLinesCompletedEventHandler GetInfoForQuoteWithNoChangedLinesCompleted;
        
        public event InitializeQuotePackage6CompletedEventHandler InitializeQuotePackage6Completed;
        
        public event InitializeQuotePackageKeepLock3CompletedEventHandler InitializeQuotePackageKeepLock3Completed;
        
        public event InitializeQuotePackageKeepLock2CompletedEventHandler InitializeQuotePackageKeepLock2Completed;
        
        public event InitializeQuotePackage9CompletedEventHandler InitializeQuotePackage9Completed;
        
        public event InitializeQuotePackage8CompletedEventHandler InitializeQuotePackage8Completed;
        
        public event InitializeQuotePackageVersionedCompletedEventHandler InitializeQuotePackageVersionedCompleted;
        
        public event InitializeQuotePackageKeepLockVersionedCompletedEventHandler InitializeQuotePackageKeepLockVersionedCompleted;
        
        public event InitializeLineitemMasterPackage3CompletedEventHandler InitializeLineitemMasterPackage3Completed;
        
        public event SeperateCallsForEachLineCompletedEventHandler SeperateCallsForEachLineCompleted;
        
        public event UnlockQuoteCompletedEventHandler UnlockQuoteCompleted;
        
        public event GetAllMessagesForUserCompletedEventHandler GetAllMessagesForUserCompleted;
        
        public event GetAllRelatedQuoteIDsCompletedEventHandler GetAllRelatedQuoteIDsCompleted;
        
        public event GetUserVersionedCompletedEventHandler GetUserVersionedCompleted;
        
        public event GetUserCompletedEventHandler GetUserCompleted;
        
        public event GetDisclaimersForClientCompletedEventHandler GetDisclaimersForClientCompleted;
        
        public event DeleteClientDisclaimerCompletedEventHandler DeleteClientDisclaimerCompleted;
        
        public event SaveClientDisclaimerCompletedEventHandler SaveClientDisclaimerCompleted;
        
        public event SavePreferencesCompletedEventHandler SavePreferencesCompleted;
        
        public event SetClientDisclaimerAsDefaultCompletedEventHandler SetClientDisclaimerAsDefaultCompleted;
        
        public event GetUserNameCompletedEventHandler GetUserNameCompleted;
        
        public event PostDataCompletedEventHandler PostDataCompleted;
        
        public event DeleteMessageCompletedEventHandler DeleteMessageCompleted;
        
        public event GetMessageCompletedEventHandler GetMessageCompleted;
        
        public event GetAllMessagesCompletedEventHandler GetAllMessagesCompleted;
        
        public event ClientQuotesCompletedEventHandler ClientQuotesCompleted;
        
        public event ImportQuoteCompletedEventHandler ImportQuoteCompleted;
        
        public event IsAliveCompletedEventHandler IsAliveCompleted;
        
        public event CompressedQuoteCertify3CompletedEventHandler CompressedQuoteCertify3Completed;
        
        public event CompressedQuoteLeadTime2CompletedEventHandler CompressedQuoteLeadTime2Completed;
        
        public event CompressedQuoteOrder3CompletedEventHandler CompressedQuoteOrder3Completed;
        
        public event GetAllCompressedMessagesForUserCompletedEventHandler GetAllCompressedMessagesForUserCompleted;
        
        public event GetCompressedQuotePackageCompletedEventHandler GetCompressedQuotePackageCompleted;
        
        public event InitializeAllMessagesForUserCompletedEventHandler InitializeAllMessagesForUserCompleted;
        
        public event InitializeLineItemMasterHashCodesCompletedEventHandler InitializeLineItemMasterHashCodesCompleted;
        
        public event InsertCompressedMessagesNQuotesCompletedEventHandler InsertCompressedMessagesNQuotesCompleted;
        
        public event InsertCompressedMessagesNQuotes2CompletedEventHandler InsertCompressedMessagesNQuotes2Completed;
        
        public event InsertCompressedMessagesNQuotes3CompletedEventHandler InsertCompressedMessagesNQuotes3Completed;
        
        public event DuplicatePONumberWithOrderCompletedEventHandler DuplicatePONumberWithOrderCompleted;
        
        public event SaveCompressedQuoteToServer3CompletedEventHandler SaveCompressedQuoteToServer3Completed;
        
        public event SaveCompressedQuoteToServer4CompletedEventHandler SaveCompressedQuoteToServer4Completed;
        
        public event SaveCompressedLinesToServerCompletedEventHandler SaveCompressedLinesToServerCompleted;
        
        public event GetTouchTimeServiceRelationshipsCompletedEventHandler GetTouchTimeServiceRelationshipsCompleted;
        
        public event GetTouchTimeProblemRelationshipsCompletedEventHandler GetTouchTimeProblemRelationshipsCompleted;
        
        /// <summary>
        /// Synchronous form that blocks the calling thread for the whole round trip. The two
        /// attributes fix the SOAP action and the document/literal wrapped body. The InOut header
        /// direction means the header member named in the attribute is serialized into the request
        /// and replaced by the header returned in the response, so header state changes with every
        /// call.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FindQuoteByDesignName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FindQuoteByDesignName(string DesignName, bool SetReadOnly, out System.Guid QuoteID) {
            // Invoke maps the array elements to the service parameters by position, so DesignName
            // must come before SetReadOnly. It returns the response parts in order: the return
            // value first, then each out or ref parameter. A SOAP fault or transport failure is
            // thrown as an exception here, so neither assignment below runs in that case.
            object[] results = this.Invoke("FindQuoteByDesignName", new object[] {
                        DesignName,
                        SetReadOnly});
            // Slot 1 holds the out GUID, and it is assigned before the code is returned. For
            // example, a response unpacked as {code, g} sets QuoteID to g and returns code.
            // Callers should still check the code before trusting g.
            QuoteID = ((System.Guid)(results[1]));
            // A non-success ReturnCodes value is passed back as an ordinary result and is not
            // turned into an exception, so every caller has to test it.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the same request without blocking and returns the handle that must later be
        /// passed to EndFindQuoteByDesignName. If callback is not null, it runs when the response
        /// arrives, and asyncState is available on the returned IAsyncResult.
        /// </summary>
        public System.IAsyncResult BeginFindQuoteByDesignName(string DesignName, bool SetReadOnly, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("FindQuoteByDesignName", new object[] {
                        DesignName,
                        SetReadOnly}, callback, asyncState);
        }
        
        /// <summary>
        /// Finishes a call started with BeginFindQuoteByDesignName, blocking if the response has
        /// not arrived yet. Any fault or transport error from the call is rethrown here rather than
        /// at Begin. It unpacks the same two slots as the synchronous form.
        /// </summary>
        public ReturnCodes EndFindQuoteByDesignName(System.IAsyncResult asyncResult, out System.Guid QuoteID) {
            object[] results = this.EndInvoke(asyncResult);
            QuoteID = ((System.Guid)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState. The base proxy tracks pending event-based calls by their state
        /// object, null included, so a second concurrent call with the same state is rejected with
        /// an InvalidOperationException while the first is still running.
        /// </summary>
        public void FindQuoteByDesignNameAsync(string DesignName, bool SetReadOnly) {
            this.FindQuoteByDesignNameAsync(DesignName, SetReadOnly, null);
        }
        
        /// <summary>
        /// The relay delegate is created on the first Async call and reused for later ones.
        /// Completion is posted through the synchronization context captured when the call starts,
        /// so in a UI application FindQuoteByDesignNameCompleted is raised on the thread that
        /// started the call. userState comes back unchanged in the event args, which lets handlers
        /// tell concurrent calls apart.
        /// </summary>
        public void FindQuoteByDesignNameAsync(string DesignName, bool SetReadOnly, object userState) {
            if ((this.FindQuoteByDesignNameOperationCompleted == null)) {
                this.FindQuoteByDesignNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFindQuoteByDesignNameOperationCompleted);
            }
            // The argument order matches the synchronous form. The stored callback and userState
            // are handed to the base class, which runs the request on a worker.
            this.InvokeAsync("FindQuoteByDesignName", new object[] {
                        DesignName,
                        SetReadOnly}, this.FindQuoteByDesignNameOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relay run on the captured context when the call ends. It casts the generic argument to
        /// InvokeCompletedEventArgs and rewraps its result array, error, cancellation flag and user
        /// state in the operation-specific args type before raising the event.
        /// </summary>
        private void OnFindQuoteByDesignNameOperationCompleted(object arg) {
            // If nothing is subscribed, the outcome is discarded, and that includes any error the
            // call produced.
            if ((this.FindQuoteByDesignNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The args carry the raw result array together with Error and Cancelled, so
                // handlers should check Error and Cancelled before reading any result value.
                this.FindQuoteByDesignNameCompleted(this, new FindQuoteByDesignNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends one GUID and gets a status back as a plain int alongside the ReturnCodes value.
        /// This proxy gives the int no meaning; any mapping to named states belongs to the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteStatus", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteStatus(System.Guid QuoteID, out int quoteStatus) {
            // The request holds a single element, so the array has length one; adding service
            // parameters would require updating this array and the Begin and Async arrays in step.
            object[] results = this.Invoke("GetQuoteStatus", new object[] {
                        QuoteID});
            // Unboxing to int requires slot 1 to contain a boxed Int32. For example, a response
            // unpacked as {code, 3} sets quoteStatus to 3.
            quoteStatus = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start of the status lookup. EndGetQuoteStatus must be called with this
        /// exact IAsyncResult to get the int and to see any error the call raised.
        /// </summary>
        public System.IAsyncResult BeginGetQuoteStatus(System.Guid QuoteID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetQuoteStatus", new object[] {
                        QuoteID}, callback, asyncState);
        }
        
        /// <summary>
        /// Uses the same slot layout as GetQuoteStatus. Calling it on a handle whose call has not
        /// finished waits until it does.
        /// </summary>
        public ReturnCodes EndGetQuoteStatus(System.IAsyncResult asyncResult, out int quoteStatus) {
            object[] results = this.EndInvoke(asyncResult);
            quoteStatus = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Shorthand that passes a null userState, so the same one-outstanding-call limit for that
        /// state applies.
        /// </summary>
        public void GetQuoteStatusAsync(System.Guid QuoteID) {
            this.GetQuoteStatusAsync(QuoteID, null);
        }
        
        /// <summary>
        /// Event-based form whose result reaches GetQuoteStatusCompleted handlers. A pending call
        /// can be cancelled through the base proxy's CancelAsync with the same userState; the event
        /// is then raised with Cancelled set.
        /// </summary>
        public void GetQuoteStatusAsync(System.Guid QuoteID, object userState) {
            if ((this.GetQuoteStatusOperationCompleted == null)) {
                this.GetQuoteStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteStatusOperationCompleted);
            }
            this.InvokeAsync("GetQuoteStatus", new object[] {
                        QuoteID}, this.GetQuoteStatusOperationCompleted, userState);
        }
        
        /// <summary>
        /// Same relay pattern as the other operations, with GetQuoteStatusCompletedEventArgs as the
        /// wrapper type.
        /// </summary>
        private void OnGetQuoteStatusOperationCompleted(object arg) {
            if ((this.GetQuoteStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteStatusCompleted(this, new GetQuoteStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes a line item's GUID and returns text through EDIString. Because slot 1 is cast to
        /// string rather than unboxed, a null there comes back as a null string without an
        /// exception, so callers should check for null before parsing.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadEDIString", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadEDIString(System.Guid LineItemID, out string EDIString) {
            // A single-element request carrying only LineItemID.
            object[] results = this.Invoke("LoadEDIString", new object[] {
                        LineItemID});
            // A reference cast, so a null value passes through as null. For example, {code, null}
            // sets EDIString to null and still returns code.
            EDIString = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Callback form of the EDI lookup; pair it with EndLoadEDIString on the returned handle.
        /// </summary>
        public System.IAsyncResult BeginLoadEDIString(System.Guid LineItemID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("LoadEDIString", new object[] {
                        LineItemID}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows any failure from the call and then unpacks the text from slot 1, with the same
        /// null behaviour as the synchronous form.
        /// </summary>
        public ReturnCodes EndLoadEDIString(System.IAsyncResult asyncResult, out string EDIString) {
            object[] results = this.EndInvoke(asyncResult);
            EDIString = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState, so only one such call without a state object can be pending at
        /// a time.
        /// </summary>
        public void LoadEDIStringAsync(System.Guid LineItemID) {
            this.LoadEDIStringAsync(LineItemID, null);
        }
        
        /// <summary>
        /// Shares the lazily created callback field across all LoadEDIStringAsync calls; only
        /// userState tells their completions apart.
        /// </summary>
        public void LoadEDIStringAsync(System.Guid LineItemID, object userState) {
            if ((this.LoadEDIStringOperationCompleted == null)) {
                this.LoadEDIStringOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadEDIStringOperationCompleted);
            }
            this.InvokeAsync("LoadEDIString", new object[] {
                        LineItemID}, this.LoadEDIStringOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises LoadEDIStringCompleted with the unpacked args when a handler is attached;
        /// otherwise the result, including any error, is lost.
        /// </summary>
        private void OnLoadEDIStringOperationCompleted(object arg) {
            if ((this.LoadEDIStringCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadEDIStringCompleted(this, new LoadEDIStringCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The request and the response both carry XML inside plain string elements. The serializer
        /// escapes the markup as text, so the document arrives unchanged, but the proxy neither
        /// builds nor checks it. Callers are responsible for producing the ID list and parsing the
        /// returned lines.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllOtherReorderLinesForLineItemMaster", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllOtherReorderLinesForLineItemMaster(string lineItemMasterIDListXml, out string previousReorderLinesXml) {
            // Its only element is the XML list of IDs, sent as one string parameter.
            object[] results = this.Invoke("GetAllOtherReorderLinesForLineItemMaster", new object[] {
                        lineItemMasterIDListXml});
            // The returned XML string is taken from slot 1 as is and may be null; the proxy does
            // not parse it.
            previousReorderLinesXml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin half of the reorder-line lookup; keep the handle for
        /// EndGetAllOtherReorderLinesForLineItemMaster.
        /// </summary>
        public System.IAsyncResult BeginGetAllOtherReorderLinesForLineItemMaster(string lineItemMasterIDListXml, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllOtherReorderLinesForLineItemMaster", new object[] {
                        lineItemMasterIDListXml}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the response is in, rethrows any fault, and then reads the XML result from
        /// slot 1.
        /// </summary>
        public ReturnCodes EndGetAllOtherReorderLinesForLineItemMaster(System.IAsyncResult asyncResult, out string previousReorderLinesXml) {
            object[] results = this.EndInvoke(asyncResult);
            previousReorderLinesXml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState to the overload below.
        /// </summary>
        public void GetAllOtherReorderLinesForLineItemMasterAsync(string lineItemMasterIDListXml) {
            this.GetAllOtherReorderLinesForLineItemMasterAsync(lineItemMasterIDListXml, null);
        }
        
        /// <summary>
        /// Event-based form; handlers of GetAllOtherReorderLinesForLineItemMasterCompleted receive
        /// the XML result through the event args.
        /// </summary>
        public void GetAllOtherReorderLinesForLineItemMasterAsync(string lineItemMasterIDListXml, object userState) {
            if ((this.GetAllOtherReorderLinesForLineItemMasterOperationCompleted == null)) {
                this.GetAllOtherReorderLinesForLineItemMasterOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllOtherReorderLinesForLineItemMasterOperationCompleted);
            }
            this.InvokeAsync("GetAllOtherReorderLinesForLineItemMaster", new object[] {
                        lineItemMasterIDListXml}, this.GetAllOtherReorderLinesForLineItemMasterOperationCompleted, userState);
        }
        
        /// <summary>
        /// Rewraps the completion for the reorder-line event, skipping the wrap when nobody
        /// listens.
        /// </summary>
        private void OnGetAllOtherReorderLinesForLineItemMasterOperationCompleted(object arg) {
            if ((this.GetAllOtherReorderLinesForLineItemMasterCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllOtherReorderLinesForLineItemMasterCompleted(this, new GetAllOtherReorderLinesForLineItemMasterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Template and favorite calls pass opaque serialized strings in both directions. The proxy
        /// does no serialization of its own, so the caller must produce the input format the
        /// service expects and deserialize SerializedOutputData itself.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveTemplate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveTemplate(string SerializedInputData, out string SerializedOutputData) {
            // The already serialized input is sent as a single string element.
            object[] results = this.Invoke("SaveTemplate", new object[] {
                        SerializedInputData});
            // The service's reply text is taken from slot 1. A failure inside the operation is
            // expected to show in the return code, while the string may be empty or null.
            SerializedOutputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking save; the reply text is only available through EndSaveTemplate.
        /// </summary>
        public System.IAsyncResult BeginSaveTemplate(string SerializedInputData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SaveTemplate", new object[] {
                        SerializedInputData}, callback, asyncState);
        }
        
        /// <summary>
        /// Finishes a save started with BeginSaveTemplate and gives back the same two values as the
        /// synchronous call.
        /// </summary>
        public ReturnCodes EndSaveTemplate(System.IAsyncResult asyncResult, out string SerializedOutputData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedOutputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState; two overlapping saves without state would be refused by the
        /// base proxy.
        /// </summary>
        public void SaveTemplateAsync(string SerializedInputData) {
            this.SaveTemplateAsync(SerializedInputData, null);
        }
        
        /// <summary>
        /// Event-based save. To match a SaveTemplateCompleted event to the save that caused it,
        /// pass a distinct userState for each call.
        /// </summary>
        public void SaveTemplateAsync(string SerializedInputData, object userState) {
            if ((this.SaveTemplateOperationCompleted == null)) {
                this.SaveTemplateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveTemplateOperationCompleted);
            }
            this.InvokeAsync("SaveTemplate", new object[] {
                        SerializedInputData}, this.SaveTemplateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes the save's outcome to SaveTemplateCompleted subscribers, if any.
        /// </summary>
        private void OnSaveTemplateOperationCompleted(object arg) {
            if ((this.SaveTemplateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveTemplateCompleted(this, new SaveTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Looks a template up from a serialized request and returns it serialized. The shape is
        /// the same as SaveTemplate's, so only the operation name decides what the service does
        /// with the string.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTemplateByID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTemplateByID(string SerializedInputData, out string SerializedOutputData) {
            // A one-element request. The input string's content, not its type, has to identify the
            // template.
            object[] results = this.Invoke("GetTemplateByID", new object[] {
                        SerializedInputData});
            // Serialized template returned in slot 1; deserialize it only after checking the
            // return code.
            SerializedOutputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Callback form of the lookup by ID.
        /// </summary>
        public System.IAsyncResult BeginGetTemplateByID(string SerializedInputData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTemplateByID", new object[] {
                        SerializedInputData}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows any call failure and unpacks the serialized template.
        /// </summary>
        public ReturnCodes EndGetTemplateByID(System.IAsyncResult asyncResult, out string SerializedOutputData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedOutputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shorthand for the overload below.
        /// </summary>
        public void GetTemplateByIDAsync(string SerializedInputData) {
            this.GetTemplateByIDAsync(SerializedInputData, null);
        }
        
        /// <summary>
        /// Event-based lookup reported through GetTemplateByIDCompleted.
        /// </summary>
        public void GetTemplateByIDAsync(string SerializedInputData, object userState) {
            if ((this.GetTemplateByIDOperationCompleted == null)) {
                this.GetTemplateByIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTemplateByIDOperationCompleted);
            }
            this.InvokeAsync("GetTemplateByID", new object[] {
                        SerializedInputData}, this.GetTemplateByIDOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relay for the lookup by ID; it does nothing when no handler is attached.
        /// </summary>
        private void OnGetTemplateByIDOperationCompleted(object arg) {
            if ((this.GetTemplateByIDCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTemplateByIDCompleted(this, new GetTemplateByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Its signature is the same as GetTemplateByID's; only the SOAP action and the body
        /// element name differ. Passing an input meant for the other lookup therefore compiles and
        /// is sent as is, and the result depends only on how the service reads the string.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTemplateByQuoteID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTemplateByQuoteID(string SerializedInputData, out string SerializedOutputData) {
            // Sends the serialized input under the GetTemplateByQuoteID operation name.
            object[] results = this.Invoke("GetTemplateByQuoteID", new object[] {
                        SerializedInputData});
            // Reads the serialized result from slot 1, as the other template calls do.
            SerializedOutputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin half of the lookup by quote; finish it with EndGetTemplateByQuoteID.
        /// </summary>
        public System.IAsyncResult BeginGetTemplateByQuoteID(string SerializedInputData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTemplateByQuoteID", new object[] {
                        SerializedInputData}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the lookup by quote if needed, then returns its code and text.
        /// </summary>
        public ReturnCodes EndGetTemplateByQuoteID(System.IAsyncResult asyncResult, out string SerializedOutputData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedOutputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shorthand.
        /// </summary>
        public void GetTemplateByQuoteIDAsync(string SerializedInputData) {
            this.GetTemplateByQuoteIDAsync(SerializedInputData, null);
        }
        
        /// <summary>
        /// Event-based lookup by quote; the result is delivered to GetTemplateByQuoteIDCompleted
        /// handlers.
        /// </summary>
        public void GetTemplateByQuoteIDAsync(string SerializedInputData, object userState) {
            if ((this.GetTemplateByQuoteIDOperationCompleted == null)) {
                this.GetTemplateByQuoteIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTemplateByQuoteIDOperationCompleted);
            }
            this.InvokeAsync("GetTemplateByQuoteID", new object[] {
                        SerializedInputData}, this.GetTemplateByQuoteIDOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relay for the lookup by quote, with the same no-subscriber behaviour as the others.
        /// </summary>
        private void OnGetTemplateByQuoteIDOperationCompleted(object arg) {
            if ((this.GetTemplateByQuoteIDCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTemplateByQuoteIDCompleted(this, new GetTemplateByQuoteIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Unlike the other operations here, the result buffer is a ref parameter carried both ways
        /// as base64Binary. Whatever array the caller passes goes into the request, so a large
        /// array increases the upload size; the response then supplies a replacement array.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientSearchResults", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientSearchResults(string inputSerialized, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] ref byte[] outputClients) {
            // Two elements in parameter order: the serialized search input, then the current
            // contents of outputClients.
            object[] results = this.Invoke("GetClientSearchResults", new object[] {
                        inputSerialized,
                        outputClients});
            // The ref variable is rebound to the array decoded from the response; the caller's
            // original array object is not filled in. For example, passing a 10-byte array and
            // receiving 2,000 bytes leaves outputClients pointing at a new 2,000-byte array while
            // the old one stays unchanged.
            outputClients = ((byte[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The APM form takes the array by value because a ref parameter cannot span Begin and End.
        /// It is still sent in the request, and the response bytes come back through End's out
        /// parameter.
        /// </summary>
        public System.IAsyncResult BeginGetClientSearchResults(string inputSerialized, byte[] outputClients, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientSearchResults", new object[] {
                        inputSerialized,
                        outputClients}, callback, asyncState);
        }
        
        /// <summary>
        /// Delivers the response bytes through an out parameter, so the array given to Begin is
        /// never written to.
        /// </summary>
        public ReturnCodes EndGetClientSearchResults(System.IAsyncResult asyncResult, out byte[] outputClients) {
            object[] results = this.EndInvoke(asyncResult);
            outputClients = ((byte[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState; the array is still included in the request.
        /// </summary>
        public void GetClientSearchResultsAsync(string inputSerialized, byte[] outputClients) {
            this.GetClientSearchResultsAsync(inputSerialized, outputClients, null);
        }
        
        /// <summary>
        /// The array is sent with the request, and the response bytes reach
        /// GetClientSearchResultsCompleted handlers through the event args rather than through this
        /// argument.
        /// </summary>
        public void GetClientSearchResultsAsync(string inputSerialized, byte[] outputClients, object userState) {
            if ((this.GetClientSearchResultsOperationCompleted == null)) {
                this.GetClientSearchResultsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientSearchResultsOperationCompleted);
            }
            this.InvokeAsync("GetClientSearchResults", new object[] {
                        inputSerialized,
                        outputClients}, this.GetClientSearchResultsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relays the search completion, and with it the returned byte array, to subscribers.
        /// </summary>
        private void OnGetClientSearchResultsOperationCompleted(object arg) {
            if ((this.GetClientSearchResultsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientSearchResultsCompleted(this, new GetClientSearchResultsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Stores a favorite described by a serialized string and returns the service's serialized
        /// reply. The proxy passes both strings through untouched.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveFavorite", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveFavorite(string inputSerialized, out string outputSerialized) {
            // A single element holding the serialized favorite.
            object[] results = this.Invoke("SaveFavorite", new object[] {
                        inputSerialized});
            // The reply text from slot 1; check the code before relying on it.
            outputSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking save of a favorite; pair it with EndSaveFavorite.
        /// </summary>
        public System.IAsyncResult BeginSaveFavorite(string inputSerialized, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SaveFavorite", new object[] {
                        inputSerialized}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows any failure of the save and returns its code and reply text.
        /// </summary>
        public ReturnCodes EndSaveFavorite(System.IAsyncResult asyncResult, out string outputSerialized) {
            object[] results = this.EndInvoke(asyncResult);
            outputSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shorthand; only one null-state save can be pending at a time.
        /// </summary>
        public void SaveFavoriteAsync(string inputSerialized) {
            this.SaveFavoriteAsync(inputSerialized, null);
        }
        
        /// <summary>
        /// Event-based save reported through SaveFavoriteCompleted; give each overlapping save its
        /// own userState.
        /// </summary>
        public void SaveFavoriteAsync(string inputSerialized, object userState) {
            if ((this.SaveFavoriteOperationCompleted == null)) {
                this.SaveFavoriteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveFavoriteOperationCompleted);
            }
            this.InvokeAsync("SaveFavorite", new object[] {
                        inputSerialized}, this.SaveFavoriteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SaveFavoriteCompleted only when a handler is attached.
        /// </summary>
        private void OnSaveFavoriteOperationCompleted(object arg) {
            if ((this.SaveFavoriteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveFavoriteCompleted(this, new SaveFavoriteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Fetches favorites from a serialized request and returns them as one serialized string.
        /// Any filtering by user has to be expressed inside inputSerialized, since no separate user
        /// parameter is sent.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUserFavorites", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllUserFavorites(string inputSerialized, out string outputSerialized) {
            // The serialized request is the only body element.
            object[] results = this.Invoke("GetAllUserFavorites", new object[] {
                        inputSerialized});
            // The serialized favorites from slot 1. An empty collection and a failure can look the
            // same in this string, so the return code decides between them.
            outputSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Callback form of the favorites fetch; the result is read through EndGetAllUserFavorites.
        /// </summary>
        public System.IAsyncResult BeginGetAllUserFavorites(string inputSerialized, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllUserFavorites", new object[] {
                        inputSerialized}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the fetch completes, then unpacks the same two slots as the synchronous
        /// form.
        /// </summary>
        public ReturnCodes EndGetAllUserFavorites(System.IAsyncResult asyncResult, out string outputSerialized) {
            object[] results = this.EndInvoke(asyncResult);
            outputSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shorthand for the overload below.
        /// </summary>
        public void GetAllUserFavoritesAsync(string inputSerialized) {
            this.GetAllUserFavoritesAsync(inputSerialized, null);
        }
        
        /// <summary>
        /// Event-based fetch whose result reaches GetAllUserFavoritesCompleted handlers on the
        /// context captured here.
        /// </summary>
        public void GetAllUserFavoritesAsync(string inputSerialized, object userState) {
            if ((this.GetAllUserFavoritesOperationCompleted == null)) {
                this.GetAllUserFavoritesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllUserFavoritesOperationCompleted);
            }
            this.InvokeAsync("GetAllUserFavorites", new object[] {
                        inputSerialized}, this.GetAllUserFavoritesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Final relay, with the same pattern as the others: no subscriber, no event.
        /// </summary>
        private void OnGetAllUserFavoritesOperationCompleted(object arg) {
            if ((this.GetAllUserFavoritesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllUserFavoritesCompleted(this, new GetAllUserFavoritesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}

#pragma warning restore 1591
