/*
 * A SOAP client proxy for a quote service. Most operations are exposed as a blocking call, a
 * Begin/End pair and event-based Async overloads. Every variant names the operation by the
 * blocking method's name, so the SOAP attributes on that method apply to all of them, including
 * the InOut header that sends the ZALDETIASoapHeaderValue member and replaces it with the server's
 * returned header. Arguments are packed into an object array in wire order. Replies are unpacked
 * with the return code at index 0 and ref/out values after it in declaration order. The event path
 * caches one SendOrPostCallback per operation in a field and turns the framework's completion args
 * into a typed event.
 */
namespace ZALDETIA.RemoteDataAccess.sQuote
{
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    using System.ComponentModel;


    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol
    {
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetContactLastUpdated", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetContactLastUpdated(System.Guid contactID, out System.DateTime lastUpdated)
        {
            // Invoke sends contactID as the only request part and blocks until the reply arrives.
            // A SOAP fault from the server surfaces as a SoapException here, so the casts below
            // run only on a normal reply.
            object[] results = this.Invoke("GetContactLastUpdated", new object[] {
                        contactID});
            // Slot 1 holds the out timestamp and slot 0 the status. Unboxing a null slot to
            // DateTime throws NullReferenceException rather than yielding a default date.
            lastUpdated = ((System.DateTime)(results[1]));
            // The status code is the method value and the timestamp leaves through the out
            // parameter, so one round trip gives the caller both.
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetContactLastUpdated(System.Guid contactID, System.AsyncCallback callback, object asyncState)
        {
            // This starts the same request without blocking. The returned IAsyncResult must be
            // handed to EndGetContactLastUpdated to get the reply, and callback, if given, runs
            // when the reply arrives.
            return this.BeginInvoke("GetContactLastUpdated", new object[] {
                        contactID}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetContactLastUpdated(System.IAsyncResult asyncResult, out System.DateTime lastUpdated)
        {
            // EndInvoke waits for the call started by the matching Begin and rethrows any fault or
            // transport error raised during it.
            object[] results = this.EndInvoke(asyncResult);
            // The reply layout matches the blocking method: index 1 is the timestamp, index 0 the
            // status code.
            lastUpdated = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetContactLastUpdatedAsync(System.Guid contactID)
        {
            // A null userState means the completed event args carry no caller token for telling
            // overlapping calls apart.
            this.GetContactLastUpdatedAsync(contactID, null);
        }

        /// <remarks/>
        public void GetContactLastUpdatedAsync(System.Guid contactID, object userState)
        {
            // The delegate is built on first use and kept in a field, so later calls reuse the
            // same SendOrPostCallback instead of allocating one each time.
            if ((this.GetContactLastUpdatedOperationCompleted == null))
            {
                this.GetContactLastUpdatedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetContactLastUpdatedOperationCompleted);
            }
            // InvokeAsync returns at once. When the reply arrives, it posts the completion
            // callback through the synchronization context captured here, so a call started on a
            // UI thread completes on that thread.
            this.InvokeAsync("GetContactLastUpdated", new object[] {
                        contactID}, this.GetContactLastUpdatedOperationCompleted, userState);
        }

        /// <summary>
        /// This is the completion callback for the event-based path. Its argument's Results array
        /// has the same layout as the blocking call's reply.
        /// </summary>
        private void OnGetContactLastUpdatedOperationCompleted(object arg)
        {
            // With no subscriber, the reply and any error it carries are dropped without notice.
            if ((this.GetContactLastUpdatedCompleted != null))
            {
                // The callback registered with InvokeAsync receives InvokeCompletedEventArgs, so
                // the plain object argument is cast back to that type.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled travel with Results into the typed args, so a subscriber has
                // to inspect them before relying on the returned values.
                this.GetContactLastUpdatedCompleted(this, new GetContactLastUpdatedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InitializeIntegrationQuotePackage", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeIntegrationQuotePackage([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] ref byte[] keys, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] username, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userpassword, bool caseSensitiveCredentials, bool includeDrawingInfo, System.Guid userID, System.Guid quoteID, ref string errorMessage)
        {
            // The eight arguments are listed in the order of the wrapped request's child elements.
            // keys and errorMessage are ref, so their current values are sent and then replaced
            // from the reply. The byte arrays travel as base64 text, as their XmlElement
            // attributes require.
            object[] results = this.Invoke("InitializeIntegrationQuotePackage", new object[] {
                        keys,
                        username,
                        userpassword,
                        caseSensitiveCredentials,
                        includeDrawingInfo,
                        userID,
                        quoteID,
                        errorMessage});
            // With two ref parameters the reply has three slots: 0 is the return code, 1 the new
            // keys bytes, 2 the error text. Reordering the ref parameters in the signature would
            // shift these indexes.
            keys = ((byte[])(results[1]));
            // errorMessage is overwritten even on success, so whatever text the caller passed in
            // is not kept.
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInitializeIntegrationQuotePackage(byte[] keys, byte[] username, byte[] userpassword, bool caseSensitiveCredentials, bool includeDrawingInfo, System.Guid userID, System.Guid quoteID, string errorMessage, System.AsyncCallback callback, object asyncState)
        {
            // Here keys and errorMessage are plain parameters. Their values only go into the
            // request, and the server's updated values come back through
            // EndInitializeIntegrationQuotePackage.
            return this.BeginInvoke("InitializeIntegrationQuotePackage", new object[] {
                        keys,
                        username,
                        userpassword,
                        caseSensitiveCredentials,
                        includeDrawingInfo,
                        userID,
                        quoteID,
                        errorMessage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndInitializeIntegrationQuotePackage(System.IAsyncResult asyncResult, out byte[] keys, out string errorMessage)
        {
            // This mirrors the blocking method: index 1 becomes keys and index 2 becomes
            // errorMessage, both handed out through out parameters.
            object[] results = this.EndInvoke(asyncResult);
            keys = ((byte[])(results[1]));
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InitializeIntegrationQuotePackageAsync(byte[] keys, byte[] username, byte[] userpassword, bool caseSensitiveCredentials, bool includeDrawingInfo, System.Guid userID, System.Guid quoteID, string errorMessage)
        {
            // The short overload forwards with a null userState, so completions of overlapping
            // calls cannot be matched to their callers through the event args.
            this.InitializeIntegrationQuotePackageAsync(keys, username, userpassword, caseSensitiveCredentials, includeDrawingInfo, userID, quoteID, errorMessage, null);
        }

        /// <remarks/>
        public void InitializeIntegrationQuotePackageAsync(byte[] keys, byte[] username, byte[] userpassword, bool caseSensitiveCredentials, bool includeDrawingInfo, System.Guid userID, System.Guid quoteID, string errorMessage, object userState)
        {
            // The callback field is filled once per proxy instance; every later
            // InitializeIntegrationQuotePackageAsync call reuses it.
            if ((this.InitializeIntegrationQuotePackageOperationCompleted == null))
            {
                this.InitializeIntegrationQuotePackageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeIntegrationQuotePackageOperationCompleted);
            }
            // The ref-style inputs go by value here. The updated keys and error text reach the
            // caller only through the Results of the completed event args, at indexes 1 and 2.
            this.InvokeAsync("InitializeIntegrationQuotePackage", new object[] {
                        keys,
                        username,
                        userpassword,
                        caseSensitiveCredentials,
                        includeDrawingInfo,
                        userID,
                        quoteID,
                        errorMessage}, this.InitializeIntegrationQuotePackageOperationCompleted, userState);
        }

        /// <summary>
        /// This wraps the framework's completion data in the operation-specific args type and
        /// raises InitializeIntegrationQuotePackageCompleted.
        /// </summary>
        private void OnInitializeIntegrationQuotePackageOperationCompleted(object arg)
        {
            // The null check keeps an unsubscribed event from throwing; the outcome of the call is
            // then lost.
            if ((this.InitializeIntegrationQuotePackageCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // UserState is passed through unchanged, so the token given to the Async overload
                // comes back with the result.
                this.InitializeIntegrationQuotePackageCompleted(this, new InitializeIntegrationQuotePackageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InitializeIntegrationQuotePackage2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeIntegrationQuotePackage2([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] ref byte[] keys, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] username, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userpassword, bool caseSensitiveCredentials, string additionalSettings, System.Guid userID, System.Guid quoteID, ref string errorMessage)
        {
            // The message has the same shape as InitializeIntegrationQuotePackage, except the
            // fifth part is the additionalSettings string in place of the includeDrawingInfo flag.
            // The ref parameters keep their positions, so the reply indexes are unchanged.
            object[] results = this.Invoke("InitializeIntegrationQuotePackage2", new object[] {
                        keys,
                        username,
                        userpassword,
                        caseSensitiveCredentials,
                        additionalSettings,
                        userID,
                        quoteID,
                        errorMessage});
            // As in the first variant, slot 1 is the returned keys bytes and slot 2 the error
            // text.
            keys = ((byte[])(results[1]));
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInitializeIntegrationQuotePackage2(byte[] keys, byte[] username, byte[] userpassword, bool caseSensitiveCredentials, string additionalSettings, System.Guid userID, System.Guid quoteID, string errorMessage, System.AsyncCallback callback, object asyncState)
        {
            // additionalSettings is sent as a single string element; the proxy does no parsing or
            // checking of its content.
            return this.BeginInvoke("InitializeIntegrationQuotePackage2", new object[] {
                        keys,
                        username,
                        userpassword,
                        caseSensitiveCredentials,
                        additionalSettings,
                        userID,
                        quoteID,
                        errorMessage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndInitializeIntegrationQuotePackage2(System.IAsyncResult asyncResult, out byte[] keys, out string errorMessage)
        {
            // Calling this before the Begin operation completes blocks the caller until the reply
            // is in.
            object[] results = this.EndInvoke(asyncResult);
            keys = ((byte[])(results[1]));
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void InitializeIntegrationQuotePackage2Async(byte[] keys, byte[] username, byte[] userpassword, bool caseSensitiveCredentials, string additionalSettings, System.Guid userID, System.Guid quoteID, string errorMessage)
        {
            // Forwards with a null userState, just like the other short Async overloads in this
            // class.
            this.InitializeIntegrationQuotePackage2Async(keys, username, userpassword, caseSensitiveCredentials, additionalSettings, userID, quoteID, errorMessage, null);
        }

        /// <remarks/>
        public void InitializeIntegrationQuotePackage2Async(byte[] keys, byte[] username, byte[] userpassword, bool caseSensitiveCredentials, string additionalSettings, System.Guid userID, System.Guid quoteID, string errorMessage, object userState)
        {
            // This callback field is separate from the one for InitializeIntegrationQuotePackage,
            // so completions of the two variants raise their own events.
            if ((this.InitializeIntegrationQuotePackage2OperationCompleted == null))
            {
                this.InitializeIntegrationQuotePackage2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnInitializeIntegrationQuotePackage2OperationCompleted);
            }
            // Argument order has to match the blocking method's parameter order exactly, because
            // the framework maps array positions to request elements.
            this.InvokeAsync("InitializeIntegrationQuotePackage2", new object[] {
                        keys,
                        username,
                        userpassword,
                        caseSensitiveCredentials,
                        additionalSettings,
                        userID,
                        quoteID,
                        errorMessage}, this.InitializeIntegrationQuotePackage2OperationCompleted, userState);
        }

        /// <summary>
        /// This turns the raw completion into InitializeIntegrationQuotePackage2CompletedEventArgs
        /// for subscribers.
        /// </summary>
        private void OnInitializeIntegrationQuotePackage2OperationCompleted(object arg)
        {
            // Without a handler attached, the reply and any error it carries are discarded here.
            if ((this.InitializeIntegrationQuotePackage2Completed != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args receive Results in reply order: return code, then keys, then
                // error text.
                this.InitializeIntegrationQuotePackage2Completed(this, new InitializeIntegrationQuotePackage2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

    
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuotesForUserByDealerFlag", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuotesForUserByDealerFlag([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] ref byte[] quoteIDs, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userName, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, int quoteStatus, int dealerIntegrationFlag, System.DateTime minimumOrderDate, int pendingIntegrationTimeLimit, ref string errorMessage)
        {
            // Ten request parts go in signature order. quoteIDs is ref, so any bytes the caller
            // passes are sent and then replaced by the server's list. minimumOrderDate is
            // serialized as an XML date-time, and the three int filters as XML integers.
            object[] results = this.Invoke("GetQuotesForUserByDealerFlag", new object[] {
                        quoteIDs,
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteStatus,
                        dealerIntegrationFlag,
            minimumOrderDate,
                        pendingIntegrationTimeLimit,
                        errorMessage});
            // quoteIDs comes back as a byte array whose layout is set by the server; this proxy
            // hands it over without interpreting it.
            quoteIDs = ((byte[])(results[1]));
            // The error text is read from slot 2 because quoteIDs occupies slot 1.
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetQuotesForUserByDealerFlag(byte[] quoteIDs, byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, int quoteStatus, int dealerIntegrationFlag,
        System.DateTime minimumOrderDate, int pendingIntegrationTimeLimit, string errorMessage, System.AsyncCallback callback, object asyncState)
        {
            // The same ten parts go out without blocking; the filled quoteIDs arrive only through
            // EndGetQuotesForUserByDealerFlag.
            return this.BeginInvoke("GetQuotesForUserByDealerFlag", new object[] {
                        quoteIDs,
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteStatus,
                        dealerIntegrationFlag,
            minimumOrderDate,
                        pendingIntegrationTimeLimit,
                        errorMessage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetQuotesForUserByDealerFlag(System.IAsyncResult asyncResult, out byte[] quoteIDs, out string errorMessage)
        {
            // The reply has three slots: 0 is the status, 1 is the quote list bytes, 2 is the
            // error text.
            object[] results = this.EndInvoke(asyncResult);
            quoteIDs = ((byte[])(results[1]));
            errorMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetQuotesForUserByDealerFlagAsync(byte[] quoteIDs, byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, int quoteStatus, int dealerIntegrationFlag,
        System.DateTime minimumOrderDate, int pendingIntegrationTimeLimit, string errorMessage)
        {
            // Forwards with a null userState.
            this.GetQuotesForUserByDealerFlagAsync(quoteIDs, userName, userPassword, caseSensitiveCredentials, userID, quoteStatus, dealerIntegrationFlag, minimumOrderDate, pendingIntegrationTimeLimit, errorMessage, null);
        }

        /// <remarks/>
        public void GetQuotesForUserByDealerFlagAsync(byte[] quoteIDs, byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, int quoteStatus, int dealerIntegrationFlag,
        System.DateTime minimumOrderDate, int pendingIntegrationTimeLimit, string errorMessage, object userState)
        {
            // The callback for this operation is created lazily the first time the event-based
            // path is used.
            if ((this.GetQuotesForUserByDealerFlagOperationCompleted == null))
            {
                this.GetQuotesForUserByDealerFlagOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuotesForUserByDealerFlagOperationCompleted);
            }
            // The parameter order here must match the blocking signature, including
            // minimumOrderDate in eighth position and pendingIntegrationTimeLimit in ninth.
            this.InvokeAsync("GetQuotesForUserByDealerFlag", new object[] {
                        quoteIDs,
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteStatus,
                        dealerIntegrationFlag,
                        minimumOrderDate,
                        pendingIntegrationTimeLimit,
                        errorMessage}, this.GetQuotesForUserByDealerFlagOperationCompleted, userState);
        }

        /// <summary>
        /// This is the completion callback for GetQuotesForUserByDealerFlagAsync.
        /// </summary>
        private void OnGetQuotesForUserByDealerFlagOperationCompleted(object arg)
        {
            // No subscriber means the returned quote list is dropped.
            if ((this.GetQuotesForUserByDealerFlagCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args carry the three-slot Results array together with Error, Cancelled
                // and UserState.
                this.GetQuotesForUserByDealerFlagCompleted(this, new GetQuotesForUserByDealerFlagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateQuoteDealerIntegrationFlag", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateQuoteDealerIntegrationFlag([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userName, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int dealerIntegrationFlag, ref string errorMessage)
        {
            // Seven request parts go out. Only errorMessage is ref, so no quote data is returned
            // by this call.
            object[] results = this.Invoke("UpdateQuoteDealerIntegrationFlag", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteID,
                        dealerIntegrationFlag,
                        errorMessage});
            // With one ref parameter the reply has two slots: 0 is the return code and 1 the error
            // text.
            errorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginUpdateQuoteDealerIntegrationFlag(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int dealerIntegrationFlag, string errorMessage, System.AsyncCallback callback, object asyncState)
        {
            // This begins the single-quote flag update; the error text comes back only through
            // EndUpdateQuoteDealerIntegrationFlag.
            return this.BeginInvoke("UpdateQuoteDealerIntegrationFlag", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteID,
                        dealerIntegrationFlag,
                        errorMessage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndUpdateQuoteDealerIntegrationFlag(System.IAsyncResult asyncResult, out string errorMessage)
        {
            // Index 1 here is errorMessage. This operation has no byte-array output, unlike the
            // package and quote-list operations.
            object[] results = this.EndInvoke(asyncResult);
            errorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void UpdateQuoteDealerIntegrationFlagAsync(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int dealerIntegrationFlag, string errorMessage)
        {
            // Forwards with a null userState.
            this.UpdateQuoteDealerIntegrationFlagAsync(userName, userPassword, caseSensitiveCredentials, userID, quoteID, dealerIntegrationFlag, errorMessage, null);
        }

        /// <remarks/>
        public void UpdateQuoteDealerIntegrationFlagAsync(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int dealerIntegrationFlag, string errorMessage, object userState)
        {
            // The callback is cached on first use and reused for every later flag update on this
            // proxy instance.
            if ((this.UpdateQuoteDealerIntegrationFlagOperationCompleted == null))
            {
                this.UpdateQuoteDealerIntegrationFlagOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateQuoteDealerIntegrationFlagOperationCompleted);
            }
            // Argument order follows the blocking signature; the dealerIntegrationFlag int sits
            // sixth, before errorMessage.
            this.InvokeAsync("UpdateQuoteDealerIntegrationFlag", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteID,
                        dealerIntegrationFlag,
                        errorMessage}, this.UpdateQuoteDealerIntegrationFlagOperationCompleted, userState);
        }

        /// <summary>
        /// This raises UpdateQuoteDealerIntegrationFlagCompleted with the two-slot reply.
        /// </summary>
        private void OnUpdateQuoteDealerIntegrationFlagOperationCompleted(object arg)
        {
            // If nothing is subscribed, the outcome of the update, including failures, goes
            // unreported.
            if ((this.UpdateQuoteDealerIntegrationFlagCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The subscriber must check Error and Cancelled to learn whether the flag was
                // actually updated.
                this.UpdateQuoteDealerIntegrationFlagCompleted(this, new UpdateQuoteDealerIntegrationFlagCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateQuotesDealerIntegrationFlags", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateQuotesDealerIntegrationFlags([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userName, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, string quoteIDsToIntegrationFlags, ref string errorMessage)
        {
            // quoteIDsToIntegrationFlags is sent as one string element, so many quotes are covered
            // in one round trip instead of one UpdateQuoteDealerIntegrationFlag call per quote.
            // This proxy does not parse or check it.
            object[] results = this.Invoke("UpdateQuotesDealerIntegrationFlags", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteIDsToIntegrationFlags,
                        errorMessage});
            // As with the single-quote update, slot 1 holds only the error text.
            errorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginUpdateQuotesDealerIntegrationFlags(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, string quoteIDsToIntegrationFlags, string errorMessage, System.AsyncCallback callback, object asyncState)
        {
            // This sends the same six parts without blocking; pair it with
            // EndUpdateQuotesDealerIntegrationFlags.
            return this.BeginInvoke("UpdateQuotesDealerIntegrationFlags", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteIDsToIntegrationFlags,
                        errorMessage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndUpdateQuotesDealerIntegrationFlags(System.IAsyncResult asyncResult, out string errorMessage)
        {
            // This unpacks the two-slot reply left by the matching Begin call.
            object[] results = this.EndInvoke(asyncResult);
            errorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void UpdateQuotesDealerIntegrationFlagsAsync(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, string quoteIDsToIntegrationFlags, string errorMessage)
        {
            // Forwards with a null userState.
            this.UpdateQuotesDealerIntegrationFlagsAsync(userName, userPassword, caseSensitiveCredentials, userID, quoteIDsToIntegrationFlags, errorMessage, null);
        }

        /// <remarks/>
        public void UpdateQuotesDealerIntegrationFlagsAsync(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, string quoteIDsToIntegrationFlags, string errorMessage, object userState)
        {
            // This callback field is separate from the single-quote update's field, so each
            // operation raises its own event.
            if ((this.UpdateQuotesDealerIntegrationFlagsOperationCompleted == null))
            {
                this.UpdateQuotesDealerIntegrationFlagsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateQuotesDealerIntegrationFlagsOperationCompleted);
            }
            // The combined string goes out as the fifth part, right before errorMessage.
            this.InvokeAsync("UpdateQuotesDealerIntegrationFlags", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteIDsToIntegrationFlags,
                        errorMessage}, this.UpdateQuotesDealerIntegrationFlagsOperationCompleted, userState);
        }

        /// <summary>
        /// This is the completion callback for the batch flag update.
        /// </summary>
        private void OnUpdateQuotesDealerIntegrationFlagsOperationCompleted(object arg)
        {
            // The null check keeps an unsubscribed event from throwing.
            if ((this.UpdateQuotesDealerIntegrationFlagsCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // This wraps Results, Error, Cancelled and UserState in
                // UpdateQuotesDealerIntegrationFlagsCompletedEventArgs.
                this.UpdateQuotesDealerIntegrationFlagsCompleted(this, new UpdateQuotesDealerIntegrationFlagsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateQuoteErrorStatusAndMessage", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateQuoteErrorStatusAndMessage([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userName, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int errorStatus, string errorStatusMessage, bool backgroundProcessing, bool displayMessageToUser, bool updateLastServerUpdate, ref string errorMessage)
        {
            // Eleven request parts go out. The three trailing bools are sent as XML booleans in
            // this fixed order, so swapping two of them at a call site compiles but sends
            // different settings.
            object[] results = this.Invoke("UpdateQuoteErrorStatusAndMessage", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteID,
                        errorStatus,
                        errorStatusMessage,
                        backgroundProcessing,
                        displayMessageToUser,
                        updateLastServerUpdate,
                        errorMessage});
            // Only errorMessage is returned, at slot 1. The status and message being recorded go
            // only to the server.
            errorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginUpdateQuoteErrorStatusAndMessage(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int errorStatus, string errorStatusMessage, bool backgroundProcessing, bool displayMessageToUser, bool updateLastServerUpdate, string errorMessage, System.AsyncCallback callback, object asyncState)
        {
            // This sends the same eleven parts without blocking; errorStatusMessage goes as a
            // plain string element.
            return this.BeginInvoke("UpdateQuoteErrorStatusAndMessage", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteID,
                        errorStatus,
                        errorStatusMessage,
                        backgroundProcessing,
                        displayMessageToUser,
                        updateLastServerUpdate,
                        errorMessage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndUpdateQuoteErrorStatusAndMessage(System.IAsyncResult asyncResult, out string errorMessage)
        {
            // Index 0 is the status and index 1 the error text, as in the blocking form.
            object[] results = this.EndInvoke(asyncResult);
            errorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void UpdateQuoteErrorStatusAndMessageAsync(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int errorStatus,
        string errorStatusMessage, bool backgroundProcessing, bool displayMessageToUser, bool updateLastServerUpdate, string errorMessage)
        {
            // Forwards with a null userState, keeping argument order so each bool lands in its
            // matching position.
            this.UpdateQuoteErrorStatusAndMessageAsync(userName, userPassword, caseSensitiveCredentials, userID, quoteID,
            errorStatus, errorStatusMessage, backgroundProcessing, displayMessageToUser, updateLastServerUpdate, errorMessage, null);
        }

        /// <remarks/>
        public void UpdateQuoteErrorStatusAndMessageAsync(byte[] userName, byte[] userPassword, bool caseSensitiveCredentials, System.Guid userID, System.Guid quoteID, int errorStatus,
        string errorStatusMessage, bool backgroundProcessing, bool displayMessageToUser, bool updateLastServerUpdate, string errorMessage, object userState)
        {
            // The callback is created once per proxy instance on the first asynchronous call to
            // this operation.
            if ((this.UpdateQuoteErrorStatusAndMessageOperationCompleted == null))
            {
                this.UpdateQuoteErrorStatusAndMessageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateQuoteErrorStatusAndMessageOperationCompleted);
            }
            // The array order must match the blocking method's parameters one for one; a shifted
            // entry would send a value under the wrong element.
            this.InvokeAsync("UpdateQuoteErrorStatusAndMessage", new object[] {
                        userName,
                        userPassword,
                        caseSensitiveCredentials,
                        userID,
                        quoteID,
                        errorStatus,
                        errorStatusMessage,
                        backgroundProcessing,
                        displayMessageToUser,
                        updateLastServerUpdate,
                        errorMessage}, this.UpdateQuoteErrorStatusAndMessageOperationCompleted, userState);
        }

        /// <summary>
        /// This raises UpdateQuoteErrorStatusAndMessageCompleted once the reply arrives.
        /// </summary>
        private void OnUpdateQuoteErrorStatusAndMessageOperationCompleted(object arg)
        {
            // With no handler attached, failures of the status update are not reported anywhere.
            if ((this.UpdateQuoteErrorStatusAndMessageCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The subscriber gets the two-slot Results array along with the error and
                // cancellation state.
                this.UpdateQuoteErrorStatusAndMessageCompleted(this, new UpdateQuoteErrorStatusAndMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCompressedIntegrationQuotePackage", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCompressedIntegrationQuotePackage(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string quotePackage)
        {
            // Unlike the initialize, update and quote-list operations, this call carries no
            // credential byte arrays and is identified by four Guids. quotePackage is ref, so its
            // current value is sent and then replaced by the server's string.
            object[] results = this.Invoke("GetCompressedIntegrationQuotePackage", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        quotePackage});
            // The package string comes from slot 1 exactly as deserialized; this method does not
            // decompress it.
            quotePackage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetCompressedIntegrationQuotePackage(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quotePackage, System.AsyncCallback callback, object asyncState)
        {
            // This starts the package download without blocking; the string arrives through
            // EndGetCompressedIntegrationQuotePackage.
            return this.BeginInvoke("GetCompressedIntegrationQuotePackage", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        quotePackage}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetCompressedIntegrationQuotePackage(System.IAsyncResult asyncResult, out string quotePackage)
        {
            // This unpacks the two-slot reply: status at index 0, package string at index 1.
            object[] results = this.EndInvoke(asyncResult);
            quotePackage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetCompressedIntegrationQuotePackageAsync(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quotePackage)
        {
            // Forwards with a null userState.
            this.GetCompressedIntegrationQuotePackageAsync(key, userID, machineID, quoteID, quotePackage, null);
        }

        /// <remarks/>
        public void GetCompressedIntegrationQuotePackageAsync(System.Guid key, System.Guid userID, System.Guid machineID, System.Guid quoteID, string quotePackage, object userState)
        {
            // The callback is cached on first use and shared by later package downloads on this
            // instance.
            if ((this.GetCompressedIntegrationQuotePackageOperationCompleted == null))
            {
                this.GetCompressedIntegrationQuotePackageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCompressedIntegrationQuotePackageOperationCompleted);
            }
            // The four Guids go out in key, userID, machineID, quoteID order, followed by the
            // current quotePackage value.
            this.InvokeAsync("GetCompressedIntegrationQuotePackage", new object[] {
                        key,
                        userID,
                        machineID,
                        quoteID,
                        quotePackage}, this.GetCompressedIntegrationQuotePackageOperationCompleted, userState);
        }

        /// <summary>
        /// This is the completion callback for GetCompressedIntegrationQuotePackageAsync.
        /// </summary>
        private void OnGetCompressedIntegrationQuotePackageOperationCompleted(object arg)
        {
            // If no subscriber is attached, the downloaded package is discarded.
            if ((this.GetCompressedIntegrationQuotePackageCompleted != null))
            {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args expose the package through Results slot 1, alongside Error,
                // Cancelled and UserState.
                this.GetCompressedIntegrationQuotePackageCompleted(this, new GetCompressedIntegrationQuotePackageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineItemHistoryLineNumbers", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLineItemHistoryLineNumbers(System.Guid quoteID, out string binserialLineItemHistoryLineNumbers)
        {
            // Only quoteID is sent. The result is an out parameter, so nothing the caller holds
            // goes into the request.
            object[] results = this.Invoke("GetLineItemHistoryLineNumbers", new object[] {
                        quoteID});
            // Slot 1 holds the returned string; its encoding is set by the server and is not
            // decoded here.
            binserialLineItemHistoryLineNumbers = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetLineItemHistoryLineNumbers(System.Guid quoteID, System.AsyncCallback callback, object asyncState)
        {
            // This starts the lookup without blocking; the string comes back through
            // EndGetLineItemHistoryLineNumbers.
            return this.BeginInvoke("GetLineItemHistoryLineNumbers", new object[] {
                        quoteID}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetLineItemHistoryLineNumbers(System.IAsyncResult asyncResult, out string binserialLineItemHistoryLineNumbers)
        {
            // EndInvoke waits for the matching Begin call and rethrows any error it hit.
            object[] results = this.EndInvoke(asyncResult);
            // The reply layout matches the blocking method: the string at index 1, the status at
            // index 0.
            binserialLineItemHistoryLineNumbers = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetLineItemHistoryLineNumbersAsync(System.Guid quoteID)
        {
            // Forwards to the two-argument overload with a null userState.
            this.GetLineItemHistoryLineNumbersAsync(quoteID, null);
        }
    }

}
