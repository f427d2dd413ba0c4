/*
 * Acts as the client side of a SOAP service: it sends save and update requests for appointments,
 * cancellation reasons, resource groups, touch time, unavailable dates, users, line items, ship
 * dates and quote status, and requests installation charges. Each remote operation is exposed four
 * ways, all built on SoapHttpClientProtocol: a blocking call through Invoke, a Begin/End pair
 * through BeginInvoke and EndInvoke, and an event-based Async call through InvokeAsync. Each Async
 * call reports back through a private completion handler that raises the operation's Completed
 * event. The only state the operations share is per-operation: a SendOrPostCallback field created
 * on first use, and the Completed event that handler raises. An End method must be given the
 * IAsyncResult from its own Begin method, because it reads the reply in that operation's layout.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ResourceSchedulingClassLibrary;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    using System.Data;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <remarks/>
        private void OnLoadResourceGroupsOperationCompleted(object arg) {
            // This handler runs through the SendOrPostCallback given to InvokeAsync, so it is
            // marshalled to the synchronization context captured when the call started, such as a
            // UI thread. If nobody has subscribed to the event, the result is dropped silently,
            // and so is any error.
            if ((this.LoadResourceGroupsCompleted != null)) {
                // The base class passes its completion data as an untyped object; the cast
                // recovers the reply array, the error, the cancel flag and the caller's state.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // All four values are passed on unchanged, so a subscriber must check Error and
                // Cancelled itself before it reads the reply.
                this.LoadResourceGroupsCompleted(this, new LoadResourceGroupsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveAppointment", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveAppointment(string appointmentXML, ref string id, int UserContext) {
            // Invoke finds this method's SoapDocumentMethod settings by name and writes the three
            // arguments, in array order, as one wrapped literal request. It blocks until the reply
            // arrives, and a SOAP fault or transport failure is thrown as an exception instead of
            // being returned as a code.
            object[] results = this.Invoke("SaveAppointment", new object[] {
                        appointmentXML,
                        id,
                        UserContext});
            // The reply array holds the return value first, then each ref or out value in
            // declaration order. Index 1 is therefore the id the service sends back, and it always
            // overwrites the caller's variable, whatever id was passed in.
            id = ((string)(results[1]));
            // This line is reached only when Invoke returned normally, so the status code reports
            // the service's own outcome, not a transport failure.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveAppointment(string appointmentXML, string id, int UserContext, System.AsyncCallback callback, object asyncState) {
            // The id goes out by value because the returned id can only arrive later.
            // EndSaveAppointment, given this IAsyncResult, is the only way to read it.
            return this.BeginInvoke("SaveAppointment", new object[] {
                        appointmentXML,
                        id,
                        UserContext}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveAppointment(System.IAsyncResult asyncResult, out string id) {
            // EndInvoke blocks until the request started by the matching Begin call finishes, and
            // rethrows any fault or transport error raised during it.
            object[] results = this.EndInvoke(asyncResult);
            // The reply layout matches the blocking form: index 0 is the status and index 1 is the
            // id from the service.
            id = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveAppointmentAsync(string appointmentXML, string id, int UserContext) {
            // A null userState means completion handlers cannot tell apart several pending
            // SaveAppointment calls by their UserState.
            this.SaveAppointmentAsync(appointmentXML, id, UserContext, null);
        }
        
        /// <remarks/>
        public void SaveAppointmentAsync(string appointmentXML, string id, int UserContext, object userState) {
            // The delegate is built only once per proxy instance; every later Async call of this
            // operation reuses the same callback.
            if ((this.SaveAppointmentOperationCompleted == null)) {
                this.SaveAppointmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveAppointmentOperationCompleted);
            }
            // InvokeAsync returns at once. Because a string is passed by value, the id returned by
            // the service never reaches the caller's variable; it appears only in the event args
            // given to SaveAppointmentCompleted.
            this.InvokeAsync("SaveAppointment", new object[] {
                        appointmentXML,
                        id,
                        UserContext}, this.SaveAppointmentOperationCompleted, userState);
        }
        
        private void OnSaveAppointmentOperationCompleted(object arg) {
            // Reading the event and testing it for null here means an unsubscribed completion
            // costs nothing beyond the cast being skipped.
            if ((this.SaveAppointmentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The reply array still has the returned id at index 1, so the args type built
                // here has to expose both the status and the id.
                this.SaveAppointmentCompleted(this, new SaveAppointmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveAppointmentCancellationReasons", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveAppointmentCancellationReasons(System.Data.DataTable reasons) {
            // The DataTable goes out as the lone wrapped parameter. XmlSerializer writes it with
            // its schema, which needs a non-empty TableName; without one, serialization fails
            // before anything is sent.
            object[] results = this.Invoke("SaveAppointmentCancellationReasons", new object[] {
                        reasons});
            // The method has no ref or out parameters, so the reply array has a single entry: the
            // status code.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveAppointmentCancellationReasons(System.Data.DataTable reasons, System.AsyncCallback callback, object asyncState) {
            // The table is serialized when the request is built, so changing it after this call
            // returns should not alter what is sent. Only the IAsyncResult links this call to
            // EndSaveAppointmentCancellationReasons.
            return this.BeginInvoke("SaveAppointmentCancellationReasons", new object[] {
                        reasons}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveAppointmentCancellationReasons(System.IAsyncResult asyncResult) {
            // With nothing written back, End only waits for the reply, rethrows any failure and
            // unboxes the status.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveAppointmentCancellationReasonsAsync(System.Data.DataTable reasons) {
            // This form forwards to the overload below with no caller state.
            this.SaveAppointmentCancellationReasonsAsync(reasons, null);
        }
        
        /// <remarks/>
        public void SaveAppointmentCancellationReasonsAsync(System.Data.DataTable reasons, object userState) {
            // This delegate field is separate from the appointment one, so the two operations
            // never share a completion route.
            if ((this.SaveAppointmentCancellationReasonsOperationCompleted == null)) {
                this.SaveAppointmentCancellationReasonsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveAppointmentCancellationReasonsOperationCompleted);
            }
            // The delegate passed here decides which handler receives this call's result, so it
            // must match the operation name.
            this.InvokeAsync("SaveAppointmentCancellationReasons", new object[] {
                        reasons}, this.SaveAppointmentCancellationReasonsOperationCompleted, userState);
        }
        
        private void OnSaveAppointmentCancellationReasonsOperationCompleted(object arg) {
            // A missing subscriber means the status code and any error from this save are dropped.
            if ((this.SaveAppointmentCancellationReasonsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The reply array carries only the status, passed on at index 0 through the args
                // object.
                this.SaveAppointmentCancellationReasonsCompleted(this, new SaveAppointmentCancellationReasonsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveResourceGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveResourceGroup(string groupXML, int licenseID) {
            // groupXML is sent as plain string content, so its markup is escaped inside the
            // request element rather than embedded as child elements. licenseID follows as the
            // second wrapped element.
            object[] results = this.Invoke("SaveResourceGroup", new object[] {
                        groupXML,
                        licenseID});
            // The status code is the only reply; the group XML is not sent back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveResourceGroup(string groupXML, int licenseID, System.AsyncCallback callback, object asyncState) {
            // Arguments go in the same order as the blocking form, which the wrapped request
            // layout depends on.
            return this.BeginInvoke("SaveResourceGroup", new object[] {
                        groupXML,
                        licenseID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveResourceGroup(System.IAsyncResult asyncResult) {
            // EndInvoke must receive the handle from BeginSaveResourceGroup; a handle from another
            // operation would be read with the wrong reply layout.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveResourceGroupAsync(string groupXML, int licenseID) {
            // Callers that need to match completions to requests should use the overload that
            // takes userState.
            this.SaveResourceGroupAsync(groupXML, licenseID, null);
        }
        
        /// <remarks/>
        public void SaveResourceGroupAsync(string groupXML, int licenseID, object userState) {
            // This delegate is created lazily and kept for the life of the proxy, like the other
            // operations' callbacks.
            if ((this.SaveResourceGroupOperationCompleted == null)) {
                this.SaveResourceGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveResourceGroupOperationCompleted);
            }
            // The call is queued and returns at once; the status arrives only through
            // SaveResourceGroupCompleted.
            this.InvokeAsync("SaveResourceGroup", new object[] {
                        groupXML,
                        licenseID}, this.SaveResourceGroupOperationCompleted, userState);
        }
        
        private void OnSaveResourceGroupOperationCompleted(object arg) {
            // The handler only forwards the result: nothing else in the proxy records the outcome
            // of the call.
            if ((this.SaveResourceGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error, Cancelled and UserState are copied straight from the base class, so
                // cancellation is reported the same way for every operation.
                this.SaveResourceGroupCompleted(this, new SaveResourceGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveTouchTimeInfoForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveTouchTimeInfoForQuote(System.Data.DataTable oData) {
            // oData is serialized with its schema in the same way as the other table parameters,
            // and so it also needs a TableName.
            object[] results = this.Invoke("SaveTouchTimeInfoForQuote", new object[] {
                        oData});
            // Index 0 of the one-entry reply is the status code.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveTouchTimeInfoForQuote(System.Data.DataTable oData, System.AsyncCallback callback, object asyncState) {
            // State given as asyncState comes back on the IAsyncResult, and on the callback if one
            // is supplied.
            return this.BeginInvoke("SaveTouchTimeInfoForQuote", new object[] {
                        oData}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveTouchTimeInfoForQuote(System.IAsyncResult asyncResult) {
            // EndInvoke waits for completion and then either rethrows the call's failure or
            // returns the reply array.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveTouchTimeInfoForQuoteAsync(System.Data.DataTable oData) {
            // This form forwards with a null state object.
            this.SaveTouchTimeInfoForQuoteAsync(oData, null);
        }
        
        /// <remarks/>
        public void SaveTouchTimeInfoForQuoteAsync(System.Data.DataTable oData, object userState) {
            // The null test keeps a single delegate instance for this operation across repeated
            // calls.
            if ((this.SaveTouchTimeInfoForQuoteOperationCompleted == null)) {
                this.SaveTouchTimeInfoForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveTouchTimeInfoForQuoteOperationCompleted);
            }
            // The completion is posted to the context captured here, not to the thread where the
            // network reply arrives.
            this.InvokeAsync("SaveTouchTimeInfoForQuote", new object[] {
                        oData}, this.SaveTouchTimeInfoForQuoteOperationCompleted, userState);
        }
        
        private void OnSaveTouchTimeInfoForQuoteOperationCompleted(object arg) {
            // The event is tested before the args are built, so no args object is created when
            // nobody listens.
            if ((this.SaveTouchTimeInfoForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Subscribers receive the status through the args object, never as a return value.
                this.SaveTouchTimeInfoForQuoteCompleted(this, new SaveTouchTimeInfoForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUnavailableDatesForResourceGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUnavailableDatesForResourceGroup(int resourceGroupID, System.DateTime[] modifiedDateTimes) {
            // The int and the DateTime array go out as two wrapped elements. Each date is written
            // as an xsd:dateTime whose zone marker follows its Kind: Utc adds a Z, Local adds the
            // local offset and Unspecified adds none. Callers should therefore use a single Kind.
            object[] results = this.Invoke("SaveUnavailableDatesForResourceGroup", new object[] {
                        resourceGroupID,
                        modifiedDateTimes});
            // The dates are not echoed back; only the status code is returned.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveUnavailableDatesForResourceGroup(int resourceGroupID, System.DateTime[] modifiedDateTimes, System.AsyncCallback callback, object asyncState) {
            // The array is serialized when the request is built, so changing it after this call
            // returns should not affect what is sent.
            return this.BeginInvoke("SaveUnavailableDatesForResourceGroup", new object[] {
                        resourceGroupID,
                        modifiedDateTimes}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveUnavailableDatesForResourceGroup(System.IAsyncResult asyncResult) {
            // EndInvoke waits for the reply from the matching Begin call and rethrows any failure.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveUnavailableDatesForResourceGroupAsync(int resourceGroupID, System.DateTime[] modifiedDateTimes) {
            // This form forwards with no caller state, so concurrent calls look alike in the
            // handler.
            this.SaveUnavailableDatesForResourceGroupAsync(resourceGroupID, modifiedDateTimes, null);
        }
        
        /// <remarks/>
        public void SaveUnavailableDatesForResourceGroupAsync(int resourceGroupID, System.DateTime[] modifiedDateTimes, object userState) {
            // The callback is created on the first Async call of this operation and reused after
            // that.
            if ((this.SaveUnavailableDatesForResourceGroupOperationCompleted == null)) {
                this.SaveUnavailableDatesForResourceGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveUnavailableDatesForResourceGroupOperationCompleted);
            }
            // The same two-element argument order is kept, so the blocking, Begin and Async forms
            // all send identical requests.
            this.InvokeAsync("SaveUnavailableDatesForResourceGroup", new object[] {
                        resourceGroupID,
                        modifiedDateTimes}, this.SaveUnavailableDatesForResourceGroupOperationCompleted, userState);
        }
        
        private void OnSaveUnavailableDatesForResourceGroupOperationCompleted(object arg) {
            // Without a subscriber, the status of this update is lost.
            if ((this.SaveUnavailableDatesForResourceGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The status sits at index 0 of the forwarded reply array.
                this.SaveUnavailableDatesForResourceGroupCompleted(this, new SaveUnavailableDatesForResourceGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUnavailableDatesForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUnavailableDatesForUser(System.Guid userID, System.DateTime[] modifiedDateTimes) {
            // The Guid goes out in its standard string form, followed by the date array. The dates
            // obey the same Kind rules as the resource-group form.
            object[] results = this.Invoke("SaveUnavailableDatesForUser", new object[] {
                        userID,
                        modifiedDateTimes});
            // The reply holds only the status code.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveUnavailableDatesForUser(System.Guid userID, System.DateTime[] modifiedDateTimes, System.AsyncCallback callback, object asyncState) {
            // The arguments mirror the blocking form exactly.
            return this.BeginInvoke("SaveUnavailableDatesForUser", new object[] {
                        userID,
                        modifiedDateTimes}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveUnavailableDatesForUser(System.IAsyncResult asyncResult) {
            // The handle must come from BeginSaveUnavailableDatesForUser so the reply is read with
            // this operation's layout.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveUnavailableDatesForUserAsync(System.Guid userID, System.DateTime[] modifiedDateTimes) {
            // This form forwards to the stateful overload with null.
            this.SaveUnavailableDatesForUserAsync(userID, modifiedDateTimes, null);
        }
        
        /// <remarks/>
        public void SaveUnavailableDatesForUserAsync(System.Guid userID, System.DateTime[] modifiedDateTimes, object userState) {
            // Each operation keeps its own callback field, so this one never routes to the
            // resource-group handler.
            if ((this.SaveUnavailableDatesForUserOperationCompleted == null)) {
                this.SaveUnavailableDatesForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveUnavailableDatesForUserOperationCompleted);
            }
            // The call returns at once, and the outcome arrives through
            // SaveUnavailableDatesForUserCompleted.
            this.InvokeAsync("SaveUnavailableDatesForUser", new object[] {
                        userID,
                        modifiedDateTimes}, this.SaveUnavailableDatesForUserOperationCompleted, userState);
        }
        
        private void OnSaveUnavailableDatesForUserOperationCompleted(object arg) {
            // The null test is repeated on every completion because subscribers can be added or
            // removed between calls.
            if ((this.SaveUnavailableDatesForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The four completion values are passed on unchanged.
                this.SaveUnavailableDatesForUserCompleted(this, new SaveUnavailableDatesForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUserContactType", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUserContactType(System.Guid userID, ContactType type) {
            // The user id and the contact type are sent as two wrapped elements, in that order.
            object[] results = this.Invoke("SaveUserContactType", new object[] {
                        userID,
                        type});
            // Index 0 is the only reply value.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveUserContactType(System.Guid userID, ContactType type, System.AsyncCallback callback, object asyncState) {
            // The Begin form sends the same two arguments; only the way the result is delivered
            // differs.
            return this.BeginInvoke("SaveUserContactType", new object[] {
                        userID,
                        type}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveUserContactType(System.IAsyncResult asyncResult) {
            // EndInvoke rethrows any failure from the request, so a returned code always means the
            // service answered.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveUserContactTypeAsync(System.Guid userID, ContactType type) {
            // With null state, completions of overlapping calls cannot be told apart.
            this.SaveUserContactTypeAsync(userID, type, null);
        }
        
        /// <remarks/>
        public void SaveUserContactTypeAsync(System.Guid userID, ContactType type, object userState) {
            // The delegate is created lazily and kept for all later calls.
            if ((this.SaveUserContactTypeOperationCompleted == null)) {
                this.SaveUserContactTypeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveUserContactTypeOperationCompleted);
            }
            // The handler set above receives the result on the captured synchronization context.
            this.InvokeAsync("SaveUserContactType", new object[] {
                        userID,
                        type}, this.SaveUserContactTypeOperationCompleted, userState);
        }
        
        private void OnSaveUserContactTypeOperationCompleted(object arg) {
            // Without subscribers the result is discarded.
            if ((this.SaveUserContactTypeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The status reaches the subscriber only through this args object.
                this.SaveUserContactTypeCompleted(this, new SaveUserContactTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUsers", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUsers(System.Data.DataTable dtUsers) {
            // The whole user table is sent in one request, with its schema, so the table needs a
            // TableName to serialize.
            object[] results = this.Invoke("SaveUsers", new object[] {
                        dtUsers});
            // There is one status code for the entire table; the reply carries no per-row result.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveUsers(System.Data.DataTable dtUsers, System.AsyncCallback callback, object asyncState) {
            // The table is serialized when the request is built.
            return this.BeginInvoke("SaveUsers", new object[] {
                        dtUsers}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveUsers(System.IAsyncResult asyncResult) {
            // End waits for the reply, rethrows any failure and unboxes the status.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveUsersAsync(System.Data.DataTable dtUsers) {
            // This form forwards with no state object.
            this.SaveUsersAsync(dtUsers, null);
        }
        
        /// <remarks/>
        public void SaveUsersAsync(System.Data.DataTable dtUsers, object userState) {
            // The callback field is created once and shared by every SaveUsers Async call.
            if ((this.SaveUsersOperationCompleted == null)) {
                this.SaveUsersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveUsersOperationCompleted);
            }
            // The call returns immediately; the status comes back through SaveUsersCompleted.
            this.InvokeAsync("SaveUsers", new object[] {
                        dtUsers}, this.SaveUsersOperationCompleted, userState);
        }
        
        private void OnSaveUsersOperationCompleted(object arg) {
            // An unobserved completion loses the status and any error.
            if ((this.SaveUsersCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The args object wraps the one-entry reply array.
                this.SaveUsersCompleted(this, new SaveUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateLineItemDescriptions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateLineItemDescriptions(string lineItemsXML) {
            // The line-item XML travels as escaped string content in a single wrapped element.
            object[] results = this.Invoke("UpdateLineItemDescriptions", new object[] {
                        lineItemsXML});
            // The status code is the only reply; the descriptions are not sent back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUpdateLineItemDescriptions(string lineItemsXML, System.AsyncCallback callback, object asyncState) {
            // This form sends the same single argument as the blocking call.
            return this.BeginInvoke("UpdateLineItemDescriptions", new object[] {
                        lineItemsXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdateLineItemDescriptions(System.IAsyncResult asyncResult) {
            // EndInvoke must be given the handle from BeginUpdateLineItemDescriptions.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdateLineItemDescriptionsAsync(string lineItemsXML) {
            // This form forwards with null state.
            this.UpdateLineItemDescriptionsAsync(lineItemsXML, null);
        }
        
        /// <remarks/>
        public void UpdateLineItemDescriptionsAsync(string lineItemsXML, object userState) {
            // The delegate is created on the first Async call and reused after that.
            if ((this.UpdateLineItemDescriptionsOperationCompleted == null)) {
                this.UpdateLineItemDescriptionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateLineItemDescriptionsOperationCompleted);
            }
            // The completion is marshalled to the context captured at this call.
            this.InvokeAsync("UpdateLineItemDescriptions", new object[] {
                        lineItemsXML}, this.UpdateLineItemDescriptionsOperationCompleted, userState);
        }
        
        private void OnUpdateLineItemDescriptionsOperationCompleted(object arg) {
            // The event is tested once, and the args are built only when someone listens.
            if ((this.UpdateLineItemDescriptionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The status is at index 0 of the forwarded reply.
                this.UpdateLineItemDescriptionsCompleted(this, new UpdateLineItemDescriptionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdatePlannedShipDates", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdatePlannedShipDates(System.Guid QuoteID) {
            // Only the quote id is sent; which ship dates to use is left to the service.
            object[] results = this.Invoke("UpdatePlannedShipDates", new object[] {
                        QuoteID});
            // The reply holds only the status.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUpdatePlannedShipDates(System.Guid QuoteID, System.AsyncCallback callback, object asyncState) {
            // This form sends the same lone Guid as the blocking call.
            return this.BeginInvoke("UpdatePlannedShipDates", new object[] {
                        QuoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdatePlannedShipDates(System.IAsyncResult asyncResult) {
            // EndInvoke waits, rethrows any failure and returns the one-entry reply.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdatePlannedShipDatesAsync(System.Guid QuoteID) {
            // This form forwards with null state.
            this.UpdatePlannedShipDatesAsync(QuoteID, null);
        }
        
        /// <remarks/>
        public void UpdatePlannedShipDatesAsync(System.Guid QuoteID, object userState) {
            // This field belongs to the one-argument operation; the dated overload has its own
            // field and handler.
            if ((this.UpdatePlannedShipDatesOperationCompleted == null)) {
                this.UpdatePlannedShipDatesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdatePlannedShipDatesOperationCompleted);
            }
            // The operation name here selects the one-argument wire operation, not the dated one.
            this.InvokeAsync("UpdatePlannedShipDates", new object[] {
                        QuoteID}, this.UpdatePlannedShipDatesOperationCompleted, userState);
        }
        
        private void OnUpdatePlannedShipDatesOperationCompleted(object arg) {
            // Listeners of this event hear only the one-argument operation, never the dated
            // overload.
            if ((this.UpdatePlannedShipDatesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The status reaches the subscriber through these args.
                this.UpdatePlannedShipDatesCompleted(this, new UpdatePlannedShipDatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdatePlannedShipDatesWithDate", RequestElementName="UpdatePlannedShipDatesWithDate", RequestNamespace="http://tempuri.org/", ResponseElementName="UpdatePlannedShipDatesWithDateResponse", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.WebMethodAttribute(MessageName="UpdatePlannedShipDates1")]
        [return: System.Xml.Serialization.XmlElementAttribute("UpdatePlannedShipDatesWithDateResult")]
        public ReturnCodes UpdatePlannedShipDates(System.Guid QuoteID, System.DateTime Date) {
            // The overload shares its C# name with the one-argument form, so Invoke finds it by
            // the message name UpdatePlannedShipDates1. The SOAP attribute sends that as the
            // UpdatePlannedShipDatesWithDate request element and reads the
            // UpdatePlannedShipDatesWithDateResult element back. Passing the plain name here would
            // call the other operation.
            object[] results = this.Invoke("UpdatePlannedShipDates1", new object[] {
                        QuoteID,
                        Date});
            // The status is at index 0, as in the other forms.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUpdatePlannedShipDates1(System.Guid QuoteID, System.DateTime Date, System.AsyncCallback callback, object asyncState) {
            // The Begin, End and Async members use the suffixed name because they have no
            // overloads. The same message name must be used here so the dated request element is
            // sent.
            return this.BeginInvoke("UpdatePlannedShipDates1", new object[] {
                        QuoteID,
                        Date}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdatePlannedShipDates1(System.IAsyncResult asyncResult) {
            // The handle must come from BeginUpdatePlannedShipDates1, or the reply would be read
            // with the wrong layout.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdatePlannedShipDates1Async(System.Guid QuoteID, System.DateTime Date) {
            // This form forwards with null state.
            this.UpdatePlannedShipDates1Async(QuoteID, Date, null);
        }
        
        /// <remarks/>
        public void UpdatePlannedShipDates1Async(System.Guid QuoteID, System.DateTime Date, object userState) {
            // This callback field is separate from the one-argument operation's field.
            if ((this.UpdatePlannedShipDates1OperationCompleted == null)) {
                this.UpdatePlannedShipDates1OperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdatePlannedShipDates1OperationCompleted);
            }
            // The suffixed name routes the request to the dated wire operation, with the Guid and
            // the date in that order.
            this.InvokeAsync("UpdatePlannedShipDates1", new object[] {
                        QuoteID,
                        Date}, this.UpdatePlannedShipDates1OperationCompleted, userState);
        }
        
        private void OnUpdatePlannedShipDates1OperationCompleted(object arg) {
            // This event fires only for the dated overload's Async calls.
            if ((this.UpdatePlannedShipDates1Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The status is passed on at index 0 of the reply.
                this.UpdatePlannedShipDates1Completed(this, new UpdatePlannedShipDates1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateQuoteToScheduledStatus", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateQuoteToScheduledStatus(string sQuoteInfoXML) {
            // The quote information is sent as escaped string content in a single element.
            object[] results = this.Invoke("UpdateQuoteToScheduledStatus", new object[] {
                        sQuoteInfoXML});
            // The reply holds only the status code.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginUpdateQuoteToScheduledStatus(string sQuoteInfoXML, System.AsyncCallback callback, object asyncState) {
            // This form sends the same single string as the blocking call.
            return this.BeginInvoke("UpdateQuoteToScheduledStatus", new object[] {
                        sQuoteInfoXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndUpdateQuoteToScheduledStatus(System.IAsyncResult asyncResult) {
            // EndInvoke waits for the matching call and rethrows its failure.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void UpdateQuoteToScheduledStatusAsync(string sQuoteInfoXML) {
            // This form forwards with null state.
            this.UpdateQuoteToScheduledStatusAsync(sQuoteInfoXML, null);
        }
        
        /// <remarks/>
        public void UpdateQuoteToScheduledStatusAsync(string sQuoteInfoXML, object userState) {
            // The callback is created once and reused by every later Async call.
            if ((this.UpdateQuoteToScheduledStatusOperationCompleted == null)) {
                this.UpdateQuoteToScheduledStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateQuoteToScheduledStatusOperationCompleted);
            }
            // The call returns at once; the status arrives through
            // UpdateQuoteToScheduledStatusCompleted.
            this.InvokeAsync("UpdateQuoteToScheduledStatus", new object[] {
                        sQuoteInfoXML}, this.UpdateQuoteToScheduledStatusOperationCompleted, userState);
        }
        
        private void OnUpdateQuoteToScheduledStatusOperationCompleted(object arg) {
            // Without subscribers the outcome is lost.
            if ((this.UpdateQuoteToScheduledStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The four completion values are passed on unchanged.
                this.UpdateQuoteToScheduledStatusCompleted(this, new UpdateQuoteToScheduledStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineItemInstallationChargesForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLineItemInstallationChargesForQuote(ref string XML, System.Guid QuoteID) {
            // XML is a ref parameter, so its current value is sent as the first element, before
            // the quote id.
            object[] results = this.Invoke("GetLineItemInstallationChargesForQuote", new object[] {
                        XML,
                        QuoteID});
            // Index 1 holds the XML the service returns, and it replaces whatever the caller
            // passed in.
            XML = ((string)(results[1]));
            // The status code stays at index 0, ahead of the returned XML.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetLineItemInstallationChargesForQuote(string XML, System.Guid QuoteID, System.AsyncCallback callback, object asyncState) {
            // The XML goes by value here; the returned XML is available only from
            // EndGetLineItemInstallationChargesForQuote.
            return this.BeginInvoke("GetLineItemInstallationChargesForQuote", new object[] {
                        XML,
                        QuoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetLineItemInstallationChargesForQuote(System.IAsyncResult asyncResult, out string XML) {
            // EndInvoke waits for the call started by BeginGetLineItemInstallationChargesForQuote
            // and rethrows any failure.
            object[] results = this.EndInvoke(asyncResult);
            // The out value comes from index 1, the same layout as the blocking form.
            XML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLineItemInstallationChargesForQuoteAsync(string XML, System.Guid QuoteID) {
            // This form forwards with null state.
            this.GetLineItemInstallationChargesForQuoteAsync(XML, QuoteID, null);
        }
        
        /// <remarks/>
        public void GetLineItemInstallationChargesForQuoteAsync(string XML, System.Guid QuoteID, object userState) {
            // The delegate is created on first use and then reused.
            if ((this.GetLineItemInstallationChargesForQuoteOperationCompleted == null)) {
                this.GetLineItemInstallationChargesForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLineItemInstallationChargesForQuoteOperationCompleted);
            }
            // Because strings are passed by value, the returned XML appears only in the completion
            // args, never in the caller's variable.
            this.InvokeAsync("GetLineItemInstallationChargesForQuote", new object[] {
                        XML,
                        QuoteID}, this.GetLineItemInstallationChargesForQuoteOperationCompleted, userState);
        }
        
        private void OnGetLineItemInstallationChargesForQuoteOperationCompleted(object arg) {
            // The reply array still carries the XML at index 1, so the args type gives subscribers
            // both the status and the XML.
            if ((this.GetLineItemInstallationChargesForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The values are copied unchanged from the base class's completion data.
                this.GetLineItemInstallationChargesForQuoteCompleted(this, new GetLineItemInstallationChargesForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineItemInstallationChargesForQuoteVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLineItemInstallationChargesForQuoteVersioned(string serializedInput, out string serializedOutput) {
            // serializedOutput is an out parameter, so it is left out of the request; only
            // serializedInput is sent.
            object[] results = this.Invoke("GetLineItemInstallationChargesForQuoteVersioned", new object[] {
                        serializedInput});
            // Index 1 holds the out value, and it is assigned before returning, as C# requires of
            // every out parameter.
            serializedOutput = ((string)(results[1]));
            // The status code is at index 0.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetLineItemInstallationChargesForQuoteVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Only the input string is sent; the output is read back in the End call.
            return this.BeginInvoke("GetLineItemInstallationChargesForQuoteVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetLineItemInstallationChargesForQuoteVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // EndInvoke must receive the handle from
            // BeginGetLineItemInstallationChargesForQuoteVersioned so that index 1 holds the
            // serialized output.
            object[] results = this.EndInvoke(asyncResult);
            // This assignment fills the out parameter from the reply, as in the blocking form.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLineItemInstallationChargesForQuoteVersionedAsync(string serializedInput) {
            // This form forwards with null state.
            this.GetLineItemInstallationChargesForQuoteVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetLineItemInstallationChargesForQuoteVersionedAsync(string serializedInput, object userState) {
            // The delegate is created on first use and reused for every later call of this
            // operation.
            if ((this.GetLineItemInstallationChargesForQuoteVersionedOperationCompleted == null)) {
                this.GetLineItemInstallationChargesForQuoteVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLineItemInstallationChargesForQuoteVersionedOperationCompleted);
            }
            // The call returns immediately. Its status and serialized output are handed to the
            // completion callback stored above on the synchronization context captured here.
            this.InvokeAsync("GetLineItemInstallationChargesForQuoteVersioned", new object[] {
                        serializedInput}, this.GetLineItemInstallationChargesForQuoteVersionedOperationCompleted, userState);
        }
    }
}
