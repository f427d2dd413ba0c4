/*
 * Calls a remote SOAP service for resource groups, users, appointments, quote line items,
 * historical service tables and touch-time data, plus a key exchange and a versioned
 * authentication call. Operations are exposed as a blocking call through Invoke, a Begin/End pair
 * on the IAsyncResult pattern, and an Async method that reports back through a Completed event via
 * a cached SendOrPostCallback. Most operations send an XML string by ref and return a ReturnCodes
 * value. The reply array holds the return value at index 0 and the updated ref value at index 1,
 * which then replaces the caller's variable. The operation name string handed to Invoke,
 * BeginInvoke and InvokeAsync is used to find the attributed method, so it must match that
 * method's name. Because the Wrapped style turns parameter names into element names on the wire,
 * renaming a parameter changes what the service receives.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;

    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <remarks/>
        public void DeleteAppointmentAsync(string AppointmentID, object userState) {
            // The completion delegate is created on first use and cached in its field, so every
            // DeleteAppointmentAsync call on this instance reuses one callback instead of
            // allocating a new one per call.
            if ((this.DeleteAppointmentOperationCompleted == null)) {
                this.DeleteAppointmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteAppointmentOperationCompleted);
            }
            // InvokeAsync returns at once. The reply comes back later through the cached callback,
            // on the SynchronizationContext that was current at this call; for example, a call
            // started on a UI thread completes on that thread. userState travels unchanged to the
            // Completed event and is what a handler or CancelAsync uses to tell concurrent calls
            // apart.
            this.InvokeAsync("DeleteAppointment", new object[] {
                        AppointmentID}, this.DeleteAppointmentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once for each finished DeleteAppointmentAsync call. If nothing is subscribed to
        /// DeleteAppointmentCompleted at that moment, the result is dropped without notice, and so
        /// is any error.
        /// </summary>
        private void OnDeleteAppointmentOperationCompleted(object arg) {
            if ((this.DeleteAppointmentCompleted != null)) {
                // InvokeAsync hands the callback its InvokeCompletedEventArgs typed as object, so
                // the cast is needed to reach Results, Error, Cancelled and UserState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Nothing is thrown here. A SOAP fault or transport failure arrives in Error and
                // is forwarded inside the event args, so a handler must check Error and Cancelled
                // before it reads any result.
                this.DeleteAppointmentCompleted(this, new DeleteAppointmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteResourceGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteResourceGroup(int resourceGroupID) {
            // Blocks the calling thread until the reply arrives or Timeout elapses. A SOAP fault
            // from the service is thrown here as a SoapException rather than coming back as a
            // ReturnCodes value.
            object[] results = this.Invoke("DeleteResourceGroup", new object[] {
                        resourceGroupID});
            // DeleteResourceGroup has no ref parameters, so the reply array carries only the
            // return value, at index 0.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeleteResourceGroup(int resourceGroupID, System.AsyncCallback callback, object asyncState) {
            // The Begin method has no attributes of its own. BeginInvoke finds the SOAPAction,
            // namespaces and element mapping through the operation name, which must stay identical
            // to the attributed DeleteResourceGroup.
            return this.BeginInvoke("DeleteResourceGroup", new object[] {
                        resourceGroupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDeleteResourceGroup(System.IAsyncResult asyncResult) {
            // EndInvoke waits if the call is still running and rethrows any fault or transport
            // error from it. The asyncResult must be the one BeginDeleteResourceGroup returned.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DeleteResourceGroupAsync(int resourceGroupID) {
            // Passes null as userState, so a DeleteResourceGroupCompleted handler sees UserState
            // null and cannot tell this call apart from others started through this overload.
            this.DeleteResourceGroupAsync(resourceGroupID, null);
        }
        
        /// <remarks/>
        public void DeleteResourceGroupAsync(int resourceGroupID, object userState) {
            // Each operation has its own callback field and its own handler, so completions of
            // DeleteResourceGroup and DeleteAppointment calls are raised on separate events.
            if ((this.DeleteResourceGroupOperationCompleted == null)) {
                this.DeleteResourceGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteResourceGroupOperationCompleted);
            }
            // Values in the parameter array are matched to wire elements by position, so the array
            // must follow the parameter order of DeleteResourceGroup.
            this.InvokeAsync("DeleteResourceGroup", new object[] {
                        resourceGroupID}, this.DeleteResourceGroupOperationCompleted, userState);
        }
        
        private void OnDeleteResourceGroupOperationCompleted(object arg) {
            if ((this.DeleteResourceGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event args receive the raw Results array, whose index 0 holds the
                // ReturnCodes value when Error is null.
                this.DeleteResourceGroupCompleted(this, new DeleteResourceGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FillHistoricalServiceTable", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FillHistoricalServiceTable(ref string XML, System.Guid QuoteID) {
            // XML goes out as the first element and comes back updated. For example,
            // FillHistoricalServiceTable(ref xml, quoteId) sends the elements XML and QuoteID, and
            // the reply array has two entries: the code at 0 and the new XML at 1.
            object[] results = this.Invoke("FillHistoricalServiceTable", new object[] {
                        XML,
                        QuoteID});
            // The ref write-back runs only after Invoke returns normally; if Invoke throws, XML
            // keeps the value the caller passed in.
            XML = ((string)(results[1]));
            // A ReturnCodes value never throws. The caller has to inspect it, whereas faults and
            // transport failures come out of Invoke as exceptions.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginFillHistoricalServiceTable(string XML, System.Guid QuoteID, System.AsyncCallback callback, object asyncState) {
            // Begin takes XML by value because a ref parameter cannot span two calls. The updated
            // value comes back through the out parameter of EndFillHistoricalServiceTable.
            return this.BeginInvoke("FillHistoricalServiceTable", new object[] {
                        XML,
                        QuoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndFillHistoricalServiceTable(System.IAsyncResult asyncResult, out string XML) {
            object[] results = this.EndInvoke(asyncResult);
            // The out XML and the return code come from the same results array, in the same order
            // as in the synchronous method.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void FillHistoricalServiceTableAsync(string XML, System.Guid QuoteID) {
            // Forwards with a null userState.
            this.FillHistoricalServiceTableAsync(XML, QuoteID, null);
        }
        
        /// <remarks/>
        public void FillHistoricalServiceTableAsync(string XML, System.Guid QuoteID, object userState) {
            if ((this.FillHistoricalServiceTableOperationCompleted == null)) {
                this.FillHistoricalServiceTableOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFillHistoricalServiceTableOperationCompleted);
            }
            // The XML given here is sent as it is, and the updated XML is never written back to a
            // caller variable. It can be reached only through
            // FillHistoricalServiceTableCompletedEventArgs.
            this.InvokeAsync("FillHistoricalServiceTable", new object[] {
                        XML,
                        QuoteID}, this.FillHistoricalServiceTableOperationCompleted, userState);
        }
        
        private void OnFillHistoricalServiceTableOperationCompleted(object arg) {
            if ((this.FillHistoricalServiceTableCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Cancelled is true when the call was stopped through CancelAsync with this call's
                // userState. In that case the Results array should not be relied on.
                this.FillHistoricalServiceTableCompleted(this, new FillHistoricalServiceTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUsers", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllUsers(ref string XML, int resourceGroupID, bool allowExternalUsers, int licenseID) {
            // Four elements go out, in the order XML, resourceGroupID, allowExternalUsers,
            // licenseID. For example, GetAllUsers(ref xml, 7, true, 3) sends resourceGroupID 7,
            // allowExternalUsers true and licenseID 3, then replaces xml with results[1].
            object[] results = this.Invoke("GetAllUsers", new object[] {
                        XML,
                        resourceGroupID,
                        allowExternalUsers,
                        licenseID});
            // The int and bool inputs travel one way only. XML alone round-trips, which is why the
            // reply has two entries.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllUsers(string XML, int resourceGroupID, bool allowExternalUsers, int licenseID, System.AsyncCallback callback, object asyncState) {
            // The callback runs without returning to the caller's SynchronizationContext, unlike
            // the GetAllUsersCompleted event. It has to call EndGetAllUsers to collect both the
            // XML and the code.
            return this.BeginInvoke("GetAllUsers", new object[] {
                        XML,
                        resourceGroupID,
                        allowExternalUsers,
                        licenseID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllUsers(System.IAsyncResult asyncResult, out string XML) {
            // Rethrows any fault from the call. The out XML is assigned only after EndInvoke
            // succeeds.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllUsersAsync(string XML, int resourceGroupID, bool allowExternalUsers, int licenseID) {
            // With userState null, two of these calls running at the same time cannot be told
            // apart in GetAllUsersCompleted.
            this.GetAllUsersAsync(XML, resourceGroupID, allowExternalUsers, licenseID, null);
        }
        
        /// <remarks/>
        public void GetAllUsersAsync(string XML, int resourceGroupID, bool allowExternalUsers, int licenseID, object userState) {
            if ((this.GetAllUsersOperationCompleted == null)) {
                this.GetAllUsersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllUsersOperationCompleted);
            }
            // resourceGroupID and licenseID are both int, so swapping them in this array would
            // still compile but would send each value under the other's element name.
            this.InvokeAsync("GetAllUsers", new object[] {
                        XML,
                        resourceGroupID,
                        allowExternalUsers,
                        licenseID}, this.GetAllUsersOperationCompleted, userState);
        }
        
        private void OnGetAllUsersOperationCompleted(object arg) {
            if ((this.GetAllUsersCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The handler reads the updated XML and the code from the Results array handed to
                // GetAllUsersCompletedEventArgs, not from the XML argument of GetAllUsersAsync.
                this.GetAllUsersCompleted(this, new GetAllUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAppointmentCancellationReasons", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAppointmentCancellationReasons(ref string XML, int licenseID) {
            // licenseID is the only input besides XML, and the reply again puts the code at 0 and
            // the XML at 1.
            object[] results = this.Invoke("GetAppointmentCancellationReasons", new object[] {
                        XML,
                        licenseID});
            // The caller's XML is overwritten whatever ReturnCodes value comes back, so keep a
            // copy first if the original text is still needed.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAppointmentCancellationReasons(string XML, int licenseID, System.AsyncCallback callback, object asyncState) {
            // The returned IAsyncResult must be handed to EndGetAppointmentCancellationReasons.
            // Its AsyncWaitHandle can also be used to block until the reply arrives.
            return this.BeginInvoke("GetAppointmentCancellationReasons", new object[] {
                        XML,
                        licenseID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAppointmentCancellationReasons(System.IAsyncResult asyncResult, out string XML) {
            // Blocks if the call has not finished yet.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAppointmentCancellationReasonsAsync(string XML, int licenseID) {
            // Forwards with a null userState.
            this.GetAppointmentCancellationReasonsAsync(XML, licenseID, null);
        }
        
        /// <remarks/>
        public void GetAppointmentCancellationReasonsAsync(string XML, int licenseID, object userState) {
            if ((this.GetAppointmentCancellationReasonsOperationCompleted == null)) {
                this.GetAppointmentCancellationReasonsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAppointmentCancellationReasonsOperationCompleted);
            }
            // A fresh parameter array is built for each call, and strings are immutable, so later
            // changes to the caller's variable cannot affect a call already started.
            this.InvokeAsync("GetAppointmentCancellationReasons", new object[] {
                        XML,
                        licenseID}, this.GetAppointmentCancellationReasonsOperationCompleted, userState);
        }
        
        private void OnGetAppointmentCancellationReasonsOperationCompleted(object arg) {
            // The handler is looked up when the call completes, not when it starts, so a handler
            // attached after GetAppointmentCancellationReasonsAsync returned still receives the
            // result.
            if ((this.GetAppointmentCancellationReasonsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAppointmentCancellationReasonsCompleted(this, new GetAppointmentCancellationReasonsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAvailableSchedulePercentages", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAvailableSchedulePercentages(ref string XML, System.DateTime dtStart, System.DateTime dtEnd, int iResourceGroupID) {
            // dtStart and dtEnd are serialized as xsd:dateTime, and their Kind decides the offset
            // written: Utc values carry a Z, Local values carry the machine offset, and
            // Unspecified values carry none. The same clock time can therefore reach the service
            // as different instants.
            object[] results = this.Invoke("GetAvailableSchedulePercentages", new object[] {
                        XML,
                        dtStart,
                        dtEnd,
                        iResourceGroupID});
            // Only XML round-trips; the two dates and the group id are inputs only.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAvailableSchedulePercentages(string XML, System.DateTime dtStart, System.DateTime dtEnd, int iResourceGroupID, System.AsyncCallback callback, object asyncState) {
            // Nothing here checks that dtStart precedes dtEnd, so an inverted range reaches the
            // service unchanged.
            return this.BeginInvoke("GetAvailableSchedulePercentages", new object[] {
                        XML,
                        dtStart,
                        dtEnd,
                        iResourceGroupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAvailableSchedulePercentages(System.IAsyncResult asyncResult, out string XML) {
            object[] results = this.EndInvoke(asyncResult);
            // The out XML is set from index 1 before the code at index 0 is returned.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAvailableSchedulePercentagesAsync(string XML, System.DateTime dtStart, System.DateTime dtEnd, int iResourceGroupID) {
            // Forwards with a null userState.
            this.GetAvailableSchedulePercentagesAsync(XML, dtStart, dtEnd, iResourceGroupID, null);
        }
        
        /// <remarks/>
        public void GetAvailableSchedulePercentagesAsync(string XML, System.DateTime dtStart, System.DateTime dtEnd, int iResourceGroupID, object userState) {
            if ((this.GetAvailableSchedulePercentagesOperationCompleted == null)) {
                this.GetAvailableSchedulePercentagesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAvailableSchedulePercentagesOperationCompleted);
            }
            // The order must match GetAvailableSchedulePercentages exactly; swapping the two
            // DateTime entries would still compile and would silently invert the range.
            this.InvokeAsync("GetAvailableSchedulePercentages", new object[] {
                        XML,
                        dtStart,
                        dtEnd,
                        iResourceGroupID}, this.GetAvailableSchedulePercentagesOperationCompleted, userState);
        }
        
        private void OnGetAvailableSchedulePercentagesOperationCompleted(object arg) {
            if ((this.GetAvailableSchedulePercentagesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // GetAvailableSchedulePercentagesCompletedEventArgs carries the Results array, so
                // the updated XML is read from there.
                this.GetAvailableSchedulePercentagesCompleted(this, new GetAvailableSchedulePercentagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientInformation(ref string XML, System.Guid userID, bool manufacturer, int userContext) {
            // userID, manufacturer and userContext are inputs only, while XML is sent and then
            // replaced by the reply.
            object[] results = this.Invoke("GetClientInformation", new object[] {
                        XML,
                        userID,
                        manufacturer,
                        userContext});
            // Replaced only on a normal return; an exception from Invoke leaves the caller's XML
            // untouched.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientInformation(string XML, System.Guid userID, bool manufacturer, int userContext, System.AsyncCallback callback, object asyncState) {
            // The Begin form needs no header or ref handling, only the same four values in the
            // same order as the blocking call.
            return this.BeginInvoke("GetClientInformation", new object[] {
                        XML,
                        userID,
                        manufacturer,
                        userContext}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientInformation(System.IAsyncResult asyncResult, out string XML) {
            // Waits for completion and rethrows any fault before either result is read.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientInformationAsync(string XML, System.Guid userID, bool manufacturer, int userContext) {
            // Forwards with a null userState.
            this.GetClientInformationAsync(XML, userID, manufacturer, userContext, null);
        }
        
        /// <remarks/>
        public void GetClientInformationAsync(string XML, System.Guid userID, bool manufacturer, int userContext, object userState) {
            if ((this.GetClientInformationOperationCompleted == null)) {
                this.GetClientInformationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientInformationOperationCompleted);
            }
            // The Guid and the two flags are boxed into the array; their order must match
            // GetClientInformation.
            this.InvokeAsync("GetClientInformation", new object[] {
                        XML,
                        userID,
                        manufacturer,
                        userContext}, this.GetClientInformationOperationCompleted, userState);
        }
        
        private void OnGetClientInformationOperationCompleted(object arg) {
            if ((this.GetClientInformationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // If no handler is attached, the outcome of GetClientInformationAsync, including
                // errors, is lost.
                this.GetClientInformationCompleted(this, new GetClientInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetContactsForResourceGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetContactsForResourceGroup(ref string XML, int iResourceGroupID) {
            // XML plus a single group id: the reply array has the code at 0 and the XML at 1.
            object[] results = this.Invoke("GetContactsForResourceGroup", new object[] {
                        XML,
                        iResourceGroupID});
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetContactsForResourceGroup(string XML, int iResourceGroupID, System.AsyncCallback callback, object asyncState) {
            // Uses the same wire mapping as GetContactsForResourceGroup, found through the
            // operation name.
            return this.BeginInvoke("GetContactsForResourceGroup", new object[] {
                        XML,
                        iResourceGroupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetContactsForResourceGroup(System.IAsyncResult asyncResult, out string XML) {
            // EndInvoke rethrows any error, so the out XML is not set when the call failed.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetContactsForResourceGroupAsync(string XML, int iResourceGroupID) {
            // Forwards with a null userState.
            this.GetContactsForResourceGroupAsync(XML, iResourceGroupID, null);
        }
        
        /// <remarks/>
        public void GetContactsForResourceGroupAsync(string XML, int iResourceGroupID, object userState) {
            if ((this.GetContactsForResourceGroupOperationCompleted == null)) {
                this.GetContactsForResourceGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetContactsForResourceGroupOperationCompleted);
            }
            // The XML sent here comes back only through
            // GetContactsForResourceGroupCompletedEventArgs, never through the argument.
            this.InvokeAsync("GetContactsForResourceGroup", new object[] {
                        XML,
                        iResourceGroupID}, this.GetContactsForResourceGroupOperationCompleted, userState);
        }
        
        private void OnGetContactsForResourceGroupOperationCompleted(object arg) {
            if ((this.GetContactsForResourceGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Runs on the SynchronizationContext captured when
                // GetContactsForResourceGroupAsync was called.
                this.GetContactsForResourceGroupCompleted(this, new GetContactsForResourceGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistoricalServiceTable", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetHistoricalServiceTable(ref string XML, System.Guid QuoteID) {
            // The wire shape is the same as FillHistoricalServiceTable, XML plus QuoteID, so the
            // two operations differ on the wire only by operation name and SOAPAction. The string
            // passed here must name the matching method.
            object[] results = this.Invoke("GetHistoricalServiceTable", new object[] {
                        XML,
                        QuoteID});
            // Overwrites the caller's XML with the service's value.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetHistoricalServiceTable(string XML, System.Guid QuoteID, System.AsyncCallback callback, object asyncState) {
            // QuoteID is a Guid and is serialized in its string form with the XML.
            return this.BeginInvoke("GetHistoricalServiceTable", new object[] {
                        XML,
                        QuoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetHistoricalServiceTable(System.IAsyncResult asyncResult, out string XML) {
            // Blocks until completion if needed, then splits the reply as the synchronous form
            // does.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetHistoricalServiceTableAsync(string XML, System.Guid QuoteID) {
            // Forwards with a null userState.
            this.GetHistoricalServiceTableAsync(XML, QuoteID, null);
        }
        
        /// <remarks/>
        public void GetHistoricalServiceTableAsync(string XML, System.Guid QuoteID, object userState) {
            if ((this.GetHistoricalServiceTableOperationCompleted == null)) {
                this.GetHistoricalServiceTableOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetHistoricalServiceTableOperationCompleted);
            }
            // Started with userState null through the short overload, several pending calls share
            // one identity in the completed event.
            this.InvokeAsync("GetHistoricalServiceTable", new object[] {
                        XML,
                        QuoteID}, this.GetHistoricalServiceTableOperationCompleted, userState);
        }
        
        private void OnGetHistoricalServiceTableOperationCompleted(object arg) {
            if ((this.GetHistoricalServiceTableCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The updated XML reaches the handler only through
                // GetHistoricalServiceTableCompletedEventArgs.
                this.GetHistoricalServiceTableCompleted(this, new GetHistoricalServiceTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineItemsForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLineItemsForQuote(ref string XML, System.Guid QuoteID, int UserContext) {
            // Three inputs, XML, QuoteID and UserContext, in that order. Only XML returns, so the
            // reply still has two entries.
            object[] results = this.Invoke("GetLineItemsForQuote", new object[] {
                        XML,
                        QuoteID,
                        UserContext});
            // UserContext is one-way; only XML is written back.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetLineItemsForQuote(string XML, System.Guid QuoteID, int UserContext, System.AsyncCallback callback, object asyncState) {
            // The callback should call EndGetLineItemsForQuote with the IAsyncResult it receives,
            // to collect the line items and the code.
            return this.BeginInvoke("GetLineItemsForQuote", new object[] {
                        XML,
                        QuoteID,
                        UserContext}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetLineItemsForQuote(System.IAsyncResult asyncResult, out string XML) {
            // Any fault from the call is rethrown here rather than in the callback.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLineItemsForQuoteAsync(string XML, System.Guid QuoteID, int UserContext) {
            // Forwards with a null userState.
            this.GetLineItemsForQuoteAsync(XML, QuoteID, UserContext, null);
        }
        
        /// <remarks/>
        public void GetLineItemsForQuoteAsync(string XML, System.Guid QuoteID, int UserContext, object userState) {
            if ((this.GetLineItemsForQuoteOperationCompleted == null)) {
                this.GetLineItemsForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLineItemsForQuoteOperationCompleted);
            }
            // The parameter order must match GetLineItemsForQuote, or QuoteID and UserContext
            // would be bound to the wrong elements.
            this.InvokeAsync("GetLineItemsForQuote", new object[] {
                        XML,
                        QuoteID,
                        UserContext}, this.GetLineItemsForQuoteOperationCompleted, userState);
        }
        
        private void OnGetLineItemsForQuoteOperationCompleted(object arg) {
            if ((this.GetLineItemsForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Check Error before using the results; a failed call still reaches this handler.
                this.GetLineItemsForQuoteCompleted(this, new GetLineItemsForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeDataSet", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeDataSet(ref string XML, int licenseID) {
            // Same shape as GetAppointmentCancellationReasons, XML plus licenseID, but under its
            // own operation name and action.
            object[] results = this.Invoke("GetTouchTimeDataSet", new object[] {
                        XML,
                        licenseID});
            // The caller's XML is replaced by the service's reply.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetTouchTimeDataSet(string XML, int licenseID, System.AsyncCallback callback, object asyncState) {
            // Sends the same two values as the synchronous call.
            return this.BeginInvoke("GetTouchTimeDataSet", new object[] {
                        XML,
                        licenseID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetTouchTimeDataSet(System.IAsyncResult asyncResult, out string XML) {
            // Waits, rethrows any error, then reads the code at 0 and the XML at 1.
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTouchTimeDataSetAsync(string XML, int licenseID) {
            // Forwards with a null userState.
            this.GetTouchTimeDataSetAsync(XML, licenseID, null);
        }
        
        /// <remarks/>
        public void GetTouchTimeDataSetAsync(string XML, int licenseID, object userState) {
            if ((this.GetTouchTimeDataSetOperationCompleted == null)) {
                this.GetTouchTimeDataSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeDataSetOperationCompleted);
            }
            // The XML reply is delivered only through GetTouchTimeDataSetCompletedEventArgs.
            this.InvokeAsync("GetTouchTimeDataSet", new object[] {
                        XML,
                        licenseID}, this.GetTouchTimeDataSetOperationCompleted, userState);
        }
        
        private void OnGetTouchTimeDataSetOperationCompleted(object arg) {
            if ((this.GetTouchTimeDataSetCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Runs on the context captured when the call started.
                this.GetTouchTimeDataSetCompleted(this, new GetTouchTimeDataSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/KeyExchange", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string KeyExchange(string param) {
            // This is the only call in this file marked with a SOAP header. Because the direction
            // is InOut, whatever ZALDETIASoapHeaderValue holds when the call starts is written into
            // the request. The header the service returns then replaces the field.
            object[] results = this.Invoke("KeyExchange", new object[] {
                        param});
            // KeyExchange has no ref parameter and returns its payload directly, so index 0 holds
            // a string rather than a ReturnCodes value. Header exchange does not use the results
            // array.
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginKeyExchange(string param, System.AsyncCallback callback, object asyncState) {
            // The Begin form uses the same attributes as KeyExchange, found through the operation
            // name, so the header field is serialized into this request as well.
            return this.BeginInvoke("KeyExchange", new object[] {
                        param}, callback, asyncState);
        }
        
        /// <remarks/>
        public string EndKeyExchange(System.IAsyncResult asyncResult) {
            // The returned header is applied while the reply is read here, so
            // ZALDETIASoapHeaderValue reflects the service's value only after EndKeyExchange
            // returns.
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void KeyExchangeAsync(string param) {
            // Forwards with a null userState.
            this.KeyExchangeAsync(param, null);
        }
        
        /// <remarks/>
        public void KeyExchangeAsync(string param, object userState) {
            if ((this.KeyExchangeOperationCompleted == null)) {
                this.KeyExchangeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnKeyExchangeOperationCompleted);
            }
            // This goes through the same header mapping as the synchronous KeyExchange, so a
            // pending KeyExchangeAsync call can still replace ZALDETIASoapHeaderValue after this
            // method returns.
            this.InvokeAsync("KeyExchange", new object[] {
                        param}, this.KeyExchangeOperationCompleted, userState);
        }
        
        private void OnKeyExchangeOperationCompleted(object arg) {
            // By the time this handler runs, the reply, including its header, has already been
            // processed.
            if ((this.KeyExchangeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.KeyExchangeCompleted(this, new KeyExchangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserAppVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string AuthenticateUserAppVersioned(string inputParamSerialized) {
            // Input and output are single serialized strings; any structure inside them is handled
            // by the caller and the service, not by this proxy.
            object[] results = this.Invoke("AuthenticateUserAppVersioned", new object[] {
                        inputParamSerialized});
            // A null reply value is passed through as null, because casting null to string does
            // not throw.
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginAuthenticateUserAppVersioned(string inputParamSerialized, System.AsyncCallback callback, object asyncState) {
            // Sends the serialized input unchanged; the result comes from
            // EndAuthenticateUserAppVersioned.
            return this.BeginInvoke("AuthenticateUserAppVersioned", new object[] {
                        inputParamSerialized}, callback, asyncState);
        }
        
        /// <remarks/>
        public string EndAuthenticateUserAppVersioned(System.IAsyncResult asyncResult) {
            // Rethrows any fault from the call before the string is read.
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void AuthenticateUserAppVersionedAsync(string inputParamSerialized) {
            // Forwards with a null userState.
            this.AuthenticateUserAppVersionedAsync(inputParamSerialized, null);
        }
        
        /// <remarks/>
        public void AuthenticateUserAppVersionedAsync(string inputParamSerialized, object userState) {
            if ((this.AuthenticateUserAppVersionedOperationCompleted == null)) {
                this.AuthenticateUserAppVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAuthenticateUserAppVersionedOperationCompleted);
            }
            // The result reaches the caller only through
            // AuthenticateUserAppVersionedCompletedEventArgs.
            this.InvokeAsync("AuthenticateUserAppVersioned", new object[] {
                        inputParamSerialized}, this.AuthenticateUserAppVersionedOperationCompleted, userState);
        }
        
        private void OnAuthenticateUserAppVersionedOperationCompleted(object arg) {
            if ((this.AuthenticateUserAppVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // If no handler is attached, the authentication result is discarded.
                this.AuthenticateUserAppVersionedCompleted(this, new AuthenticateUserAppVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserLastUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserLastUpdate(System.Guid userid, ref System.DateTime lastupdate) {
            // Here the round-tripped value is a DateTime rather than XML: lastupdate is sent, and
            // the service's value replaces it.
            object[] results = this.Invoke("GetUserLastUpdate", new object[] {
                        userid,
                        lastupdate});
            // Assigned only after Invoke returns normally; if the call throws, lastupdate keeps
            // the caller's value.
            lastupdate = ((System.DateTime)(results[1]));
            // The code at index 0 is returned after the write-back of index 1.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserLastUpdate(System.Guid userid, System.DateTime lastupdate, System.AsyncCallback callback, object asyncState) {
            // DateTime is a value type, so the array holds a copy. The caller's variable changes
            // only through the out parameter of EndGetUserLastUpdate.
            return this.BeginInvoke("GetUserLastUpdate", new object[] {
                        userid,
                        lastupdate}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserLastUpdate(System.IAsyncResult asyncResult, out System.DateTime lastupdate) {
            // Waits, rethrows any error, then unboxes the DateTime from index 1.
            object[] results = this.EndInvoke(asyncResult);
            lastupdate = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserLastUpdateAsync(System.Guid userid, System.DateTime lastupdate) {
            // Forwards with a null userState.
            this.GetUserLastUpdateAsync(userid, lastupdate, null);
        }
        
        /// <remarks/>
        public void GetUserLastUpdateAsync(System.Guid userid, System.DateTime lastupdate, object userState) {
            if ((this.GetUserLastUpdateOperationCompleted == null)) {
                this.GetUserLastUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserLastUpdateOperationCompleted);
            }
            // The lastupdate sent here is a copy; the updated value comes back only in
            // GetUserLastUpdateCompletedEventArgs.
            this.InvokeAsync("GetUserLastUpdate", new object[] {
                        userid,
                        lastupdate}, this.GetUserLastUpdateOperationCompleted, userState);
        }
        
        private void OnGetUserLastUpdateOperationCompleted(object arg) {
            if ((this.GetUserLastUpdateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Runs on the context captured when GetUserLastUpdateAsync was called.
                this.GetUserLastUpdateCompleted(this, new GetUserLastUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserEmail", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserEmail(System.Guid UserID, ref string Email) {
            // UserID comes first and Email second, unlike the operations that put XML first. The
            // array follows this method's own signature, not a shared layout.
            object[] results = this.Invoke("GetUserEmail", new object[] {
                        UserID,
                        Email});
            // Whatever string the caller passes in is sent as well, then replaced by the service's
            // value.
            Email = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserEmail(System.Guid UserID, string Email, System.AsyncCallback callback, object asyncState) {
            // Email is sent by value; its updated value comes back through EndGetUserEmail.
            return this.BeginInvoke("GetUserEmail", new object[] {
                        UserID,
                        Email}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserEmail(System.IAsyncResult asyncResult, out string Email) {
            // Rethrows any fault before Email or the code is read.
            object[] results = this.EndInvoke(asyncResult);
            Email = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserEmailAsync(System.Guid UserID, string Email) {
            // Forwards with a null userState.
            this.GetUserEmailAsync(UserID, Email, null);
        }
        
        /// <remarks/>
        public void GetUserEmailAsync(System.Guid UserID, string Email, object userState) {
            // Uses the same lazy caching of the completion callback as the other Async methods.
            if ((this.GetUserEmailOperationCompleted == null)) {
                this.GetUserEmailOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserEmailOperationCompleted);
            }
            // The updated Email reaches the caller only through the completion callback, never
            // through the Email argument.
            this.InvokeAsync("GetUserEmail", new object[] {
                        UserID,
                        Email}, this.GetUserEmailOperationCompleted, userState);
        }
    }
}
