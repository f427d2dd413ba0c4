/*
 * Client-side SOAP proxy for a set of lead-time, table-synchronization, scheduling, quote and
 * appointment operations, built on SoapHttpClientProtocol, with compiler warning 1591 (missing XML
 * comments on public members) turned off until the matching restore at the bottom. Each remote
 * operation is offered three ways: a blocking call through Invoke, a Begin/End pair through
 * BeginInvoke and EndInvoke, and an event-based Async method that hands a lazily created
 * SendOrPostCallback member to InvokeAsync. That callback is an On...Completed method which
 * re-wraps the InvokeCompletedEventArgs in an operation-specific args object and raises the
 * matching Completed event. Every reply is read as an object array whose slot 0 is the ReturnCodes
 * result and slot 1 is the single returned string or table.
 */
#pragma warning disable 1591

namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Data;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Completion handler for the event-based GetTouchQuoteUIConfiguration call. It turns the
        /// untyped callback argument into typed event args for subscribers; when nobody has
        /// subscribed to the Completed event, the result and any error are discarded.
        /// </summary>
        private void OnGetTouchQuoteUIConfigurationOperationCompleted(object arg) {
            if ((this.GetTouchQuoteUIConfigurationCompleted != null)) {
                // InvokeAsync passes an InvokeCompletedEventArgs to its callback, so this cast
                // holds for that use; any other argument type would throw InvalidCastException
                // here.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are forwarded unchanged, so a failed
                // call reaches subscribers through Error instead of being thrown.
                this.GetTouchQuoteUIConfigurationCompleted(this, new GetTouchQuoteUIConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLeadTimeCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLeadTimeCodes(string serializedInput, out string serializedOutput) {
            // Invoke finds the SOAP metadata for the call by this name string, so it must stay
            // equal to the C# method name carrying the SoapDocumentMethod attribute. The call
            // blocks until the reply arrives and throws, for example SoapException on a SOAP
            // fault, rather than returning a code.
            object[] results = this.Invoke("GetLeadTimeCodes", new object[] {
                        serializedInput});
            // The reply array holds the return value first and then each out or ref parameter in
            // declaration order, so here results is {ReturnCodes, string} and index 1 is
            // serializedOutput.
            serializedOutput = ((string)(results[1]));
            // Slot 0 is unboxed to the enum; a null or differently typed value there would throw
            // InvalidCastException or NullReferenceException.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetLeadTimeCodes(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Sends the same request without blocking. The returned IAsyncResult must be passed to
            // EndGetLeadTimeCodes to obtain the code and serializedOutput; callback, if given,
            // runs once the reply is in.
            return this.BeginInvoke("GetLeadTimeCodes", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetLeadTimeCodes(System.IAsyncResult asyncResult, out string serializedOutput) {
            // EndInvoke waits if the request is still running and rethrows any exception it
            // raised, so network or SOAP errors from the Begin call surface here.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLeadTimeCodesAsync(string serializedInput) {
            // Forwards with a null userState, which is what the Completed event then reports as
            // UserState.
            this.GetLeadTimeCodesAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetLeadTimeCodesAsync(string serializedInput, object userState) {
            // The callback delegate is built on the first async call and kept in its member, so
            // later calls reuse the same delegate.
            if ((this.GetLeadTimeCodesOperationCompleted == null)) {
                this.GetLeadTimeCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLeadTimeCodesOperationCompleted);
            }
            // InvokeAsync returns at once. userState is handed back in the completed args and is
            // the token CancelAsync takes to cancel this particular call. The completion is posted
            // through the synchronization context current at this call, so from a UI thread the
            // Completed event is raised on that thread.
            this.InvokeAsync("GetLeadTimeCodes", new object[] {
                        serializedInput}, this.GetLeadTimeCodesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raised path for GetLeadTimeCodesAsync: the typed args wrap the raw Results array, whose
        /// slot 0 is the code and slot 1 the serialized output, as in the synchronous call.
        /// </summary>
        private void OnGetLeadTimeCodesOperationCompleted(object arg) {
            if ((this.GetLeadTimeCodesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLeadTimeCodesCompleted(this, new GetLeadTimeCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTableSynchronizationData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTableSynchronizationData(string serializedInput, out string serializedOutput) {
            // With Wrapped, Literal style the single argument is written as a child element named
            // serializedInput inside a GetTableSynchronizationData element in the request
            // namespace; renaming the C# parameter changes that element name on the wire.
            object[] results = this.Invoke("GetTableSynchronizationData", new object[] {
                        serializedInput});
            // Only one out parameter exists, so the two-slot reply maps directly: index 1 to
            // serializedOutput and index 0 to the code below.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetTableSynchronizationData(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Begin half of the asynchronous pair; it takes only the input string, because
            // serializedOutput is produced by EndGetTableSynchronizationData.
            return this.BeginInvoke("GetTableSynchronizationData", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetTableSynchronizationData(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Must be given the IAsyncResult from BeginGetTableSynchronizationData; the output
            // string is read from slot 1 of the same two-slot array as the synchronous path.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTableSynchronizationDataAsync(string serializedInput) {
            // Shorthand for the overload below with no userState.
            this.GetTableSynchronizationDataAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetTableSynchronizationDataAsync(string serializedInput, object userState) {
            // Same lazy setup of the completion delegate as the other Async methods; the delegate
            // targets OnGetTableSynchronizationDataOperationCompleted.
            if ((this.GetTableSynchronizationDataOperationCompleted == null)) {
                this.GetTableSynchronizationDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTableSynchronizationDataOperationCompleted);
            }
            // The request goes out on a background path; results and errors come back only through
            // GetTableSynchronizationDataCompleted.
            this.InvokeAsync("GetTableSynchronizationData", new object[] {
                        serializedInput}, this.GetTableSynchronizationDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Without a subscriber to GetTableSynchronizationDataCompleted, the completed reply is not
        /// reported anywhere.
        /// </summary>
        private void OnGetTableSynchronizationDataOperationCompleted(object arg) {
            if ((this.GetTableSynchronizationDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTableSynchronizationDataCompleted(this, new GetTableSynchronizationDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUsersToTwoStepCompanies", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUsersToTwoStepCompanies(System.Guid userId, System.Guid[] clientIDs, out string xmlString) {
            // The SoapHeader attribute on this method makes it the only call here that attaches
            // the member named ZALDETIASoapHeaderValue to the request. With InOut direction, the
            // header from the response is written back into that member, so the caller can read
            // the server's header value after the call returns.
            object[] results = this.Invoke("GetUsersToTwoStepCompanies", new object[] {
                        userId,
                        clientIDs});
            // Slot 1 is the out string xmlString; the Guid and Guid array are inputs only and do
            // not appear in the reply array.
            xmlString = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUsersToTwoStepCompanies(System.Guid userId, System.Guid[] clientIDs, System.AsyncCallback callback, object asyncState) {
            // BeginInvoke locates the same method metadata by the name GetUsersToTwoStepCompanies,
            // so the SoapHeader declared on the synchronous method also applies to this
            // asynchronous path.
            return this.BeginInvoke("GetUsersToTwoStepCompanies", new object[] {
                        userId,
                        clientIDs}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUsersToTwoStepCompanies(System.IAsyncResult asyncResult, out string xmlString) {
            // The header returned by the server is applied before this method reads the results,
            // so after it returns both xmlString and the header member reflect the reply.
            object[] results = this.EndInvoke(asyncResult);
            xmlString = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUsersToTwoStepCompaniesAsync(System.Guid userId, System.Guid[] clientIDs) {
            // Overload without a userState; the completed args carry null as UserState.
            this.GetUsersToTwoStepCompaniesAsync(userId, clientIDs, null);
        }
        
        /// <remarks/>
        public void GetUsersToTwoStepCompaniesAsync(System.Guid userId, System.Guid[] clientIDs, object userState) {
            // Delegate for the completion of GetUsersToTwoStepCompanies, created once and then
            // reused.
            if ((this.GetUsersToTwoStepCompaniesOperationCompleted == null)) {
                this.GetUsersToTwoStepCompaniesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUsersToTwoStepCompaniesOperationCompleted);
            }
            // userId and clientIDs are captured in the parameter array now; the header member is
            // read from the proxy when the request is sent.
            this.InvokeAsync("GetUsersToTwoStepCompanies", new object[] {
                        userId,
                        clientIDs}, this.GetUsersToTwoStepCompaniesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetUsersToTwoStepCompaniesCompleted with typed args built from the
        /// InvokeCompletedEventArgs; slot 1 of Results is the xmlString value.
        /// </summary>
        private void OnGetUsersToTwoStepCompaniesOperationCompleted(object arg) {
            if ((this.GetUsersToTwoStepCompaniesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUsersToTwoStepCompaniesCompleted(this, new GetUsersToTwoStepCompaniesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeInfoForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeInfoForQuote(string quoteInfoXML, ref System.Data.DataTable oData) {
            // oData is a ref parameter, so the DataTable passed in is serialized into the request
            // as well as being an output.
            object[] results = this.Invoke("GetTouchTimeInfoForQuote", new object[] {
                        quoteInfoXML,
                        oData});
            // After the call, the caller's variable refers to the DataTable read from slot 1 of
            // the reply, replacing the reference that was passed in.
            oData = ((System.Data.DataTable)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetTouchTimeInfoForQuote(string quoteInfoXML, System.Data.DataTable oData, System.AsyncCallback callback, object asyncState) {
            // The asynchronous form takes oData by value: the table is sent now, and the table
            // from the reply is only available through EndGetTouchTimeInfoForQuote.
            return this.BeginInvoke("GetTouchTimeInfoForQuote", new object[] {
                        quoteInfoXML,
                        oData}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetTouchTimeInfoForQuote(System.IAsyncResult asyncResult, out System.Data.DataTable oData) {
            // Returns the reply table through an out parameter because the Begin call could not
            // take it by reference; slot 1 holds it, slot 0 the code.
            object[] results = this.EndInvoke(asyncResult);
            oData = ((System.Data.DataTable)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTouchTimeInfoForQuoteAsync(string quoteInfoXML, System.Data.DataTable oData) {
            // Passes a null userState to the full overload.
            this.GetTouchTimeInfoForQuoteAsync(quoteInfoXML, oData, null);
        }
        
        /// <remarks/>
        public void GetTouchTimeInfoForQuoteAsync(string quoteInfoXML, System.Data.DataTable oData, object userState) {
            // Completion delegate for GetTouchTimeInfoForQuote, created on first use.
            if ((this.GetTouchTimeInfoForQuoteOperationCompleted == null)) {
                this.GetTouchTimeInfoForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeInfoForQuoteOperationCompleted);
            }
            // Both quoteInfoXML and the current oData table are serialized into the request; the
            // reply table reaches subscribers only through the Completed event args.
            this.InvokeAsync("GetTouchTimeInfoForQuote", new object[] {
                        quoteInfoXML,
                        oData}, this.GetTouchTimeInfoForQuoteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the InvokeCompletedEventArgs for GetTouchTimeInfoForQuoteCompleted; the table the
        /// server sent back sits in slot 1 of Results.
        /// </summary>
        private void OnGetTouchTimeInfoForQuoteOperationCompleted(object arg) {
            if ((this.GetTouchTimeInfoForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeInfoForQuoteCompleted(this, new GetTouchTimeInfoForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetScheduleInfoForGroupByDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetScheduleInfoForGroupByDate(ref string XML, System.DateTime dtDate, int iResourceGroupID) {
            // XML is ref and listed first, so its current value is sent and it is also the first
            // returned output. For example, with three inputs (XML, dtDate, iResourceGroupID) the
            // reply array has only two slots: {code, XML}, since dtDate and iResourceGroupID are
            // inputs only.
            object[] results = this.Invoke("GetScheduleInfoForGroupByDate", new object[] {
                        XML,
                        dtDate,
                        iResourceGroupID});
            // Overwrites the caller's XML string with the value from the reply.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetScheduleInfoForGroupByDate(string XML, System.DateTime dtDate, int iResourceGroupID, System.AsyncCallback callback, object asyncState) {
            // XML is passed by value here and sent as-is; the replaced string comes back from
            // EndGetScheduleInfoForGroupByDate.
            return this.BeginInvoke("GetScheduleInfoForGroupByDate", new object[] {
                        XML,
                        dtDate,
                        iResourceGroupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetScheduleInfoForGroupByDate(System.IAsyncResult asyncResult, out string XML) {
            // Reads the code from slot 0 and the returned XML from slot 1, matching the
            // synchronous layout.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetScheduleInfoForGroupByDateAsync(string XML, System.DateTime dtDate, int iResourceGroupID) {
            // Forwards with a null userState.
            this.GetScheduleInfoForGroupByDateAsync(XML, dtDate, iResourceGroupID, null);
        }
        
        /// <remarks/>
        public void GetScheduleInfoForGroupByDateAsync(string XML, System.DateTime dtDate, int iResourceGroupID, object userState) {
            // Creates the delegate pointing at OnGetScheduleInfoForGroupByDateOperationCompleted
            // once; later calls reuse it.
            if ((this.GetScheduleInfoForGroupByDateOperationCompleted == null)) {
                this.GetScheduleInfoForGroupByDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetScheduleInfoForGroupByDateOperationCompleted);
            }
            // The three values are sent in the same order as the synchronous call, which matches
            // the order of the wrapped request elements.
            this.InvokeAsync("GetScheduleInfoForGroupByDate", new object[] {
                        XML,
                        dtDate,
                        iResourceGroupID}, this.GetScheduleInfoForGroupByDateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetScheduleInfoForGroupByDateCompleted; the updated XML string is slot 1 of the
        /// forwarded Results.
        /// </summary>
        private void OnGetScheduleInfoForGroupByDateOperationCompleted(object arg) {
            if ((this.GetScheduleInfoForGroupByDateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetScheduleInfoForGroupByDateCompleted(this, new GetScheduleInfoForGroupByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSchedulableUsers", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSchedulableUsers(ref string XML, int licenseID) {
            // Sends the current XML and licenseID; the reply array is {code, XML} because
            // licenseID is input only.
            object[] results = this.Invoke("GetSchedulableUsers", new object[] {
                        XML,
                        licenseID});
            // The caller's XML variable now holds the server's string, not the one it passed.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetSchedulableUsers(string XML, int licenseID, System.AsyncCallback callback, object asyncState) {
            // Begin half for GetSchedulableUsers; pair it with EndGetSchedulableUsers using the
            // returned IAsyncResult.
            return this.BeginInvoke("GetSchedulableUsers", new object[] {
                        XML,
                        licenseID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetSchedulableUsers(System.IAsyncResult asyncResult, out string XML) {
            // Any exception raised by the request is rethrown from EndInvoke before either output
            // is assigned.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetSchedulableUsersAsync(string XML, int licenseID) {
            // Overload without a userState.
            this.GetSchedulableUsersAsync(XML, licenseID, null);
        }
        
        /// <remarks/>
        public void GetSchedulableUsersAsync(string XML, int licenseID, object userState) {
            // Same lazily built completion delegate pattern as the other operations.
            if ((this.GetSchedulableUsersOperationCompleted == null)) {
                this.GetSchedulableUsersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSchedulableUsersOperationCompleted);
            }
            // Queues GetSchedulableUsers; its result is delivered through
            // GetSchedulableUsersCompleted.
            this.InvokeAsync("GetSchedulableUsers", new object[] {
                        XML,
                        licenseID}, this.GetSchedulableUsersOperationCompleted, userState);
        }
        
        /// <summary>
        /// Skips building event args when nobody listens to GetSchedulableUsersCompleted.
        /// </summary>
        private void OnGetSchedulableUsersOperationCompleted(object arg) {
            if ((this.GetSchedulableUsersCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSchedulableUsersCompleted(this, new GetSchedulableUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServiceInfoForAppointment", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServiceInfoForAppointment(ref string XML, string AppointmentXML, int userContext) {
            // XML is ref and sent as well as returned; AppointmentXML and userContext are inputs
            // only, so the reply array is {code, XML}.
            object[] results = this.Invoke("GetServiceInfoForAppointment", new object[] {
                        XML,
                        AppointmentXML,
                        userContext});
            // Index 1 is the updated XML, not AppointmentXML, because only ref and out parameters
            // come back.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetServiceInfoForAppointment(string XML, string AppointmentXML, int userContext, System.AsyncCallback callback, object asyncState) {
            // Starts GetServiceInfoForAppointment without blocking; all three values are sent as
            // they are now.
            return this.BeginInvoke("GetServiceInfoForAppointment", new object[] {
                        XML,
                        AppointmentXML,
                        userContext}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetServiceInfoForAppointment(System.IAsyncResult asyncResult, out string XML) {
            // Returns the updated XML through an out parameter taken from slot 1.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetServiceInfoForAppointmentAsync(string XML, string AppointmentXML, int userContext) {
            // Null userState variant.
            this.GetServiceInfoForAppointmentAsync(XML, AppointmentXML, userContext, null);
        }
        
        /// <remarks/>
        public void GetServiceInfoForAppointmentAsync(string XML, string AppointmentXML, int userContext, object userState) {
            // Completion delegate for GetServiceInfoForAppointment, built on first use.
            if ((this.GetServiceInfoForAppointmentOperationCompleted == null)) {
                this.GetServiceInfoForAppointmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServiceInfoForAppointmentOperationCompleted);
            }
            // The order XML, AppointmentXML, userContext must match the order of the synchronous
            // method's parameters, since both paths use the same method metadata.
            this.InvokeAsync("GetServiceInfoForAppointment", new object[] {
                        XML,
                        AppointmentXML,
                        userContext}, this.GetServiceInfoForAppointmentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServiceInfoForAppointmentCompleted with the raw Results; slot 1 is the
        /// returned XML.
        /// </summary>
        private void OnGetServiceInfoForAppointmentOperationCompleted(object arg) {
            if ((this.GetServiceInfoForAppointmentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServiceInfoForAppointmentCompleted(this, new GetServiceInfoForAppointmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServiceInfoForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServiceInfoForQuote(ref string XML, System.Guid QuoteID, int userContext) {
            // QuoteID is sent as a Guid element and userContext as an int; only XML returns,
            // giving a two-slot reply {code, XML}.
            object[] results = this.Invoke("GetServiceInfoForQuote", new object[] {
                        XML,
                        QuoteID,
                        userContext});
            // Replaces the caller's XML with the reply's string.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetServiceInfoForQuote(string XML, System.Guid QuoteID, int userContext, System.AsyncCallback callback, object asyncState) {
            // Begin half for GetServiceInfoForQuote; EndGetServiceInfoForQuote supplies the
            // returned XML.
            return this.BeginInvoke("GetServiceInfoForQuote", new object[] {
                        XML,
                        QuoteID,
                        userContext}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetServiceInfoForQuote(System.IAsyncResult asyncResult, out string XML) {
            // Same slot mapping as the synchronous GetServiceInfoForQuote: slot 0 the code, slot 1
            // the XML.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetServiceInfoForQuoteAsync(string XML, System.Guid QuoteID, int userContext) {
            // Passes a null userState.
            this.GetServiceInfoForQuoteAsync(XML, QuoteID, userContext, null);
        }
        
        /// <remarks/>
        public void GetServiceInfoForQuoteAsync(string XML, System.Guid QuoteID, int userContext, object userState) {
            // Delegate for OnGetServiceInfoForQuoteOperationCompleted, created once.
            if ((this.GetServiceInfoForQuoteOperationCompleted == null)) {
                this.GetServiceInfoForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServiceInfoForQuoteOperationCompleted);
            }
            // Sends XML, QuoteID and userContext; completion arrives on the synchronization
            // context captured here.
            this.InvokeAsync("GetServiceInfoForQuote", new object[] {
                        XML,
                        QuoteID,
                        userContext}, this.GetServiceInfoForQuoteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServiceQuoteSearch... no, raises GetServiceInfoForQuoteCompleted; Results slot
        /// 1 holds the updated XML.
        /// </summary>
        private void OnGetServiceInfoForQuoteOperationCompleted(object arg) {
            if ((this.GetServiceInfoForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServiceInfoForQuoteCompleted(this, new GetServiceInfoForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServiceQuoteSearchResults", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServiceQuoteSearchResults(ref string XML, string SearchParametersXML) {
            // SearchParametersXML is an input string; XML is both sent and replaced by the result
            // string, so the reply array is {code, XML}.
            object[] results = this.Invoke("GetServiceQuoteSearchResults", new object[] {
                        XML,
                        SearchParametersXML});
            // After this assignment XML holds the server's search results string.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetServiceQuoteSearchResults(string XML, string SearchParametersXML, System.AsyncCallback callback, object asyncState) {
            // Starts the search without blocking; XML is sent by value.
            return this.BeginInvoke("GetServiceQuoteSearchResults", new object[] {
                        XML,
                        SearchParametersXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetServiceQuoteSearchResults(System.IAsyncResult asyncResult, out string XML) {
            // Collects the code and the result string once the search reply is in, rethrowing any
            // request error.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetServiceQuoteSearchResultsAsync(string XML, string SearchParametersXML) {
            // Null userState overload.
            this.GetServiceQuoteSearchResultsAsync(XML, SearchParametersXML, null);
        }
        
        /// <remarks/>
        public void GetServiceQuoteSearchResultsAsync(string XML, string SearchParametersXML, object userState) {
            // Completion delegate for GetServiceQuoteSearchResults, created on first use and then
            // reused.
            if ((this.GetServiceQuoteSearchResultsOperationCompleted == null)) {
                this.GetServiceQuoteSearchResultsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServiceQuoteSearchResultsOperationCompleted);
            }
            // Sends XML and SearchParametersXML in that order, matching the wrapped request
            // layout.
            this.InvokeAsync("GetServiceQuoteSearchResults", new object[] {
                        XML,
                        SearchParametersXML}, this.GetServiceQuoteSearchResultsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServiceQuoteSearchResultsCompleted; slot 1 of Results is the result string.
        /// </summary>
        private void OnGetServiceQuoteSearchResultsOperationCompleted(object arg) {
            if ((this.GetServiceQuoteSearchResultsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServiceQuoteSearchResultsCompleted(this, new GetServiceQuoteSearchResultsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUnavailableDatesForResourceGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUnavailableDatesForResourceGroup(ref string XML, int resourceGroupID, bool recentOnly) {
            // recentOnly is sent as a bool element next to resourceGroupID; the reply array is
            // {code, XML}, since only XML is ref.
            object[] results = this.Invoke("GetUnavailableDatesForResourceGroup", new object[] {
                        XML,
                        resourceGroupID,
                        recentOnly});
            // XML now holds the string from the reply.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUnavailableDatesForResourceGroup(string XML, int resourceGroupID, bool recentOnly, System.AsyncCallback callback, object asyncState) {
            // Begin half for GetUnavailableDatesForResourceGroup; the outputs come from
            // EndGetUnavailableDatesForResourceGroup.
            return this.BeginInvoke("GetUnavailableDatesForResourceGroup", new object[] {
                        XML,
                        resourceGroupID,
                        recentOnly}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUnavailableDatesForResourceGroup(System.IAsyncResult asyncResult, out string XML) {
            // Returns the code from slot 0 and XML from slot 1.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUnavailableDatesForResourceGroupAsync(string XML, int resourceGroupID, bool recentOnly) {
            // Calls the full overload with a null userState.
            this.GetUnavailableDatesForResourceGroupAsync(XML, resourceGroupID, recentOnly, null);
        }
        
        /// <remarks/>
        public void GetUnavailableDatesForResourceGroupAsync(string XML, int resourceGroupID, bool recentOnly, object userState) {
            // Completion delegate for GetUnavailableDatesForResourceGroup, built once.
            if ((this.GetUnavailableDatesForResourceGroupOperationCompleted == null)) {
                this.GetUnavailableDatesForResourceGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUnavailableDatesForResourceGroupOperationCompleted);
            }
            // Sends XML, resourceGroupID and recentOnly; the reply is reported only through the
            // Completed event.
            this.InvokeAsync("GetUnavailableDatesForResourceGroup", new object[] {
                        XML,
                        resourceGroupID,
                        recentOnly}, this.GetUnavailableDatesForResourceGroupOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetUnavailableDatesForResourceGroupCompleted; Results slot 1 is the returned XML.
        /// </summary>
        private void OnGetUnavailableDatesForResourceGroupOperationCompleted(object arg) {
            if ((this.GetUnavailableDatesForResourceGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUnavailableDatesForResourceGroupCompleted(this, new GetUnavailableDatesForResourceGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUnavailableDatesForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUnavailableDatesForUser(ref string XML, System.Guid userID, bool recentOnly) {
            // Same shape as the resource-group variant but keyed by a Guid userID; the reply array
            // is {code, XML}.
            object[] results = this.Invoke("GetUnavailableDatesForUser", new object[] {
                        XML,
                        userID,
                        recentOnly});
            // Replaces the caller's XML with the reply's string.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUnavailableDatesForUser(string XML, System.Guid userID, bool recentOnly, System.AsyncCallback callback, object asyncState) {
            // Begin half for GetUnavailableDatesForUser; pass the returned IAsyncResult to
            // EndGetUnavailableDatesForUser.
            return this.BeginInvoke("GetUnavailableDatesForUser", new object[] {
                        XML,
                        userID,
                        recentOnly}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUnavailableDatesForUser(System.IAsyncResult asyncResult, out string XML) {
            // EndInvoke rethrows request errors, so XML is only assigned after a successful reply.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUnavailableDatesForUserAsync(string XML, System.Guid userID, bool recentOnly) {
            // Null userState overload.
            this.GetUnavailableDatesForUserAsync(XML, userID, recentOnly, null);
        }
        
        /// <remarks/>
        public void GetUnavailableDatesForUserAsync(string XML, System.Guid userID, bool recentOnly, object userState) {
            // Completion delegate for GetUnavailableDatesForUser, created once and reused.
            if ((this.GetUnavailableDatesForUserOperationCompleted == null)) {
                this.GetUnavailableDatesForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUnavailableDatesForUserOperationCompleted);
            }
            // Sends XML, userID and recentOnly in the order of the synchronous method.
            this.InvokeAsync("GetUnavailableDatesForUser", new object[] {
                        XML,
                        userID,
                        recentOnly}, this.GetUnavailableDatesForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetUnavailableDatesForUserCompleted; slot 1 of Results is the returned XML.
        /// </summary>
        private void OnGetUnavailableDatesForUserOperationCompleted(object arg) {
            if ((this.GetUnavailableDatesForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUnavailableDatesForUserCompleted(this, new GetUnavailableDatesForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadAppointmentsForContacts", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadAppointmentsForContacts(ref string XML, string contactsXML, System.DateTime dtStartDate, System.DateTime dtEndDate, int userContext) {
            // Five values are sent, but only XML is ref, so the reply array still has two slots:
            // {code, XML}. dtStartDate and dtEndDate are serialized as XML date-time values.
            object[] results = this.Invoke("LoadAppointmentsForContacts", new object[] {
                        XML,
                        contactsXML,
                        dtStartDate,
                        dtEndDate,
                        userContext});
            // Overwrites the caller's XML with the string from the reply.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginLoadAppointmentsForContacts(string XML, string contactsXML, System.DateTime dtStartDate, System.DateTime dtEndDate, int userContext, System.AsyncCallback callback, object asyncState) {
            // Begin half for LoadAppointmentsForContacts; all five inputs are sent now, and the
            // returned XML comes from EndLoadAppointmentsForContacts.
            return this.BeginInvoke("LoadAppointmentsForContacts", new object[] {
                        XML,
                        contactsXML,
                        dtStartDate,
                        dtEndDate,
                        userContext}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadAppointmentsForContacts(System.IAsyncResult asyncResult, out string XML) {
            // Reads the code from slot 0 and XML from slot 1 of the completed reply.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadAppointmentsForContactsAsync(string XML, string contactsXML, System.DateTime dtStartDate, System.DateTime dtEndDate, int userContext) {
            // Forwards all five inputs with a null userState.
            this.LoadAppointmentsForContactsAsync(XML, contactsXML, dtStartDate, dtEndDate, userContext, null);
        }
        
        /// <remarks/>
        public void LoadAppointmentsForContactsAsync(string XML, string contactsXML, System.DateTime dtStartDate, System.DateTime dtEndDate, int userContext, object userState) {
            // Completion delegate for LoadAppointmentsForContacts, built on the first async call.
            if ((this.LoadAppointmentsForContactsOperationCompleted == null)) {
                this.LoadAppointmentsForContactsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadAppointmentsForContactsOperationCompleted);
            }
            // The argument order here must match the synchronous method, since both paths use the
            // same method metadata.
            this.InvokeAsync("LoadAppointmentsForContacts", new object[] {
                        XML,
                        contactsXML,
                        dtStartDate,
                        dtEndDate,
                        userContext}, this.LoadAppointmentsForContactsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises LoadAppointmentsForContactsCompleted with typed args; the returned XML is slot 1
        /// of Results.
        /// </summary>
        private void OnLoadAppointmentsForContactsOperationCompleted(object arg) {
            if ((this.LoadAppointmentsForContactsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LoadAppointmentsForContactsCompleted(this, new LoadAppointmentsForContactsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadResourceGroups", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadResourceGroups(ref string XML, System.Guid UserID, int licenseID) {
            // UserID and licenseID are inputs only; XML is sent and replaced, so the reply array
            // is {code, XML}.
            object[] results = this.Invoke("LoadResourceGroups", new object[] {
                        XML,
                        UserID,
                        licenseID});
            // The caller's XML variable ends up holding the server's string.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginLoadResourceGroups(string XML, System.Guid UserID, int licenseID, System.AsyncCallback callback, object asyncState) {
            // Begin half for LoadResourceGroups; pass the returned IAsyncResult to
            // EndLoadResourceGroups.
            return this.BeginInvoke("LoadResourceGroups", new object[] {
                        XML,
                        UserID,
                        licenseID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadResourceGroups(System.IAsyncResult asyncResult, out string XML) {
            // Returns the code from slot 0 and the XML from slot 1, rethrowing any request error
            // first.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadResourceGroupsAsync(string XML, System.Guid UserID, int licenseID) {
            // Null userState overload.
            this.LoadResourceGroupsAsync(XML, UserID, licenseID, null);
        }
        
        /// <remarks/>
        public void LoadResourceGroupsAsync(string XML, System.Guid UserID, int licenseID, object userState) {
            // Delegate pointing at OnLoadResourceGroupsOperationCompleted, created once and
            // reused.
            if ((this.LoadResourceGroupsOperationCompleted == null)) {
                this.LoadResourceGroupsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadResourceGroupsOperationCompleted);
            }
            // Queues LoadResourceGroups; completion is raised through the delegate set up above.
            this.InvokeAsync("LoadResourceGroups", new object[] {
                        XML,
                        UserID,
                        licenseID}, this.LoadResourceGroupsOperationCompleted, userState);
        }
    }
}

#pragma warning restore 1591
