/*
 * Wraps a remote SOAP web service covering user notifications, quote workflow data, workflow
 * unavailable dates, licenses, dealer callback questions and installation charges, and offers each
 * operation in three calling styles. The blocking methods pass their arguments to Invoke as an
 * object array and unpack the response array, where slot 0 holds the service's ReturnCodes status
 * and slot 1 holds the one value that comes back by ref or out. Begin and End methods split the
 * same call around an IAsyncResult, and End must be given the handle that its Begin returned. The
 * Async methods create one SendOrPostCallback per operation on first use, cache it in a field and
 * pass it to InvokeAsync. The matching private completion handler then raises the operation's
 * completed event with the raw results, error, cancelled flag and user state.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    using ZALDETIA.ApplicationConfiguration;
    using ZALDETIA.User;
    using ZALDETIA.RemoteDataAccess;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <summary>
        /// Finishes a GetNotificationsForUser call that was started through BeginInvoke. EndInvoke
        /// waits if the response has not arrived yet, and any transport error or SOAP fault from
        /// the call is thrown here rather than returned as a status.
        /// </summary>
        public ReturnCodes EndGetNotificationsForUser(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            // The response array puts the status first and the returned XML second, so both are
            // read by position. Swapping the indexes would try to cast a string to ReturnCodes and
            // throw InvalidCastException.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// This overload passes a null user state, so its completed event cannot be told apart from
        /// other calls that also passed null.
        /// </summary>
        public void GetNotificationsForUserAsync(System.Guid userID, bool manufacturer, string sXML) {
            this.GetNotificationsForUserAsync(userID, manufacturer, sXML, null);
        }

        public void GetNotificationsForUserAsync(System.Guid userID, bool manufacturer, string sXML, object userState) {
            // The callback delegate is built only on the first async call and kept in the field.
            // Every later GetNotificationsForUserAsync call reuses that one instance instead of
            // allocating a new one.
            if ((this.GetNotificationsForUserOperationCompleted == null)) {
                this.GetNotificationsForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetNotificationsForUserOperationCompleted);
            }
            // The operation name must match this proxy's blocking method of the same name, because
            // the protocol looks up the SOAP action, namespaces and parameter layout by that name.
            // The argument array must follow that method's parameter order: userID, manufacturer,
            // sXML.
            this.InvokeAsync("GetNotificationsForUser", new object[] {
                        userID,
                        manufacturer,
                        sXML}, this.GetNotificationsForUserOperationCompleted, userState);
        }

        /// <summary>
        /// InvokeAsync runs this once the call finishes. It is posted through the synchronization
        /// context that was current when the call started, so a handler runs in that context, for
        /// example the UI thread of a forms client.
        /// </summary>
        private void OnGetNotificationsForUserOperationCompleted(object arg) {
            // If no handler is attached, the result and any error are dropped without notice.
            // Attach to the completed event before starting the call.
            if ((this.GetNotificationsForUserCompleted != null)) {
                // InvokeAsync posts an InvokeCompletedEventArgs, so this cast matches. It carries
                // the full results array, the error if the call failed, the cancelled flag and the
                // caller's state object.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Passes this proxy as the sender and forwards the user state unchanged, so a
                // handler can match each event to the call that started it.
                this.GetNotificationsForUserCompleted(this, new GetNotificationsForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// The attribute fixes the SOAP action header and the request and response namespaces, and
        /// these must agree with the service description. Wrapped with Literal means the arguments
        /// travel as child elements of one element named after the operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteWFInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteWFInfo(System.Guid quoteID, ref string sXML) {
            // Blocks the calling thread until the response arrives. A SOAP fault surfaces as a
            // SoapException thrown here, not as a ReturnCodes value. The current sXML is sent to
            // the service as well as being read back.
            object[] results = this.Invoke("GetQuoteWFInfo", new object[] {
                        quoteID,
                        sXML});
            // The response lists the return value first, then each ref or out parameter in
            // declaration order. Here that is [ReturnCodes, sXML]; quoteID is not echoed because
            // it is passed by value.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The ref parameter of the blocking form becomes a plain input here. Its updated value
        /// arrives only through EndGetQuoteWFInfo.
        /// </summary>
        public System.IAsyncResult BeginGetQuoteWFInfo(System.Guid quoteID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetQuoteWFInfo", new object[] {
                        quoteID,
                        sXML}, callback, asyncState);
        }

        /// <summary>
        /// Call this once for each BeginGetQuoteWFInfo, with the handle that Begin returned. It
        /// blocks if the response is still pending and hands sXML back as out, since the caller's
        /// earlier copy is not used.
        /// </summary>
        public ReturnCodes EndGetQuoteWFInfo(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Null user state: calls made this way are told apart only by order of completion, not by
        /// the state in the event.
        /// </summary>
        public void GetQuoteWFInfoAsync(System.Guid quoteID, string sXML) {
            this.GetQuoteWFInfoAsync(quoteID, sXML, null);
        }
        
        /// <summary>
        /// Same lazily cached callback as the other Async methods. The null check is not locked, so
        /// two threads making the first call at once may each create a delegate, and only one ends
        /// up kept in the field.
        /// </summary>
        public void GetQuoteWFInfoAsync(System.Guid quoteID, string sXML, object userState) {
            if ((this.GetQuoteWFInfoOperationCompleted == null)) {
                this.GetQuoteWFInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteWFInfoOperationCompleted);
            }
            this.InvokeAsync("GetQuoteWFInfo", new object[] {
                        quoteID,
                        sXML}, this.GetQuoteWFInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetQuoteWFInfoCompleted only when a handler is attached. The results array still
        /// holds the status in slot 0 and the XML in slot 1.
        /// </summary>
        private void OnGetQuoteWFInfoOperationCompleted(object arg) {
            if ((this.GetQuoteWFInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteWFInfoCompleted(this, new GetQuoteWFInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Save operation whose response carries only the status. The service may take the XML, but
        /// it sends nothing back to the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveWorkflowUnavailableDates", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveWorkflowUnavailableDates(string sXML, int licenseID) {
            // The argument order here is sXML first, then licenseID, which is the reverse of
            // GetWorkflowUnavailableDates. The array must keep this order to match this method's
            // signature.
            object[] results = this.Invoke("SaveWorkflowUnavailableDates", new object[] {
                        sXML,
                        licenseID});
            // Only slot 0 is read, because no parameter is ref or out, so the response array holds
            // just the status.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Starts the save without blocking. The same two inputs are sent in the same order as the
        /// blocking form.
        /// </summary>
        public System.IAsyncResult BeginSaveWorkflowUnavailableDates(string sXML, int licenseID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SaveWorkflowUnavailableDates", new object[] {
                        sXML,
                        licenseID}, callback, asyncState);
        }

        /// <summary>
        /// Returns just the status. There is no out parameter because the blocking form has no ref
        /// argument to hand back.
        /// </summary>
        public ReturnCodes EndSaveWorkflowUnavailableDates(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }

        public void SaveWorkflowUnavailableDatesAsync(string sXML, int licenseID) {
            this.SaveWorkflowUnavailableDatesAsync(sXML, licenseID, null);
        }

        /// <summary>
        /// userState comes back unchanged in SaveWorkflowUnavailableDatesCompletedEventArgs, which
        /// lets a caller tell apart several concurrent saves.
        /// </summary>
        public void SaveWorkflowUnavailableDatesAsync(string sXML, int licenseID, object userState) {
            if ((this.SaveWorkflowUnavailableDatesOperationCompleted == null)) {
                this.SaveWorkflowUnavailableDatesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveWorkflowUnavailableDatesOperationCompleted);
            }
            this.InvokeAsync("SaveWorkflowUnavailableDates", new object[] {
                        sXML,
                        licenseID}, this.SaveWorkflowUnavailableDatesOperationCompleted, userState);
        }

        /// <summary>
        /// Completion handler for the save. Its results array holds only the status element.
        /// </summary>
        private void OnSaveWorkflowUnavailableDatesOperationCompleted(object arg) {
            if ((this.SaveWorkflowUnavailableDatesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveWorkflowUnavailableDatesCompleted(this, new SaveWorkflowUnavailableDatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Reads the unavailable dates for one license. licenseID goes by value, and sXML is ref,
        /// so it is both sent and replaced.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWorkflowUnavailableDates", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetWorkflowUnavailableDates(int licenseID, ref string sXML) {
            // Request layout is [licenseID, sXML]; reversing it would misbind the int and the
            // string against this method's parameters.
            object[] results = this.Invoke("GetWorkflowUnavailableDates", new object[] {
                        licenseID,
                        sXML});
            // The response layout is [ReturnCodes, sXML], so the XML sits in slot 1 even though it
            // is the second argument here rather than the first.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Starts the read without blocking. The XML is only an input here; the updated copy comes
        /// from EndGetWorkflowUnavailableDates.
        /// </summary>
        public System.IAsyncResult BeginGetWorkflowUnavailableDates(int licenseID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetWorkflowUnavailableDates", new object[] {
                        licenseID,
                        sXML}, callback, asyncState);
        }

        /// <summary>
        /// Waits for the read if it is still pending, then unpacks the status and the XML by
        /// position, as the blocking form does.
        /// </summary>
        public ReturnCodes EndGetWorkflowUnavailableDates(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        public void GetWorkflowUnavailableDatesAsync(int licenseID, string sXML) {
            this.GetWorkflowUnavailableDatesAsync(licenseID, sXML, null);
        }

        /// <summary>
        /// Lazily builds the cached callback, then starts the call. The completion handler receives
        /// the raw two-element results array.
        /// </summary>
        public void GetWorkflowUnavailableDatesAsync(int licenseID, string sXML, object userState) {
            if ((this.GetWorkflowUnavailableDatesOperationCompleted == null)) {
                this.GetWorkflowUnavailableDatesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetWorkflowUnavailableDatesOperationCompleted);
            }
            this.InvokeAsync("GetWorkflowUnavailableDates", new object[] {
                        licenseID,
                        sXML}, this.GetWorkflowUnavailableDatesOperationCompleted, userState);
        }

        /// <summary>
        /// Raises GetWorkflowUnavailableDatesCompleted only if it has handlers; otherwise the
        /// outcome is discarded.
        /// </summary>
        private void OnGetWorkflowUnavailableDatesOperationCompleted(object arg) {
            if ((this.GetWorkflowUnavailableDatesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetWorkflowUnavailableDatesCompleted(this, new GetWorkflowUnavailableDatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Takes three inputs but returns only one of them. userID and applicationName go by value
        /// and sXML is ref.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseIDsForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLicenseIDsForUser(System.Guid userID, string applicationName, ref string sXML) {
            // The request is [userID, applicationName, sXML] and the response is [ReturnCodes,
            // sXML]. The by-value arguments do not come back, which is why the XML is at index 1
            // and not 2.
            object[] results = this.Invoke("GetLicenseIDsForUser", new object[] {
                        userID,
                        applicationName,
                        sXML});
            // Replaces the caller's sXML with the service's XML. Whatever was passed in serves
            // only as the request value.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// All three values are plain inputs here. The returned XML is available only through
        /// EndGetLicenseIDsForUser.
        /// </summary>
        public System.IAsyncResult BeginGetLicenseIDsForUser(System.Guid userID, string applicationName, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLicenseIDsForUser", new object[] {
                        userID,
                        applicationName,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks the same [ReturnCodes, sXML] layout as the blocking call once the pending
        /// request completes.
        /// </summary>
        public ReturnCodes EndGetLicenseIDsForUser(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetLicenseIDsForUserAsync(System.Guid userID, string applicationName, string sXML) {
            this.GetLicenseIDsForUserAsync(userID, applicationName, sXML, null);
        }
        
        /// <summary>
        /// Shares the lazy-callback pattern. The argument array must keep userID, applicationName,
        /// sXML in that order.
        /// </summary>
        public void GetLicenseIDsForUserAsync(System.Guid userID, string applicationName, string sXML, object userState) {
            if ((this.GetLicenseIDsForUserOperationCompleted == null)) {
                this.GetLicenseIDsForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLicenseIDsForUserOperationCompleted);
            }
            this.InvokeAsync("GetLicenseIDsForUser", new object[] {
                        userID,
                        applicationName,
                        sXML}, this.GetLicenseIDsForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes the raw results, error, cancelled flag and user state on to
        /// GetLicenseIDsForUserCompleted handlers, if any are attached.
        /// </summary>
        private void OnGetLicenseIDsForUserOperationCompleted(object arg) {
            if ((this.GetLicenseIDsForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLicenseIDsForUserCompleted(this, new GetLicenseIDsForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Looks up a single license number for a client and application. licenseID is ref int, so
        /// the caller's value is sent and then overwritten.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseIDForClient", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLicenseIDForClient(System.Guid clientID, string applicationName, ref int licenseID) {
            // Request [clientID, applicationName, licenseID]; response [ReturnCodes, licenseID].
            object[] results = this.Invoke("GetLicenseIDForClient", new object[] {
                        clientID,
                        applicationName,
                        licenseID});
            // The cast unboxes slot 1 to int, so the caller's licenseID becomes the service's
            // value. If slot 1 held anything other than a boxed int, this line would throw
            // InvalidCastException.
            licenseID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// licenseID is a plain int input here. The looked-up number comes back only through
        /// EndGetLicenseIDForClient.
        /// </summary>
        public System.IAsyncResult BeginGetLicenseIDForClient(System.Guid clientID, string applicationName, int licenseID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLicenseIDForClient", new object[] {
                        clientID,
                        applicationName,
                        licenseID}, callback, asyncState);
        }
        
        /// <summary>
        /// licenseID is out, so the caller needs no starting value. It is unboxed from slot 1 after
        /// the status is available in slot 0.
        /// </summary>
        public ReturnCodes EndGetLicenseIDForClient(System.IAsyncResult asyncResult, out int licenseID) {
            object[] results = this.EndInvoke(asyncResult);
            licenseID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetLicenseIDForClientAsync(System.Guid clientID, string applicationName, int licenseID) {
            this.GetLicenseIDForClientAsync(clientID, applicationName, licenseID, null);
        }
        
        /// <summary>
        /// The argument array must match the blocking method's order: clientID, applicationName,
        /// licenseID.
        /// </summary>
        public void GetLicenseIDForClientAsync(System.Guid clientID, string applicationName, int licenseID, object userState) {
            if ((this.GetLicenseIDForClientOperationCompleted == null)) {
                this.GetLicenseIDForClientOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLicenseIDForClientOperationCompleted);
            }
            this.InvokeAsync("GetLicenseIDForClient", new object[] {
                        clientID,
                        applicationName,
                        licenseID}, this.GetLicenseIDForClientOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetLicenseIDForClientCompleted with the unconverted results array. Its slot 1
        /// holds the boxed int.
        /// </summary>
        private void OnGetLicenseIDForClientOperationCompleted(object arg) {
            if ((this.GetLicenseIDForClientCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLicenseIDForClientCompleted(this, new GetLicenseIDForClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Has a single argument that is both request and response, so sXML is sent as given and
        /// replaced by the service's reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicensedApplications", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLicensedApplications(ref string sXML) {
            // The request array has one element, and the response array has two because the status
            // is added in front.
            object[] results = this.Invoke("GetLicensedApplications", new object[] {
                        sXML});
            // Slot 1 is read even though there is only one parameter, because slot 0 always holds
            // the method's return value.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Only the XML input is sent. The replacement XML is read back by
        /// EndGetLicensedApplications.
        /// </summary>
        public System.IAsyncResult BeginGetLicensedApplications(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLicensedApplications", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks if needed, then returns the status and hands back the XML as out.
        /// </summary>
        public ReturnCodes EndGetLicensedApplications(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetLicensedApplicationsAsync(string sXML) {
            this.GetLicensedApplicationsAsync(sXML, null);
        }
        
        /// <summary>
        /// Caches the callback on first use, then queues the one-argument call with the caller's
        /// state.
        /// </summary>
        public void GetLicensedApplicationsAsync(string sXML, object userState) {
            if ((this.GetLicensedApplicationsOperationCompleted == null)) {
                this.GetLicensedApplicationsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLicensedApplicationsOperationCompleted);
            }
            this.InvokeAsync("GetLicensedApplications", new object[] {
                        sXML}, this.GetLicensedApplicationsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetLicensedApplicationsCompleted only if a handler is attached.
        /// </summary>
        private void OnGetLicensedApplicationsOperationCompleted(object arg) {
            if ((this.GetLicensedApplicationsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLicensedApplicationsCompleted(this, new GetLicensedApplicationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same single ref XML shape as GetLicensedApplications, but for the GetLicenses operation.
        /// The operation name string selects the SOAP action and metadata, so mixing up the two
        /// names would call the wrong service method.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenses", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLicenses(ref string sXML) {
            object[] results = this.Invoke("GetLicenses", new object[] {
                        sXML});
            // The response is [ReturnCodes, sXML], so the XML is read from slot 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The XML is passed by value here, and the result comes back through EndGetLicenses.
        /// </summary>
        public System.IAsyncResult BeginGetLicenses(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLicenses", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the status and XML by the same positions as the blocking form.
        /// </summary>
        public ReturnCodes EndGetLicenses(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetLicensesAsync(string sXML) {
            this.GetLicensesAsync(sXML, null);
        }
        
        /// <summary>
        /// Queues the call with the cached callback, which is created on the first call only.
        /// </summary>
        public void GetLicensesAsync(string sXML, object userState) {
            if ((this.GetLicensesOperationCompleted == null)) {
                this.GetLicensesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLicensesOperationCompleted);
            }
            this.InvokeAsync("GetLicenses", new object[] {
                        sXML}, this.GetLicensesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the raw results and any error to GetLicensesCompleted handlers.
        /// </summary>
        private void OnGetLicensesOperationCompleted(object arg) {
            if ((this.GetLicensesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLicensesCompleted(this, new GetLicensesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes a user id by value and a ref XML string, so the response is [ReturnCodes, sXML].
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsToLicenses", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsToLicenses(System.Guid userID, ref string sXML) {
            // Request order is userID then sXML, matching this method's parameter list.
            object[] results = this.Invoke("GetClientsToLicenses", new object[] {
                        userID,
                        sXML});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form: both values are inputs, and the XML result is collected by
        /// EndGetClientsToLicenses.
        /// </summary>
        public System.IAsyncResult BeginGetClientsToLicenses(System.Guid userID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientsToLicenses", new object[] {
                        userID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the response if needed, then unpacks the status from slot 0 and the XML from
        /// slot 1.
        /// </summary>
        public ReturnCodes EndGetClientsToLicenses(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetClientsToLicensesAsync(System.Guid userID, string sXML) {
            this.GetClientsToLicensesAsync(userID, sXML, null);
        }
        
        /// <summary>
        /// The callback is created lazily and reused. userState is returned in the completed event
        /// args.
        /// </summary>
        public void GetClientsToLicensesAsync(System.Guid userID, string sXML, object userState) {
            if ((this.GetClientsToLicensesOperationCompleted == null)) {
                this.GetClientsToLicensesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientsToLicensesOperationCompleted);
            }
            this.InvokeAsync("GetClientsToLicenses", new object[] {
                        userID,
                        sXML}, this.GetClientsToLicensesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetClientsToLicensesCompleted only when a handler is attached.
        /// </summary>
        private void OnGetClientsToLicensesOperationCompleted(object arg) {
            if ((this.GetClientsToLicensesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientsToLicensesCompleted(this, new GetClientsToLicensesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The ref bool sits between two by-value ints. The request is [DealerVendorID, bRequired,
        /// DealerCallBackQuestionFrequency] and the response is [ReturnCodes, bRequired], so the
        /// frequency is sent but never echoed.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DealerCallBackNeedsQuestion", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DealerCallBackNeedsQuestion(int DealerVendorID, ref bool bRequired, int DealerCallBackQuestionFrequency) {
            object[] results = this.Invoke("DealerCallBackNeedsQuestion", new object[] {
                        DealerVendorID,
                        bRequired,
                        DealerCallBackQuestionFrequency});
            // Unboxes slot 1 to bool and overwrites the caller's bRequired. The value passed in is
            // only the request value.
            bRequired = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// bRequired is a plain input here. The service's answer is read by
        /// EndDealerCallBackNeedsQuestion.
        /// </summary>
        public System.IAsyncResult BeginDealerCallBackNeedsQuestion(int DealerVendorID, bool bRequired, int DealerCallBackQuestionFrequency, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DealerCallBackNeedsQuestion", new object[] {
                        DealerVendorID,
                        bRequired,
                        DealerCallBackQuestionFrequency}, callback, asyncState);
        }
        
        /// <summary>
        /// bRequired is out, so callers of the Begin/End pair get the answer without needing a
        /// starting value.
        /// </summary>
        public ReturnCodes EndDealerCallBackNeedsQuestion(System.IAsyncResult asyncResult, out bool bRequired) {
            object[] results = this.EndInvoke(asyncResult);
            bRequired = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void DealerCallBackNeedsQuestionAsync(int DealerVendorID, bool bRequired, int DealerCallBackQuestionFrequency) {
            this.DealerCallBackNeedsQuestionAsync(DealerVendorID, bRequired, DealerCallBackQuestionFrequency, null);
        }
        
        /// <summary>
        /// The argument array must keep the vendor id, flag, frequency order of the blocking
        /// method.
        /// </summary>
        public void DealerCallBackNeedsQuestionAsync(int DealerVendorID, bool bRequired, int DealerCallBackQuestionFrequency, object userState) {
            if ((this.DealerCallBackNeedsQuestionOperationCompleted == null)) {
                this.DealerCallBackNeedsQuestionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDealerCallBackNeedsQuestionOperationCompleted);
            }
            this.InvokeAsync("DealerCallBackNeedsQuestion", new object[] {
                        DealerVendorID,
                        bRequired,
                        DealerCallBackQuestionFrequency}, this.DealerCallBackNeedsQuestionOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises DealerCallBackNeedsQuestionCompleted with the raw results, whose slot 1 is the
        /// boxed bool.
        /// </summary>
        private void OnDealerCallBackNeedsQuestionOperationCompleted(object arg) {
            if ((this.DealerCallBackNeedsQuestionCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DealerCallBackNeedsQuestionCompleted(this, new DealerCallBackNeedsQuestionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends a vendor id and a bool answer and gets back only the status; nothing is passed by
        /// ref.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DealerCallBackSaveResponse", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DealerCallBackSaveResponse(int DealerVendorID, bool Response) {
            object[] results = this.Invoke("DealerCallBackSaveResponse", new object[] {
                        DealerVendorID,
                        Response});
            // Only slot 0 exists to read, because no parameter is ref or out.
            return ((ReturnCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginDealerCallBackSaveResponse(int DealerVendorID, bool Response, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DealerCallBackSaveResponse", new object[] {
                        DealerVendorID,
                        Response}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns only the status of the save once the response has arrived.
        /// </summary>
        public ReturnCodes EndDealerCallBackSaveResponse(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void DealerCallBackSaveResponseAsync(int DealerVendorID, bool Response) {
            this.DealerCallBackSaveResponseAsync(DealerVendorID, Response, null);
        }
        
        /// <summary>
        /// Same lazy callback caching. The completed event args carry a one-element results array.
        /// </summary>
        public void DealerCallBackSaveResponseAsync(int DealerVendorID, bool Response, object userState) {
            if ((this.DealerCallBackSaveResponseOperationCompleted == null)) {
                this.DealerCallBackSaveResponseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDealerCallBackSaveResponseOperationCompleted);
            }
            this.InvokeAsync("DealerCallBackSaveResponse", new object[] {
                        DealerVendorID,
                        Response}, this.DealerCallBackSaveResponseOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises DealerCallBackSaveResponseCompleted only when a handler is attached.
        /// </summary>
        private void OnDealerCallBackSaveResponseOperationCompleted(object arg) {
            if ((this.DealerCallBackSaveResponseCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DealerCallBackSaveResponseCompleted(this, new DealerCallBackSaveResponseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Single ref XML argument: installChargesXml is sent as given and replaced by the
        /// service's reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstallationChargesAll", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetInstallationChargesAll(ref string installChargesXml) {
            object[] results = this.Invoke("GetInstallationChargesAll", new object[] {
                        installChargesXml});
            // The reply XML is at slot 1, after the status in slot 0.
            installChargesXml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The XML is only an input here, and the replacement comes from
        /// EndGetInstallationChargesAll.
        /// </summary>
        public System.IAsyncResult BeginGetInstallationChargesAll(string installChargesXml, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetInstallationChargesAll", new object[] {
                        installChargesXml}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks the same [ReturnCodes, installChargesXml] layout as the blocking form.
        /// </summary>
        public ReturnCodes EndGetInstallationChargesAll(System.IAsyncResult asyncResult, out string installChargesXml) {
            object[] results = this.EndInvoke(asyncResult);
            installChargesXml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetInstallationChargesAllAsync(string installChargesXml) {
            this.GetInstallationChargesAllAsync(installChargesXml, null);
        }
        
        /// <summary>
        /// Creates the callback once, then queues the call with the caller's state object.
        /// </summary>
        public void GetInstallationChargesAllAsync(string installChargesXml, object userState) {
            if ((this.GetInstallationChargesAllOperationCompleted == null)) {
                this.GetInstallationChargesAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetInstallationChargesAllOperationCompleted);
            }
            this.InvokeAsync("GetInstallationChargesAll", new object[] {
                        installChargesXml}, this.GetInstallationChargesAllOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards results, error and cancelled flag to GetInstallationChargesAllCompleted
        /// handlers, if any.
        /// </summary>
        private void OnGetInstallationChargesAllOperationCompleted(object arg) {
            if ((this.GetInstallationChargesAllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetInstallationChargesAllCompleted(this, new GetInstallationChargesAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Unlike the ref-XML operations, input and output are separate here. serializedOutput is
        /// out, so it is not part of the request.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstallationChargesAllVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetInstallationChargesAllVersioned(string serializedInput, out string serializedOutput) {
            // The request array has a single element, serializedInput. The response is
            // [ReturnCodes, serializedOutput].
            object[] results = this.Invoke("GetInstallationChargesAllVersioned", new object[] {
                        serializedInput});
            // serializedOutput is assigned from slot 1 before returning, so the out parameter is
            // always set on a normal return. If Invoke throws, the caller never sees it.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Sends only serializedInput. The serialized reply is returned by
        /// EndGetInstallationChargesAllVersioned.
        /// </summary>
        public System.IAsyncResult BeginGetInstallationChargesAllVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetInstallationChargesAllVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks if the call is still pending, then hands back the status and the serialized reply
        /// by position.
        /// </summary>
        public ReturnCodes EndGetInstallationChargesAllVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetInstallationChargesAllVersionedAsync(string serializedInput) {
            this.GetInstallationChargesAllVersionedAsync(serializedInput, null);
        }
        
        /// <summary>
        /// Same cached-callback pattern. The request array holds only the input string.
        /// </summary>
        public void GetInstallationChargesAllVersionedAsync(string serializedInput, object userState) {
            if ((this.GetInstallationChargesAllVersionedOperationCompleted == null)) {
                this.GetInstallationChargesAllVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetInstallationChargesAllVersionedOperationCompleted);
            }
            this.InvokeAsync("GetInstallationChargesAllVersioned", new object[] {
                        serializedInput}, this.GetInstallationChargesAllVersionedOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetInstallationChargesAllVersionedCompleted only if handlers are attached.
        /// </summary>
        private void OnGetInstallationChargesAllVersionedOperationCompleted(object arg) {
            if ((this.GetInstallationChargesAllVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetInstallationChargesAllVersionedCompleted(this, new GetInstallationChargesAllVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The ref XML comes first and loadCharges second. The bool is sent by value and is not
        /// returned.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstallationCategories", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetInstallationCategories(ref string sXML, bool loadCharges) {
            // Request order is [sXML, loadCharges], matching this method's parameters.
            object[] results = this.Invoke("GetInstallationCategories", new object[] {
                        sXML,
                        loadCharges});
            // The response is [ReturnCodes, sXML], so slot 1 is the XML even though loadCharges
            // was also sent.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Both values are inputs here, and the resulting XML is read through
        /// EndGetInstallationCategories.
        /// </summary>
        public System.IAsyncResult BeginGetInstallationCategories(string sXML, bool loadCharges, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetInstallationCategories", new object[] {
                        sXML,
                        loadCharges}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the status and replaces nothing the caller passed in; the XML is handed back as
        /// out.
        /// </summary>
        public ReturnCodes EndGetInstallationCategories(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetInstallationCategoriesAsync(string sXML, bool loadCharges) {
            this.GetInstallationCategoriesAsync(sXML, loadCharges, null);
        }
        
        /// <summary>
        /// The cached callback is reused. The argument order must stay sXML, then loadCharges.
        /// </summary>
        public void GetInstallationCategoriesAsync(string sXML, bool loadCharges, object userState) {
            if ((this.GetInstallationCategoriesOperationCompleted == null)) {
                this.GetInstallationCategoriesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetInstallationCategoriesOperationCompleted);
            }
            this.InvokeAsync("GetInstallationCategories", new object[] {
                        sXML,
                        loadCharges}, this.GetInstallationCategoriesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetInstallationCategoriesCompleted with the raw two-element results array.
        /// </summary>
        private void OnGetInstallationCategoriesOperationCompleted(object arg) {
            if ((this.GetInstallationCategoriesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetInstallationCategoriesCompleted(this, new GetInstallationCategoriesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Versioned form of the category lookup. One serialized input goes in, and a separate out
        /// string comes back, with no loadCharges flag.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstallationCategoriesVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetInstallationCategoriesVersioned(string serializedInput, out string serializedOutput) {
            // Only serializedInput is sent, because out parameters are not part of the request.
            object[] results = this.Invoke("GetInstallationCategoriesVersioned", new object[] {
                        serializedInput});
            // Slot 1 holds the serialized reply and is assigned to the out parameter. Slot 0 is
            // the status returned to the caller.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the versioned category lookup without blocking. The IAsyncResult it returns is
        /// the handle that EndInvoke needs to get the status and serialized output.
        /// </summary>
        public System.IAsyncResult BeginGetInstallationCategoriesVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetInstallationCategoriesVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
    }
}
