/*
 * Client-side proxy for a set of SOAP operations that read server and quote information and set up
 * a quote package on a remote service; each operation replies with a ReturnCodes value. The
 * SoapHttpClientProtocol base class does the HTTP and XML work. Most operations come in three
 * forms: a blocking call through Invoke, a Begin/End pair through BeginInvoke and EndInvoke, and
 * an event-based Async call. The Async call finishes in a private On…OperationCompleted handler
 * that raises the matching …Completed event. In every response array the ReturnCodes value sits at
 * index 0, followed by the ref or out values in parameter order, and the methods copy these back
 * into the caller's arguments.
 */
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// InOut means the ZALDETIASoapHeaderValue member is written into the request header and
        /// then overwritten from the response header. After the call it holds what the server sent
        /// back, and every call on this instance shares that one member.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetServerPKInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerPKInfo(ref string sXML, System.Guid ConfiguratorID, System.Guid UserID)
        {
            // Blocks the calling thread until the reply arrives or the request fails, and any SOAP
            // fault or transport error is thrown from here. The string passed to Invoke must equal
            // this method's own name, because the base class reads the SOAP attributes above from
            // the method with that name. The object array must list the parameters in declaration
            // order.
            object[] results = this.Invoke("GetServerPKInfo", new object[] {
                        sXML,
                        ConfiguratorID,
                        UserID});
            // Index 1 holds the reply's value for the only ref parameter, so the caller's sXML is
            // replaced by whatever the server sent. If the reply lacks that element, the caller's
            // variable is overwritten with null rather than kept.
            sXML = ((string)(results[1]));
            // The return value always comes first in the array the base class builds, so a wrong
            // index here would give an InvalidCastException, not a wrong value.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Starts the same request without blocking. sXML goes out by value here; the server's
        /// updated string can only be read later through EndGetServerPKInfo. The callback and
        /// asyncState are handed to the base class unchanged.
        /// </summary>
        public System.IAsyncResult BeginGetServerPKInfo(string sXML, System.Guid ConfiguratorID, System.Guid UserID, System.AsyncCallback callback, object asyncState)
        {
            // The parameter array and the method-name string must match those used by
            // GetServerPKInfo, or the request is built against different metadata.
            return this.BeginInvoke("GetServerPKInfo", new object[] {
                        sXML,
                        ConfiguratorID,
                        UserID}, callback, asyncState);
        }

        /// <summary>
        /// Must be given the IAsyncResult that BeginGetServerPKInfo returned. Errors raised while
        /// the request ran are thrown here, not in Begin.
        /// </summary>
        public ReturnCodes EndGetServerPKInfo(System.IAsyncResult asyncResult, out string sXML)
        {
            // Blocks if the request has not finished yet, then returns the same result layout as
            // Invoke: return code at 0, sXML at 1.
            object[] results = this.EndInvoke(asyncResult);
            // Because the Begin overload took sXML by value, the returned string reaches the
            // caller only through this out parameter.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Passing null as userState means the call cannot be singled out later by its state
        /// object, for example when cancelling it with CancelAsync.
        /// </summary>
        public void GetServerPKInfoAsync(string sXML, System.Guid ConfiguratorID, System.Guid UserID)
        {
            this.GetServerPKInfoAsync(sXML, ConfiguratorID, UserID, null);
        }

        /// <summary>
        /// Event-based form: the method returns at once, and the result arrives through the
        /// GetServerPKInfoCompleted event, not through a return value or exception.
        /// </summary>
        public void GetServerPKInfoAsync(string sXML, System.Guid ConfiguratorID, System.Guid UserID, object userState)
        {
            // The callback delegate is created on the first async call and then reused for every
            // later call on this instance.
            if ((this.GetServerPKInfoOperationCompleted == null))
            {
                this.GetServerPKInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerPKInfoOperationCompleted);
            }
            // The base class posts the completion callback through the synchronization context
            // that was current when this was called, so on a UI thread the event is raised back on
            // that thread.
            this.InvokeAsync("GetServerPKInfo", new object[] {
                        sXML,
                        ConfiguratorID,
                        UserID}, this.GetServerPKInfoOperationCompleted, userState);
        }

        /// <summary>
        /// Runs when an async GetServerPKInfo call ends. A failure or cancellation is reported
        /// through the Error and Cancelled values, not thrown.
        /// </summary>
        private void OnGetServerPKInfoOperationCompleted(object arg)
        {
            // With no subscribers the reply is discarded without notice; handlers have to be
            // attached before the call completes.
            if ((this.GetServerPKInfoCompleted != null))
            {
                // The base class always passes an InvokeCompletedEventArgs here, so this cast
                // holds the raw results array together with the error, cancel flag and userState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Wraps the untyped results array in an operation-specific event-args object,
                // which gives typed access to the return code and the returned sXML.
                this.GetServerPKInfoCompleted(this, new GetServerPKInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Completion handler for async UpdateDealerIntegrationStatus calls. It follows the same
        /// pattern as the other handlers: nothing happens unless
        /// UpdateDealerIntegrationStatusCompleted has subscribers.
        /// </summary>
        private void OnUpdateDealerIntegrationStatusOperationCompleted(object arg)
        {
            // The null check stops a NullReferenceException when the event has no handlers at the
            // moment the call finishes.
            if ((this.UpdateDealerIntegrationStatusCompleted != null))
            {
                // The argument comes from the base class's async machinery and carries the
                // results, any error, the cancel flag and the caller's userState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Forwards all four values unchanged, so handlers have to check Error and
                // Cancelled themselves before reading the results.
                this.UpdateDealerIntegrationStatusCompleted(this, new UpdateDealerIntegrationStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Sends a quote ID and the caller's last-update string to the service and receives a
        /// possibly different string back in the same argument.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetQuoteLastUpdated", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteLastUpdated(System.Guid QuoteID, ref string QuoteLastUpdated)
        {
            // QuoteID goes first and QuoteLastUpdated second. This order has to match the
            // parameter list of this method, because the base class serializes the array by
            // position.
            object[] results = this.Invoke("GetQuoteLastUpdated", new object[] {
                        QuoteID,
                        QuoteLastUpdated});
            // The caller's QuoteLastUpdated is replaced by the server's value, so whatever string
            // it held before the call is lost once this line runs.
            QuoteLastUpdated = ((string)(results[1]));
            // The ReturnCodes value is read last but always sits at index 0 of the response array.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Non-blocking form: QuoteLastUpdated travels by value, and the updated string comes back
        /// only from EndGetQuoteLastUpdated.
        /// </summary>
        public System.IAsyncResult BeginGetQuoteLastUpdated(System.Guid QuoteID, string QuoteLastUpdated, System.AsyncCallback callback, object asyncState)
        {
            // The same operation name as the synchronous call, so the base class uses the same
            // SOAP action and header settings.
            return this.BeginInvoke("GetQuoteLastUpdated", new object[] {
                        QuoteID,
                        QuoteLastUpdated}, callback, asyncState);
        }

        /// <summary>
        /// Call once per Begin call with its IAsyncResult; it blocks until the reply is in, then
        /// unpacks it.
        /// </summary>
        public ReturnCodes EndGetQuoteLastUpdated(System.IAsyncResult asyncResult, out string QuoteLastUpdated)
        {
            // Any fault or transport error raised while the request ran is thrown from EndInvoke
            // here.
            object[] results = this.EndInvoke(asyncResult);
            // Index 1 matches the position of the single ref parameter in the synchronous
            // signature.
            QuoteLastUpdated = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Convenience overload that starts the call with no userState.
        /// </summary>
        public void GetQuoteLastUpdatedAsync(System.Guid QuoteID, string QuoteLastUpdated)
        {
            this.GetQuoteLastUpdatedAsync(QuoteID, QuoteLastUpdated, null);
        }

        /// <summary>
        /// The result is delivered by the GetQuoteLastUpdatedCompleted event. Exceptions during the
        /// call do not reach the caller here; they turn up in the event's Error value.
        /// </summary>
        public void GetQuoteLastUpdatedAsync(System.Guid QuoteID, string QuoteLastUpdated, object userState)
        {
            // The completion delegate is built on first use and kept for later calls on this
            // instance.
            if ((this.GetQuoteLastUpdatedOperationCompleted == null))
            {
                this.GetQuoteLastUpdatedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteLastUpdatedOperationCompleted);
            }
            // The base class runs the request in the background and later invokes the stored
            // delegate with an InvokeCompletedEventArgs.
            this.InvokeAsync("GetQuoteLastUpdated", new object[] {
                        QuoteID,
                        QuoteLastUpdated}, this.GetQuoteLastUpdatedOperationCompleted, userState);
        }

        /// <summary>
        /// Completion path for GetQuoteLastUpdatedAsync: it turns the base-class callback argument
        /// into the public event.
        /// </summary>
        private void OnGetQuoteLastUpdatedOperationCompleted(object arg)
        {
            // When no handler is attached, the finished reply is dropped.
            if ((this.GetQuoteLastUpdatedCompleted != null))
            {
                // The cast is valid because the base class passes InvokeCompletedEventArgs for
                // every completed async invoke.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteLastUpdatedCompleted(this, new GetQuoteLastUpdatedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Sends one serialized string and receives a replacement string in the same argument; what
        /// the string holds is left to the caller and the server.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetInfoForQuoteWithNoChangedLines", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetInfoForQuoteWithNoChangedLines(ref string paramsObjectSerialized)
        {
            // The whole request is the single string, so the array has one element.
            object[] results = this.Invoke("GetInfoForQuoteWithNoChangedLines", new object[] {
                        paramsObjectSerialized});
            // The caller's paramsObjectSerialized is overwritten with the server's reply at index
            // 1, so the input form is gone after a successful call.
            paramsObjectSerialized = ((string)(results[1]));
            // Callers should check this return code before using the replaced string.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Sends the string by value; the reply's string is available only from the End method.
        /// </summary>
        public System.IAsyncResult BeginGetInfoForQuoteWithNoChangedLines(string paramsObjectSerialized, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("GetInfoForQuoteWithNoChangedLines", new object[] {
                        paramsObjectSerialized}, callback, asyncState);
        }

        /// <summary>
        /// Unpacks the reply of a BeginGetInfoForQuoteWithNoChangedLines call, throwing any error
        /// that occurred during the request.
        /// </summary>
        public ReturnCodes EndGetInfoForQuoteWithNoChangedLines(System.IAsyncResult asyncResult, out string paramsObjectSerialized)
        {
            object[] results = this.EndInvoke(asyncResult);
            paramsObjectSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Starts the async call with a null userState.
        /// </summary>
        public void GetInfoForQuoteWithNoChangedLinesAsync(string paramsObjectSerialized)
        {
            this.GetInfoForQuoteWithNoChangedLinesAsync(paramsObjectSerialized, null);
        }

        /// <summary>
        /// The outcome arrives through GetInfoForQuoteWithNoChangedLinesCompleted; this method
        /// itself returns before the request is sent and answered.
        /// </summary>
        public void GetInfoForQuoteWithNoChangedLinesAsync(string paramsObjectSerialized, object userState)
        {
            if ((this.GetInfoForQuoteWithNoChangedLinesOperationCompleted == null))
            {
                this.GetInfoForQuoteWithNoChangedLinesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetInfoForQuoteWithNoChangedLinesOperationCompleted);
            }
            // The stored delegate is handed to the base class, which calls it once the request
            // ends, fails or is cancelled.
            this.InvokeAsync("GetInfoForQuoteWithNoChangedLines", new object[] {
                        paramsObjectSerialized}, this.GetInfoForQuoteWithNoChangedLinesOperationCompleted, userState);
        }

        /// <summary>
        /// Raises GetInfoForQuoteWithNoChangedLinesCompleted with the results, the error, the
        /// cancel flag and the userState of the finished call.
        /// </summary>
        private void OnGetInfoForQuoteWithNoChangedLinesOperationCompleted(object arg)
        {
            if ((this.GetInfoForQuoteWithNoChangedLinesCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetInfoForQuoteWithNoChangedLinesCompleted(this, new GetInfoForQuoteWithNoChangedLinesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Initializes a quote package for one quote, user and machine. arKeys and sErrorXML are
        /// sent and replaced by the reply; LoadQuoteInfoOnly is sent only.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeQuotePackage6", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeQuotePackage6(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string sErrorXML, bool LoadQuoteInfoOnly)
        {
            // Six values in declaration order; value-only parameters such as userID are serialized
            // but never read back from the response.
            object[] results = this.Invoke("InitializeQuotePackage6", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly});
            // Only ref parameters appear in the response, so index 1 is arKeys and index 2 is
            // sErrorXML; the Guid values and the flag do not take up any slots.
            arKeys = ((System.Guid[])(results[1]));
            // The caller's sErrorXML is replaced even if the server sends nothing back for it, in
            // which case it becomes null.
            sErrorXML = ((string)(results[2]));
            // The return code is read after the ref values are copied, so the caller's arguments
            // are updated before the method returns.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Non-blocking form: both arKeys and sErrorXML go out by value, and their updated versions
        /// come back from EndInitializeQuotePackage6.
        /// </summary>
        public System.IAsyncResult BeginInitializeQuotePackage6(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("InitializeQuotePackage6", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly}, callback, asyncState);
        }

        /// <summary>
        /// The out parameters mirror the two ref parameters of the synchronous call, in the same
        /// order as in the response array.
        /// </summary>
        public ReturnCodes EndInitializeQuotePackage6(System.IAsyncResult asyncResult, out System.Guid[] arKeys, out string sErrorXML)
        {
            object[] results = this.EndInvoke(asyncResult);
            // Response layout: index 0 is ReturnCodes, index 1 is arKeys, index 2 is sErrorXML.
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Overload that passes a null userState to the full async method.
        /// </summary>
        public void InitializeQuotePackage6Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly)
        {
            this.InitializeQuotePackage6Async(arKeys, userID, machineID, quoteID, sErrorXML, LoadQuoteInfoOnly, null);
        }

        /// <summary>
        /// Event-based form; the replaced arKeys and sErrorXML can be read only from the
        /// InitializeQuotePackage6Completed event arguments.
        /// </summary>
        public void InitializeQuotePackage6Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, object userState)
        {
            if ((this.InitializeQuotePackage6OperationCompleted == null))
            {
                this.InitializeQuotePackage6OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeQuotePackage6OperationCompleted);
            }
            // The argument order must match InitializeQuotePackage6, because the base class
            // serializes by position against that method's parameters.
            this.InvokeAsync("InitializeQuotePackage6", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly}, this.InitializeQuotePackage6OperationCompleted, userState);
        }

        /// <summary>
        /// Raises InitializeQuotePackage6Completed once an async call ends; without subscribers the
        /// reply is not kept anywhere.
        /// </summary>
        private void OnInitializeQuotePackage6OperationCompleted(object arg)
        {
            if ((this.InitializeQuotePackage6Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InitializeQuotePackage6Completed(this, new InitializeQuotePackage6CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Same inputs as InitializeQuotePackageKeepLock2, plus ReturnLineItemMasterIDs as a third
        /// ref array; the reply therefore carries three values after the return code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeQuotePackageKeepLock3", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeQuotePackageKeepLock3(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, ref System.Guid[] ReturnLineItemMasterIDs)
        {
            // Ten values in declaration order; ReturnLineItemMasterIDs is sent as the last element
            // even though its main use is as an output.
            object[] results = this.Invoke("InitializeQuotePackageKeepLock3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision,
                        ReturnLineItemMasterIDs});
            // Response example: a four-element array [code, arKeys, sErrorXML,
            // ReturnLineItemMasterIDs], each ref value placed in the order its parameter was
            // declared.
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            // Index 3 exists only for this operation among the KeepLock calls; reading it for
            // KeepLock2 would be out of range.
            ReturnLineItemMasterIDs = ((System.Guid[])(results[3]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// The three ref arrays and strings are sent by value here; their replies come back only
        /// through EndInitializeQuotePackageKeepLock3.
        /// </summary>
        public System.IAsyncResult BeginInitializeQuotePackageKeepLock3(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, System.Guid[] ReturnLineItemMasterIDs, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("InitializeQuotePackageKeepLock3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision,
                        ReturnLineItemMasterIDs}, callback, asyncState);
        }

        /// <summary>
        /// Three out parameters, matching response indexes 1 to 3.
        /// </summary>
        public ReturnCodes EndInitializeQuotePackageKeepLock3(System.IAsyncResult asyncResult, out System.Guid[] arKeys, out string sErrorXML, out System.Guid[] ReturnLineItemMasterIDs)
        {
            object[] results = this.EndInvoke(asyncResult);
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            // The return code at index 0 is returned only after all three out parameters have been
            // assigned, as C# requires for out parameters.
            ReturnLineItemMasterIDs = ((System.Guid[])(results[3]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Overload with a null userState.
        /// </summary>
        public void InitializeQuotePackageKeepLock3Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, System.Guid[] ReturnLineItemMasterIDs)
        {
            this.InitializeQuotePackageKeepLock3Async(arKeys, userID, machineID, quoteID, sErrorXML, LoadQuoteInfoOnly, AttachmentHashCodeListXML, RoundPricesBeforeStoring, PercentRoundingPrecision, ReturnLineItemMasterIDs, null);
        }

        /// <summary>
        /// Event-based form; the three returned values are read from
        /// InitializeQuotePackageKeepLock3Completed.
        /// </summary>
        public void InitializeQuotePackageKeepLock3Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, System.Guid[] ReturnLineItemMasterIDs, object userState)
        {
            if ((this.InitializeQuotePackageKeepLock3OperationCompleted == null))
            {
                this.InitializeQuotePackageKeepLock3OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeQuotePackageKeepLock3OperationCompleted);
            }
            // Positional argument list; a swapped pair such as RoundPricesBeforeStoring and
            // PercentRoundingPrecision would fail serialization or send the wrong values.
            this.InvokeAsync("InitializeQuotePackageKeepLock3", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision,
                        ReturnLineItemMasterIDs}, this.InitializeQuotePackageKeepLock3OperationCompleted, userState);
        }

        /// <summary>
        /// Raises InitializeQuotePackageKeepLock3Completed when an async call finishes, carrying
        /// any error and the cancel flag for the handler to check.
        /// </summary>
        private void OnInitializeQuotePackageKeepLock3OperationCompleted(object arg)
        {
            if ((this.InitializeQuotePackageKeepLock3Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InitializeQuotePackageKeepLock3Completed(this, new InitializeQuotePackageKeepLock3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Like InitializeQuotePackageKeepLock3, but without ReturnLineItemMasterIDs, so only
        /// arKeys and sErrorXML come back.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeQuotePackageKeepLock2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeQuotePackageKeepLock2(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            // Nine values in declaration order; the rounding flag and precision are sent as plain
            // value parameters.
            object[] results = this.Invoke("InitializeQuotePackageKeepLock2", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision});
            // Response layout is [code, arKeys, sErrorXML], a three-element array.
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Non-blocking form of KeepLock2, with arKeys and sErrorXML sent by value.
        /// </summary>
        public System.IAsyncResult BeginInitializeQuotePackageKeepLock2(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("InitializeQuotePackageKeepLock2", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision}, callback, asyncState);
        }

        /// <summary>
        /// Reads the two ref values back from the finished request; errors from the request surface
        /// here.
        /// </summary>
        public ReturnCodes EndInitializeQuotePackageKeepLock2(System.IAsyncResult asyncResult, out System.Guid[] arKeys, out string sErrorXML)
        {
            object[] results = this.EndInvoke(asyncResult);
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Overload with a null userState.
        /// </summary>
        public void InitializeQuotePackageKeepLock2Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            this.InitializeQuotePackageKeepLock2Async(arKeys, userID, machineID, quoteID, sErrorXML, LoadQuoteInfoOnly, AttachmentHashCodeListXML, RoundPricesBeforeStoring, PercentRoundingPrecision, null);
        }

        /// <summary>
        /// Event-based form; results arrive through InitializeQuotePackageKeepLock2Completed.
        /// </summary>
        public void InitializeQuotePackageKeepLock2Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadQuoteInfoOnly, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, object userState)
        {
            if ((this.InitializeQuotePackageKeepLock2OperationCompleted == null))
            {
                this.InitializeQuotePackageKeepLock2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeQuotePackageKeepLock2OperationCompleted);
            }
            // Same operation name and argument order as the synchronous KeepLock2 call.
            this.InvokeAsync("InitializeQuotePackageKeepLock2", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadQuoteInfoOnly,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision}, this.InitializeQuotePackageKeepLock2OperationCompleted, userState);
        }

        /// <summary>
        /// Raises InitializeQuotePackageKeepLock2Completed with the wrapped results when an async
        /// call ends.
        /// </summary>
        private void OnInitializeQuotePackageKeepLock2OperationCompleted(object arg)
        {
            if ((this.InitializeQuotePackageKeepLock2Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InitializeQuotePackageKeepLock2Completed(this, new InitializeQuotePackageKeepLock2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// The widest initializer: it adds LoadAllLines, a line-item Guid list, two serialization
        /// strings and the attachment list to the quote, user and machine IDs.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeQuotePackage9", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeQuotePackage9(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string sErrorXML, bool LoadAllLines, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            // Twelve values in declaration order; arLineItems and the serialization strings are
            // sent but, not being ref, are never returned.
            object[] results = this.Invoke("InitializeQuotePackage9", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadAllLines,
                        arLineItems,
                        QuoteDrawingSerialization,
                        UnitConfigurationSerialization,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision});
            // Although it takes the most inputs, the reply holds only arKeys at index 1 and
            // sErrorXML at index 2.
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Non-blocking form of InitializeQuotePackage9; all twelve inputs are sent by value.
        /// </summary>
        public System.IAsyncResult BeginInitializeQuotePackage9(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadAllLines, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("InitializeQuotePackage9", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadAllLines,
                        arLineItems,
                        QuoteDrawingSerialization,
                        UnitConfigurationSerialization,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision}, callback, asyncState);
        }

        /// <summary>
        /// Unpacks arKeys and sErrorXML from a finished InitializeQuotePackage9 request.
        /// </summary>
        public ReturnCodes EndInitializeQuotePackage9(System.IAsyncResult asyncResult, out System.Guid[] arKeys, out string sErrorXML)
        {
            object[] results = this.EndInvoke(asyncResult);
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Overload with a null userState.
        /// </summary>
        public void InitializeQuotePackage9Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadAllLines, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            this.InitializeQuotePackage9Async(arKeys, userID, machineID, quoteID, sErrorXML, LoadAllLines, arLineItems, QuoteDrawingSerialization, UnitConfigurationSerialization, AttachmentHashCodeListXML, RoundPricesBeforeStoring, PercentRoundingPrecision, null);
        }

        /// <summary>
        /// Event-based form; the outcome is delivered through InitializeQuotePackage9Completed.
        /// </summary>
        public void InitializeQuotePackage9Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, bool LoadAllLines, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, object userState)
        {
            if ((this.InitializeQuotePackage9OperationCompleted == null))
            {
                this.InitializeQuotePackage9OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeQuotePackage9OperationCompleted);
            }
            // The array must follow the exact parameter order of InitializeQuotePackage9 for the
            // positional serialization to line up.
            this.InvokeAsync("InitializeQuotePackage9", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        LoadAllLines,
                        arLineItems,
                        QuoteDrawingSerialization,
                        UnitConfigurationSerialization,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision}, this.InitializeQuotePackage9OperationCompleted, userState);
        }

        /// <summary>
        /// Raises InitializeQuotePackage9Completed after an async call; the reply is dropped when
        /// nothing is subscribed.
        /// </summary>
        private void OnInitializeQuotePackage9OperationCompleted(object arg)
        {
            if ((this.InitializeQuotePackage9Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InitializeQuotePackage9Completed(this, new InitializeQuotePackage9CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Same as InitializeQuotePackage9 minus LoadAllLines, so it takes eleven inputs and
        /// returns the same two ref values.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeQuotePackage8", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeQuotePackage8(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string sErrorXML, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            // Eleven values; arLineItems now sits right after sErrorXML because LoadAllLines is
            // absent.
            object[] results = this.Invoke("InitializeQuotePackage8", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        arLineItems,
                        QuoteDrawingSerialization,
                        UnitConfigurationSerialization,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision});
            // The response is again [code, arKeys, sErrorXML].
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Non-blocking form of InitializeQuotePackage8.
        /// </summary>
        public System.IAsyncResult BeginInitializeQuotePackage8(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("InitializeQuotePackage8", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        arLineItems,
                        QuoteDrawingSerialization,
                        UnitConfigurationSerialization,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision}, callback, asyncState);
        }

        /// <summary>
        /// Returns the two ref values and the return code of a finished InitializeQuotePackage8
        /// request.
        /// </summary>
        public ReturnCodes EndInitializeQuotePackage8(System.IAsyncResult asyncResult, out System.Guid[] arKeys, out string sErrorXML)
        {
            object[] results = this.EndInvoke(asyncResult);
            arKeys = ((System.Guid[])(results[1]));
            sErrorXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Overload with a null userState.
        /// </summary>
        public void InitializeQuotePackage8Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            this.InitializeQuotePackage8Async(arKeys, userID, machineID, quoteID, sErrorXML, arLineItems, QuoteDrawingSerialization, UnitConfigurationSerialization, AttachmentHashCodeListXML, RoundPricesBeforeStoring, PercentRoundingPrecision, null);
        }

        /// <summary>
        /// Event-based form; results arrive through InitializeQuotePackage8Completed.
        /// </summary>
        public void InitializeQuotePackage8Async(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sErrorXML, System.Guid[] arLineItems, string QuoteDrawingSerialization, string UnitConfigurationSerialization, string AttachmentHashCodeListXML, bool RoundPricesBeforeStoring, int PercentRoundingPrecision, object userState)
        {
            if ((this.InitializeQuotePackage8OperationCompleted == null))
            {
                this.InitializeQuotePackage8OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeQuotePackage8OperationCompleted);
            }
            // The positional order matches InitializeQuotePackage8, not InitializeQuotePackage9,
            // because their parameter lists differ.
            this.InvokeAsync("InitializeQuotePackage8", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        quoteID,
                        sErrorXML,
                        arLineItems,
                        QuoteDrawingSerialization,
                        UnitConfigurationSerialization,
                        AttachmentHashCodeListXML,
                        RoundPricesBeforeStoring,
                        PercentRoundingPrecision}, this.InitializeQuotePackage8OperationCompleted, userState);
        }

        /// <summary>
        /// Raises InitializeQuotePackage8Completed with the wrapped results, error, cancel flag and
        /// userState.
        /// </summary>
        private void OnInitializeQuotePackage8OperationCompleted(object arg)
        {
            if ((this.InitializeQuotePackage8Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InitializeQuotePackage8Completed(this, new InitializeQuotePackage8CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// All inputs go out as one serialized string and all results come back as another, instead
        /// of separate typed parameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeQuotePackageVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeQuotePackageVersioned(string serializedInput, out string serializedOutput)
        {
            // Only serializedInput is sent; an out parameter has no value to send, so it takes no
            // slot in the request array.
            object[] results = this.Invoke("InitializeQuotePackageVersioned", new object[] {
                        serializedInput});
            // The out string is taken from index 1 of the response, right after the return code.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Non-blocking form that sends serializedInput. The output string has to be read from the
        /// IAsyncResult through EndInvoke with the same result layout as the synchronous call.
        /// </summary>
        public System.IAsyncResult BeginInitializeQuotePackageVersioned(string serializedInput, System.AsyncCallback callback, object asyncState)
        {
            // Uses the same operation name as InitializeQuotePackageVersioned, so the base class
            // applies that method's SOAP action and header settings.
            return this.BeginInvoke("InitializeQuotePackageVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
    }
}
