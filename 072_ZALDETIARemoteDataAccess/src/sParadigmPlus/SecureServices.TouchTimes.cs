/*
 * Gives the SecureServices SOAP client its blocking, Begin/End and event-based entry points for
 * held quote items, appointment completion and cancellation, centerpoint views and touch time
 * records. Every operation goes through the base SoapHttpClientProtocol. The blocking form calls
 * Invoke and unpacks the returned object array. The Begin/End pair splits that work across
 * BeginInvoke and EndInvoke. The Async form calls InvokeAsync with a lazily created
 * SendOrPostCallback whose handler raises the matching Completed event. In each unpacked array,
 * index 0 holds the ReturnCodes value and index 1 holds the single out or ref value, if there is
 * one. Calls tagged with the InOut SoapHeader share the instance's ZALDETIASoapHeaderValue member,
 * so one call's response header becomes the next call's request header.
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

        /// <summary>
        /// Runs when an InvokeAsync for the versioned installation charges operation finishes. The
        /// base class posts it through the AsyncOperation captured when the call started, so it
        /// runs on that caller's synchronization context rather than on the worker that received
        /// the response.
        /// </summary>
        private void OnGetLineItemInstallationChargesForQuoteVersionedOperationCompleted(object arg) {
            // When no handler is attached, the outcome is dropped without notice, including any
            // error the call produced.
            if ((this.GetLineItemInstallationChargesForQuoteVersionedCompleted != null)) {
                // The base class hands this callback an InvokeCompletedEventArgs. Its Results is
                // the same object array the blocking form would unpack, with the return code at
                // index 0.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error, Cancelled and UserState pass through unchanged, so a handler can match
                // this completion to the userState given when the call was started.
                this.GetLineItemInstallationChargesForQuoteVersionedCompleted(this, new GetLineItemInstallationChargesForQuoteVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// The InOut header sends the current value of the ZALDETIASoapHeaderValue member with the
        /// request. It then overwrites that member with the header the response carries, so later
        /// calls on this instance send whatever the service returned last.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSchedulableHeldItemsForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSchedulableHeldItemsForQuote(System.Guid gQuoteID, out string sXML) {
            // Invoke looks up this method's SOAP attributes by the name given and serializes the
            // array in order. Only gQuoteID goes into the request, because sXML is an out
            // parameter and has no slot among the inputs.
            object[] results = this.Invoke("GetSchedulableHeldItemsForQuote", new object[] {
                        gQuoteID});
            // results[1] is the out value from the response. A null string from the service stays
            // null here and needs no further handling by the cast.
            sXML = ((string)(results[1]));
            // Index 0 always holds the method's return value, which is unboxed to ReturnCodes. It
            // is read after the out value, but the order of these two reads does not matter.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Starts the same request without blocking and returns the handle that
        /// EndGetSchedulableHeldItemsForQuote needs. sXML has no parameter here because nothing is
        /// sent for it.
        /// </summary>
        public System.IAsyncResult BeginGetSchedulableHeldItemsForQuote(System.Guid gQuoteID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetSchedulableHeldItemsForQuote", new object[] {
                        gQuoteID}, callback, asyncState);
        }

        /// <summary>
        /// Blocks until the request started by BeginGetSchedulableHeldItemsForQuote finishes, then
        /// unpacks the results the same way as the blocking form. A SOAP fault or transport failure
        /// surfaces here as an exception, not in the Begin call.
        /// </summary>
        public ReturnCodes EndGetSchedulableHeldItemsForQuote(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState, so the Completed handler sees null in UserState and cannot tell
        /// this call apart from other stateless ones.
        /// </summary>
        public void GetSchedulableHeldItemsForQuoteAsync(System.Guid gQuoteID) {
            this.GetSchedulableHeldItemsForQuoteAsync(gQuoteID, null);
        }
        
        public void GetSchedulableHeldItemsForQuoteAsync(System.Guid gQuoteID, object userState) {
            // The callback delegate is built on first use and kept on the instance, so later async
            // calls reuse it instead of creating a new one each time.
            if ((this.GetSchedulableHeldItemsForQuoteOperationCompleted == null)) {
                this.GetSchedulableHeldItemsForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSchedulableHeldItemsForQuoteOperationCompleted);
            }
            // Failures that would throw in the blocking form reach the Completed event as Error
            // instead. The event args carry the raw results, from which sXML and the code are
            // read.
            this.InvokeAsync("GetSchedulableHeldItemsForQuote", new object[] {
                        gQuoteID}, this.GetSchedulableHeldItemsForQuoteOperationCompleted, userState);
        }
        
        /// <summary>
        /// The base class posts this through the captured context once the response or error is in.
        /// Without a subscriber to GetSchedulableHeldItemsForQuoteCompleted, the fetched XML is
        /// lost.
        /// </summary>
        private void OnGetSchedulableHeldItemsForQuoteOperationCompleted(object arg) {
            if ((this.GetSchedulableHeldItemsForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSchedulableHeldItemsForQuoteCompleted(this, new GetSchedulableHeldItemsForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Shares the InOut header with the method above. A header value returned by
        /// GetSchedulableHeldItemsForQuote on this instance is therefore sent with this update.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateSchedulableHeldItemsForQuote", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateSchedulableHeldItemsForQuote(string sXML) {
            // sXML is the only request element. The response has no out values, so only index 0 is
            // meaningful.
            object[] results = this.Invoke("UpdateSchedulableHeldItemsForQuote", new object[] {
                        sXML});
            // The ReturnCodes value is the only signal of how the update went, short of an
            // exception.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start of the update. Keep the returned handle for
        /// EndUpdateSchedulableHeldItemsForQuote, which also raises any failure.
        /// </summary>
        public System.IAsyncResult BeginUpdateSchedulableHeldItemsForQuote(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateSchedulableHeldItemsForQuote", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the update to finish and returns its code. A fault thrown by EndInvoke
        /// propagates to the caller unchanged.
        /// </summary>
        public ReturnCodes EndUpdateSchedulableHeldItemsForQuote(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shortcut for the overload below.
        /// </summary>
        public void UpdateSchedulableHeldItemsForQuoteAsync(string sXML) {
            this.UpdateSchedulableHeldItemsForQuoteAsync(sXML, null);
        }
        
        /// <summary>
        /// Event-based form. The outcome, including the ReturnCodes in Results[0], arrives through
        /// UpdateSchedulableHeldItemsForQuoteCompleted.
        /// </summary>
        public void UpdateSchedulableHeldItemsForQuoteAsync(string sXML, object userState) {
            if ((this.UpdateSchedulableHeldItemsForQuoteOperationCompleted == null)) {
                // Created once per instance and reused, in the same way as the other lazily built
                // callbacks in this class.
                this.UpdateSchedulableHeldItemsForQuoteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateSchedulableHeldItemsForQuoteOperationCompleted);
            }
            // The same single-element argument array as the blocking form, so both paths send an
            // identical request.
            this.InvokeAsync("UpdateSchedulableHeldItemsForQuote", new object[] {
                        sXML}, this.UpdateSchedulableHeldItemsForQuoteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the completed update to subscribers. With none attached, the result and any
        /// error are discarded.
        /// </summary>
        private void OnUpdateSchedulableHeldItemsForQuoteOperationCompleted(object arg) {
            if ((this.UpdateSchedulableHeldItemsForQuoteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateSchedulableHeldItemsForQuoteCompleted(this, new UpdateSchedulableHeldItemsForQuoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// InOut header again: the current ZALDETIASoapHeaderValue goes out with the appointment
        /// XML and is replaced by the response's header.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CompleteAppointment", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CompleteAppointment(string sXML, int UserContext) {
            // The array is serialized by position against this method's signature, so sXML must
            // come before UserContext. Swapping them here would put each value under the other's
            // element.
            object[] results = this.Invoke("CompleteAppointment", new object[] {
                        sXML,
                        UserContext});
            // The return code is the only result; the response has no out or ref values.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start. sXML and UserContext are sent in the same order as in the blocking
        /// form.
        /// </summary>
        public System.IAsyncResult BeginCompleteAppointment(string sXML, int UserContext, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CompleteAppointment", new object[] {
                        sXML,
                        UserContext}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends the call begun by BeginCompleteAppointment and returns its code. EndInvoke rethrows
        /// any failure from the exchange.
        /// </summary>
        public ReturnCodes EndCompleteAppointment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null userState.
        /// </summary>
        public void CompleteAppointmentAsync(string sXML, int UserContext) {
            this.CompleteAppointmentAsync(sXML, UserContext, null);
        }
        
        /// <summary>
        /// Event-based form. Its completion is reported through CompleteAppointmentCompleted on the
        /// captured context.
        /// </summary>
        public void CompleteAppointmentAsync(string sXML, int UserContext, object userState) {
            if ((this.CompleteAppointmentOperationCompleted == null)) {
                // Built on first use and kept for later calls.
                this.CompleteAppointmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCompleteAppointmentOperationCompleted);
            }
            // Same positional order as the blocking form: sXML first, then UserContext.
            this.InvokeAsync("CompleteAppointment", new object[] {
                        sXML,
                        UserContext}, this.CompleteAppointmentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises CompleteAppointmentCompleted only if a handler is attached; otherwise the outcome
        /// is dropped.
        /// </summary>
        private void OnCompleteAppointmentOperationCompleted(object arg) {
            if ((this.CompleteAppointmentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CompleteAppointmentCompleted(this, new CompleteAppointmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Carries the InOut header, so it sends whatever header the last header-bearing call on
        /// this instance received.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelAppointment", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CancelAppointment(string sXML, int UserContext) {
            // Same two-argument shape as CompleteAppointment, with sXML first and UserContext
            // second. Only the method name chosen on the service differs.
            object[] results = this.Invoke("CancelAppointment", new object[] {
                        sXML,
                        UserContext});
            // Reads the sole return code from index 0.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start. The handle must be passed to EndCancelAppointment to obtain the code
        /// or the exception.
        /// </summary>
        public System.IAsyncResult BeginCancelAppointment(string sXML, int UserContext, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CancelAppointment", new object[] {
                        sXML,
                        UserContext}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the cancellation completes. A fault surfaces here, not in
        /// BeginCancelAppointment.
        /// </summary>
        public ReturnCodes EndCancelAppointment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state convenience overload.
        /// </summary>
        public void CancelAppointmentAsync(string sXML, int UserContext) {
            this.CancelAppointmentAsync(sXML, UserContext, null);
        }
        
        /// <summary>
        /// Event-based form of the cancellation.
        /// </summary>
        public void CancelAppointmentAsync(string sXML, int UserContext, object userState) {
            if ((this.CancelAppointmentOperationCompleted == null)) {
                // One callback per instance, created lazily.
                this.CancelAppointmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCancelAppointmentOperationCompleted);
            }
            // Arguments are serialized in the declared order.
            this.InvokeAsync("CancelAppointment", new object[] {
                        sXML,
                        UserContext}, this.CancelAppointmentOperationCompleted, userState);
        }
        
        /// <summary>
        /// The event args wrap the raw results, so the code is at Results[0].
        /// </summary>
        private void OnCancelAppointmentOperationCompleted(object arg) {
            if ((this.CancelAppointmentCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CancelAppointmentCompleted(this, new CancelAppointmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// This call carries no SoapHeader attribute, unlike the scheduling calls above. The
        /// ZALDETIASoapHeaderValue member is neither sent nor updated by it, and the same holds for
        /// the other touch time calls below.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTime", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTime(int ID, ref string sXML) {
            // sXML is a ref parameter, so the caller's current string is sent along with ID and
            // then overwritten. For example, calling with ID 5 sends 5 and the current sXML, and
            // on return the variable holds the string from results[1].
            object[] results = this.Invoke("GetTouchTime", new object[] {
                        ID,
                        sXML});
            // Because this assignment always runs after a successful Invoke, the caller's original
            // sXML is lost even if the returned code reports a problem.
            sXML = ((string)(results[1]));
            // The return code is read after sXML has already been replaced.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The Begin form takes sXML by value because the caller's variable cannot be held across
        /// the asynchronous gap. The updated string only comes back through EndGetTouchTime's out
        /// parameter.
        /// </summary>
        public System.IAsyncResult BeginGetTouchTime(int ID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTime", new object[] {
                        ID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// The caller's original variable is not touched here. To get the ref behaviour of
        /// GetTouchTime, assign this out value back to it.
        /// </summary>
        public ReturnCodes EndGetTouchTime(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state overload. The returned XML is available only through GetTouchTimeCompleted.
        /// </summary>
        public void GetTouchTimeAsync(int ID, string sXML) {
            this.GetTouchTimeAsync(ID, sXML, null);
        }
        
        /// <summary>
        /// The initial sXML is sent, just as in the blocking form. The replacement string comes
        /// back in the event's Results[1].
        /// </summary>
        public void GetTouchTimeAsync(int ID, string sXML, object userState) {
            if ((this.GetTouchTimeOperationCompleted == null)) {
                // Lazily created and reused, like every other completion callback here.
                this.GetTouchTimeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeOperationCompleted);
            }
            // ID and sXML are sent in that order to match the method signature.
            this.InvokeAsync("GetTouchTime", new object[] {
                        ID,
                        sXML}, this.GetTouchTimeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetTouchTimeCompleted with the raw results, or drops them when nothing is
        /// subscribed.
        /// </summary>
        private void OnGetTouchTimeOperationCompleted(object arg) {
            if ((this.GetTouchTimeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeCompleted(this, new GetTouchTimeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No SoapHeader attribute, so ZALDETIASoapHeaderValue is neither sent nor updated.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTouchTimes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllTouchTimes(int licenseID, ref string sXML) {
            // licenseID and the caller's current sXML are both sent. The response's sXML replaces
            // the caller's, as in GetTouchTime.
            object[] results = this.Invoke("GetAllTouchTimes", new object[] {
                        licenseID,
                        sXML});
            // The string returned by the service overwrites the caller's ref argument.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// sXML is passed by value; the replaced string comes back only through
        /// EndGetAllTouchTimes.
        /// </summary>
        public System.IAsyncResult BeginGetAllTouchTimes(int licenseID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllTouchTimes", new object[] {
                        licenseID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks index 1 into the out string and index 0 into the code, matching the blocking
        /// form.
        /// </summary>
        public ReturnCodes EndGetAllTouchTimes(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null userState.
        /// </summary>
        public void GetAllTouchTimesAsync(int licenseID, string sXML) {
            this.GetAllTouchTimesAsync(licenseID, sXML, null);
        }
        
        /// <summary>
        /// Event-based form; completion arrives through GetAllTouchTimesCompleted.
        /// </summary>
        public void GetAllTouchTimesAsync(int licenseID, string sXML, object userState) {
            if ((this.GetAllTouchTimesOperationCompleted == null)) {
                // Built once per instance.
                this.GetAllTouchTimesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllTouchTimesOperationCompleted);
            }
            // licenseID first, sXML second, matching the declared parameters.
            this.InvokeAsync("GetAllTouchTimes", new object[] {
                        licenseID,
                        sXML}, this.GetAllTouchTimesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards results to subscribers of GetAllTouchTimesCompleted, if any.
        /// </summary>
        private void OnGetAllTouchTimesOperationCompleted(object arg) {
            if ((this.GetAllTouchTimesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllTouchTimesCompleted(this, new GetAllTouchTimesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Unlike the touch time calls around it, this one carries the InOut header. It both sends
        /// and refreshes ZALDETIASoapHeaderValue.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllCenterpointViews", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllCenterpointViews(out string sXML) {
            // The empty argument array means the body has no inputs, since sXML is out only. The
            // request still carries the header.
            object[] results = this.Invoke("GetAllCenterpointViews", new object[0]);
            // Index 1 holds the out string even though nothing was sent at index 0 of the inputs,
            // because the response array counts the return value first.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Only the callback and state are needed, because there is nothing to send.
        /// </summary>
        public System.IAsyncResult BeginGetAllCenterpointViews(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllCenterpointViews", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the call completes, then unpacks the string and code like the blocking
        /// form.
        /// </summary>
        public ReturnCodes EndGetAllCenterpointViews(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shortcut.
        /// </summary>
        public void GetAllCenterpointViewsAsync() {
            this.GetAllCenterpointViewsAsync(null);
        }
        
        /// <summary>
        /// Event-based form. The header update from the response still applies to the instance.
        /// </summary>
        public void GetAllCenterpointViewsAsync(object userState) {
            if ((this.GetAllCenterpointViewsOperationCompleted == null)) {
                this.GetAllCenterpointViewsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllCenterpointViewsOperationCompleted);
            }
            // Sends an empty input array with the lazily built callback.
            this.InvokeAsync("GetAllCenterpointViews", new object[0], this.GetAllCenterpointViewsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetAllCenterpointViewsCompleted when a handler exists.
        /// </summary>
        private void OnGetAllCenterpointViewsOperationCompleted(object arg) {
            if ((this.GetAllCenterpointViewsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllCenterpointViewsCompleted(this, new GetAllCenterpointViewsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute, so the shared header member is left unchanged.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTouchTime", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateTouchTime(ref int ID, int Time, int licenseID) {
            // ID is ref, so its value goes out with Time and licenseID. Sending ID 7, for
            // instance, leaves the caller's variable holding whatever int the response returns at
            // index 1.
            object[] results = this.Invoke("UpdateTouchTime", new object[] {
                        ID,
                        Time,
                        licenseID});
            // The unboxing cast expects results[1] to be a boxed int, so a missing value would
            // throw instead of defaulting to 0.
            ID = ((int)(results[1]));
            // The code is read after ID has been replaced.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// ID is passed by value here; the returned ID is available only from EndUpdateTouchTime.
        /// </summary>
        public System.IAsyncResult BeginUpdateTouchTime(int ID, int Time, int licenseID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateTouchTime", new object[] {
                        ID,
                        Time,
                        licenseID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the service's ID through the out parameter and the code as the return value.
        /// </summary>
        public ReturnCodes EndUpdateTouchTime(System.IAsyncResult asyncResult, out int ID) {
            object[] results = this.EndInvoke(asyncResult);
            ID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state overload.
        /// </summary>
        public void UpdateTouchTimeAsync(int ID, int Time, int licenseID) {
            this.UpdateTouchTimeAsync(ID, Time, licenseID, null);
        }
        
        /// <summary>
        /// Event-based form; the returned ID arrives in the event's Results[1].
        /// </summary>
        public void UpdateTouchTimeAsync(int ID, int Time, int licenseID, object userState) {
            if ((this.UpdateTouchTimeOperationCompleted == null)) {
                // Created on first use and reused.
                this.UpdateTouchTimeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateTouchTimeOperationCompleted);
            }
            // ID, Time and licenseID are sent in that order, matching the signature.
            this.InvokeAsync("UpdateTouchTime", new object[] {
                        ID,
                        Time,
                        licenseID}, this.UpdateTouchTimeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the completed update to UpdateTouchTimeCompleted, if subscribed.
        /// </summary>
        private void OnUpdateTouchTimeOperationCompleted(object arg) {
            if ((this.UpdateTouchTimeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateTouchTimeCompleted(this, new UpdateTouchTimeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute; the shared header member is untouched.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteTouchTime", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteTouchTime(int iContext, int ID) {
            // iContext comes before ID here, unlike GetTouchTime, where ID is first. Passing them
            // in the wrong order still compiles but sends each value under the other's element.
            object[] results = this.Invoke("DeleteTouchTime", new object[] {
                        iContext,
                        ID});
            // Only a return code comes back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start, with the same argument order as the blocking form.
        /// </summary>
        public System.IAsyncResult BeginDeleteTouchTime(int iContext, int ID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteTouchTime", new object[] {
                        iContext,
                        ID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the deletion's code, or rethrows the failure captured by the asynchronous call.
        /// </summary>
        public ReturnCodes EndDeleteTouchTime(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shortcut.
        /// </summary>
        public void DeleteTouchTimeAsync(int iContext, int ID) {
            this.DeleteTouchTimeAsync(iContext, ID, null);
        }
        
        /// <summary>
        /// Event-based form; the outcome arrives through DeleteTouchTimeCompleted.
        /// </summary>
        public void DeleteTouchTimeAsync(int iContext, int ID, object userState) {
            if ((this.DeleteTouchTimeOperationCompleted == null)) {
                // Lazily created callback, kept on the instance.
                this.DeleteTouchTimeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteTouchTimeOperationCompleted);
            }
            // iContext first, then ID.
            this.InvokeAsync("DeleteTouchTime", new object[] {
                        iContext,
                        ID}, this.DeleteTouchTimeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises DeleteTouchTimeCompleted when a handler is attached.
        /// </summary>
        private void OnDeleteTouchTimeOperationCompleted(object arg) {
            if ((this.DeleteTouchTimeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteTouchTimeCompleted(this, new DeleteTouchTimeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeData(int ID, int iContext, ref string sXML) {
            // The order here is ID, iContext, then sXML. The caller's sXML is sent as well,
            // because it is a ref parameter.
            object[] results = this.Invoke("GetTouchTimeData", new object[] {
                        ID,
                        iContext,
                        sXML});
            // The caller's sXML is replaced by the service's string.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// sXML is passed by value; the replacement comes back through EndGetTouchTimeData.
        /// </summary>
        public System.IAsyncResult BeginGetTouchTimeData(int ID, int iContext, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTimeData", new object[] {
                        ID,
                        iContext,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks the out string and the code, as the blocking form does.
        /// </summary>
        public ReturnCodes EndGetTouchTimeData(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state overload.
        /// </summary>
        public void GetTouchTimeDataAsync(int ID, int iContext, string sXML) {
            this.GetTouchTimeDataAsync(ID, iContext, sXML, null);
        }
        
        /// <summary>
        /// Event-based form; the returned XML appears in Results[1] of the event args.
        /// </summary>
        public void GetTouchTimeDataAsync(int ID, int iContext, string sXML, object userState) {
            if ((this.GetTouchTimeDataOperationCompleted == null)) {
                // Built once and reused.
                this.GetTouchTimeDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeDataOperationCompleted);
            }
            // ID, iContext, sXML, in the declared order.
            this.InvokeAsync("GetTouchTimeData", new object[] {
                        ID,
                        iContext,
                        sXML}, this.GetTouchTimeDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards results to GetTouchTimeDataCompleted subscribers, or drops them.
        /// </summary>
        private void OnGetTouchTimeDataOperationCompleted(object arg) {
            if ((this.GetTouchTimeDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeDataCompleted(this, new GetTouchTimeDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTouchTimeData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllTouchTimeData(int iContext, int licenseID, ref string sXML) {
            // iContext, licenseID, then the current sXML. sXML is replaced on return, as in
            // GetAllTouchTimes.
            object[] results = this.Invoke("GetAllTouchTimeData", new object[] {
                        iContext,
                        licenseID,
                        sXML});
            // Overwrites the caller's ref string with the service's value.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// sXML is passed by value; the result comes only through EndGetAllTouchTimeData.
        /// </summary>
        public System.IAsyncResult BeginGetAllTouchTimeData(int iContext, int licenseID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllTouchTimeData", new object[] {
                        iContext,
                        licenseID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Same unpacking as the blocking form.
        /// </summary>
        public ReturnCodes EndGetAllTouchTimeData(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shortcut.
        /// </summary>
        public void GetAllTouchTimeDataAsync(int iContext, int licenseID, string sXML) {
            this.GetAllTouchTimeDataAsync(iContext, licenseID, sXML, null);
        }
        
        /// <summary>
        /// Event-based form.
        /// </summary>
        public void GetAllTouchTimeDataAsync(int iContext, int licenseID, string sXML, object userState) {
            if ((this.GetAllTouchTimeDataOperationCompleted == null)) {
                // Lazily built callback.
                this.GetAllTouchTimeDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllTouchTimeDataOperationCompleted);
            }
            // Arguments are sent in the declared order.
            this.InvokeAsync("GetAllTouchTimeData", new object[] {
                        iContext,
                        licenseID,
                        sXML}, this.GetAllTouchTimeDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetAllTouchTimeDataCompleted if anything is subscribed.
        /// </summary>
        private void OnGetAllTouchTimeDataOperationCompleted(object arg) {
            if ((this.GetAllTouchTimeDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllTouchTimeDataCompleted(this, new GetAllTouchTimeDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute. Only ID is ref among the six parameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTouchTimeData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateTouchTimeData(int iContext, ref int ID, string Code, string Name, string Description, int licenseID) {
            // Six values are serialized in signature order, with ID second. Moving Code, Name and
            // Description around would send them under the wrong elements, because all three are
            // strings.
            object[] results = this.Invoke("UpdateTouchTimeData", new object[] {
                        iContext,
                        ID,
                        Code,
                        Name,
                        Description,
                        licenseID});
            // Although ID is the second input, the returned ID sits at index 1, because the
            // response array counts only the return value and the ref value.
            ID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// ID is passed by value; the returned ID comes back only through EndUpdateTouchTimeData.
        /// </summary>
        public System.IAsyncResult BeginUpdateTouchTimeData(int iContext, int ID, string Code, string Name, string Description, int licenseID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateTouchTimeData", new object[] {
                        iContext,
                        ID,
                        Code,
                        Name,
                        Description,
                        licenseID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the service's ID through the out parameter.
        /// </summary>
        public ReturnCodes EndUpdateTouchTimeData(System.IAsyncResult asyncResult, out int ID) {
            object[] results = this.EndInvoke(asyncResult);
            ID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state overload.
        /// </summary>
        public void UpdateTouchTimeDataAsync(int iContext, int ID, string Code, string Name, string Description, int licenseID) {
            this.UpdateTouchTimeDataAsync(iContext, ID, Code, Name, Description, licenseID, null);
        }
        
        /// <summary>
        /// Event-based form; the returned ID is in the event's Results[1].
        /// </summary>
        public void UpdateTouchTimeDataAsync(int iContext, int ID, string Code, string Name, string Description, int licenseID, object userState) {
            if ((this.UpdateTouchTimeDataOperationCompleted == null)) {
                // Created on first use.
                this.UpdateTouchTimeDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateTouchTimeDataOperationCompleted);
            }
            // Same six-value order as the blocking form.
            this.InvokeAsync("UpdateTouchTimeData", new object[] {
                        iContext,
                        ID,
                        Code,
                        Name,
                        Description,
                        licenseID}, this.UpdateTouchTimeDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises UpdateTouchTimeDataCompleted when a handler is attached.
        /// </summary>
        private void OnUpdateTouchTimeDataOperationCompleted(object arg) {
            if ((this.UpdateTouchTimeDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateTouchTimeDataCompleted(this, new UpdateTouchTimeDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute. inUse is ref, so the caller's current value is sent along with
        /// iContext and ID.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TouchTimeInUse", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes TouchTimeInUse(int iContext, int ID, ref bool inUse) {
            // The caller's inUse is sent as the third element and later replaced by the response's
            // value.
            object[] results = this.Invoke("TouchTimeInUse", new object[] {
                        iContext,
                        ID,
                        inUse});
            // The unboxing cast expects a boxed bool at index 1.
            inUse = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// inUse is passed by value; the answer comes back through EndTouchTimeInUse.
        /// </summary>
        public System.IAsyncResult BeginTouchTimeInUse(int iContext, int ID, bool inUse, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("TouchTimeInUse", new object[] {
                        iContext,
                        ID,
                        inUse}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the service's inUse through the out parameter and the code as the return value.
        /// </summary>
        public ReturnCodes EndTouchTimeInUse(System.IAsyncResult asyncResult, out bool inUse) {
            object[] results = this.EndInvoke(asyncResult);
            inUse = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state shortcut.
        /// </summary>
        public void TouchTimeInUseAsync(int iContext, int ID, bool inUse) {
            this.TouchTimeInUseAsync(iContext, ID, inUse, null);
        }
        
        /// <summary>
        /// Event-based form; the answer is in Results[1] of TouchTimeInUseCompleted's args.
        /// </summary>
        public void TouchTimeInUseAsync(int iContext, int ID, bool inUse, object userState) {
            if ((this.TouchTimeInUseOperationCompleted == null)) {
                // Lazily built callback.
                this.TouchTimeInUseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTouchTimeInUseOperationCompleted);
            }
            // iContext, ID, inUse, in that order.
            this.InvokeAsync("TouchTimeInUse", new object[] {
                        iContext,
                        ID,
                        inUse}, this.TouchTimeInUseOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the result to TouchTimeInUseCompleted subscribers, if any.
        /// </summary>
        private void OnTouchTimeInUseOperationCompleted(object arg) {
            if ((this.TouchTimeInUseCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TouchTimeInUseCompleted(this, new TouchTimeInUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No header attribute. inUse is ref, so its starting value goes out too.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TouchTimeDataInUse", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes TouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID, ref bool inUse) {
            // inUse is the fourth input but returns at index 1. For example, a call with IDs 3, 4
            // and 5 sends those three values followed by inUse, and reads the answer from
            // results[1].
            object[] results = this.Invoke("TouchTimeDataInUse", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        inUse});
            // Unboxes the returned bool into the caller's variable.
            inUse = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// inUse is passed by value; the answer arrives through EndTouchTimeDataInUse.
        /// </summary>
        public System.IAsyncResult BeginTouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID, bool inUse, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("TouchTimeDataInUse", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        inUse}, callback, asyncState);
        }
        
        /// <summary>
        /// Same unpacking as the blocking form: the bool at index 1, the code at index 0.
        /// </summary>
        public ReturnCodes EndTouchTimeDataInUse(System.IAsyncResult asyncResult, out bool inUse) {
            object[] results = this.EndInvoke(asyncResult);
            inUse = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-state overload.
        /// </summary>
        public void TouchTimeDataInUseAsync(int ComponentID, int ServiceID, int ProblemID, bool inUse) {
            this.TouchTimeDataInUseAsync(ComponentID, ServiceID, ProblemID, inUse, null);
        }
        
        /// <summary>
        /// Event-based form. The returned inUse appears in Results[1] of the completion args.
        /// </summary>
        public void TouchTimeDataInUseAsync(int ComponentID, int ServiceID, int ProblemID, bool inUse, object userState) {
            if ((this.TouchTimeDataInUseOperationCompleted == null)) {
                // The callback is created on first use and reused afterwards.
                this.TouchTimeDataInUseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTouchTimeDataInUseOperationCompleted);
            }
            // ComponentID, ServiceID, ProblemID, then inUse, matching the declared order.
            this.InvokeAsync("TouchTimeDataInUse", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        inUse}, this.TouchTimeDataInUseOperationCompleted, userState);
        }
    }
}
