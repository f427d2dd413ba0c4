/*
 * Client-side SOAP calls for touch-time relationships and pricing, template lookups, local-sync
 * data, a connection ticket and login synchronization categories, all sent through the
 * SoapHttpClientProtocol base. Most operations come in three forms: a blocking call through
 * Invoke, a Begin/End pair for the IAsyncResult pattern, and event-based Async overloads that post
 * completion to a private On...OperationCompleted handler, which raises a public ...Completed
 * event. Every form finds the wire contract through the operation name string, so the attributes
 * on the synchronous method also govern its Begin and Async forms. Each reply comes back as an
 * object array with the ReturnCodes value first, then any ref or out values in declared order.
 * Operations marked with the header attribute read and rewrite the instance member
 * ZALDETIASoapHeaderValue on every call, so that member is state shared by all of them.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Xml.Serialization;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Runs when an event-based TouchTimeDataInUse call finishes, receiving the
        /// InvokeCompletedEventArgs that the base class passes to the SendOrPostCallback. If
        /// nothing has subscribed, the outcome is dropped without a trace, and so is any Error. A
        /// caller using the Async form must therefore attach its handler before the call can
        /// complete.
        /// </summary>
        private void OnTouchTimeDataInUseOperationCompleted(object arg) {
            if ((this.TouchTimeDataInUseCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event is raised through the SynchronizationContext captured when the call
                // started. When the call was started on a UI thread, the handler therefore runs on
                // that thread. Results, Error, Cancelled and UserState are passed on unchanged in
                // the typed args.
                this.TouchTimeDataInUseCompleted(this, new TouchTimeDataInUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Wrapped literal style makes each parameter name the XML element name on the wire, so
        /// renaming a parameter breaks the match with the server. The touch-time operations carry
        /// no SoapHeaderAttribute, so they never send or receive ZALDETIASoapHeaderValue.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeRelationships", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, ref string sXML) {
            // Invoke looks up the wrapped message by this name and serializes the array by
            // position against this method's parameter list, so the array order must follow the
            // signature. Because sXML is ref, the caller's current string also goes out as a
            // request element. Given IDs 3, 7, 0 and 12, all five elements are sent, and the reply
            // then replaces sXML.
            object[] results = this.Invoke("GetTouchTimeRelationships", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID,
                        sXML});
            // results[0] holds the operation's return value and results[1] holds the first ref or
            // out value, so the reply string overwrites whatever the caller passed in. If the
            // server returns a fault, Invoke throws before this line runs, and sXML keeps the
            // caller's value.
            sXML = ((string)(results[1]));
            // The return code is unboxed here. A failure that the server reports through this code
            // raises no exception, so callers have to test the value themselves.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the same exchange without blocking. sXML is passed by value because the updated
        /// string can only be read from EndGetTouchTimeRelationships.
        /// </summary>
        public System.IAsyncResult BeginGetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTimeRelationships", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Must receive the IAsyncResult returned by BeginGetTouchTimeRelationships. EndInvoke
        /// blocks until the reply arrives and rethrows any transport or SOAP fault here, so the out
        /// string is assigned only when the exchange succeeded.
        /// </summary>
        public ReturnCodes EndGetTouchTimeRelationships(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState. The completed event's UserState is then null, and this call
        /// cannot be told apart from other calls started the same way.
        /// </summary>
        public void GetTouchTimeRelationshipsAsync(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, string sXML) {
            this.GetTouchTimeRelationshipsAsync(ComponentID, ServiceID, ProblemID, TouchTimeID, sXML, null);
        }
        
        /// <summary>
        /// The callback delegate is created on first use and kept in a field, so later calls reuse
        /// it. userState is handed back in the completed event and is also the value CancelAsync
        /// takes to cancel this call.
        /// </summary>
        public void GetTouchTimeRelationshipsAsync(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, string sXML, object userState) {
            if ((this.GetTouchTimeRelationshipsOperationCompleted == null)) {
                this.GetTouchTimeRelationshipsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeRelationshipsOperationCompleted);
            }
            // This method returns nothing. The updated sXML arrives only in the
            // GetTouchTimeRelationshipsCompletedEventArgs, which is built from invokeArgs.Results.
            this.InvokeAsync("GetTouchTimeRelationships", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID,
                        sXML}, this.GetTouchTimeRelationshipsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the two-element Results array (return code, then the returned sXML) in typed args.
        /// Like the other handlers, it does nothing when no subscriber is attached.
        /// </summary>
        private void OnGetTouchTimeRelationshipsOperationCompleted(object arg) {
            if ((this.GetTouchTimeRelationshipsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeRelationshipsCompleted(this, new GetTouchTimeRelationshipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The operation has no ref or out parameters, so the response array holds only the return
        /// code at index 0 and nothing is written back into the caller's variables.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTouchTimeRelationship", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID) {
            // The four IDs are sent exactly as given. Nothing here checks them for zero, negative
            // or out-of-range values before they reach the server.
            object[] results = this.Invoke("UpdateTouchTimeRelationship", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID});
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Uses the UpdateTouchTimeRelationship entry by name, so the SOAP action and namespaces
        /// come from the attribute on the synchronous method even though this method has none.
        /// </summary>
        public System.IAsyncResult BeginUpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateTouchTimeRelationship", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke rethrows any fault raised during the exchange started by
        /// BeginUpdateTouchTimeRelationship. The return code is the only result.
        /// </summary>
        public ReturnCodes EndUpdateTouchTimeRelationship(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void UpdateTouchTimeRelationshipAsync(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID) {
            this.UpdateTouchTimeRelationshipAsync(ComponentID, ServiceID, ProblemID, TouchTimeID, null);
        }
        
        /// <summary>
        /// The delegate is created lazily and then cached, so repeated calls do not allocate a new
        /// callback. The optional userState comes back in
        /// UpdateTouchTimeRelationshipCompletedEventArgs.
        /// </summary>
        public void UpdateTouchTimeRelationshipAsync(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, object userState) {
            if ((this.UpdateTouchTimeRelationshipOperationCompleted == null)) {
                this.UpdateTouchTimeRelationshipOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateTouchTimeRelationshipOperationCompleted);
            }
            this.InvokeAsync("UpdateTouchTimeRelationship", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID}, this.UpdateTouchTimeRelationshipOperationCompleted, userState);
        }
        
        private void OnUpdateTouchTimeRelationshipOperationCompleted(object arg) {
            if ((this.UpdateTouchTimeRelationshipCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateTouchTimeRelationshipCompleted(this, new UpdateTouchTimeRelationshipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes the same four-ID key as UpdateTouchTimeRelationship but uses its own SOAP action.
        /// Because the signatures match, swapping the two name strings would compile and quietly
        /// call the other operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteTouchTimeRelationships", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID) {
            // The name string must match this method's name exactly, because the framework reads
            // the action and message layout from the method registered under that name.
            object[] results = this.Invoke("DeleteTouchTimeRelationships", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID});
            return ((ReturnCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginDeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteTouchTimeRelationships", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the delete reply arrives, rethrows any fault, and returns only the code.
        /// </summary>
        public ReturnCodes EndDeleteTouchTimeRelationships(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void DeleteTouchTimeRelationshipsAsync(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID) {
            this.DeleteTouchTimeRelationshipsAsync(ComponentID, ServiceID, ProblemID, TouchTimeID, null);
        }
        
        /// <summary>
        /// Follows the same lazy delegate setup and userState rules as the other event-based calls.
        /// The result is delivered only through DeleteTouchTimeRelationshipsCompleted.
        /// </summary>
        public void DeleteTouchTimeRelationshipsAsync(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID, object userState) {
            if ((this.DeleteTouchTimeRelationshipsOperationCompleted == null)) {
                this.DeleteTouchTimeRelationshipsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteTouchTimeRelationshipsOperationCompleted);
            }
            this.InvokeAsync("DeleteTouchTimeRelationships", new object[] {
                        ComponentID,
                        ServiceID,
                        ProblemID,
                        TouchTimeID}, this.DeleteTouchTimeRelationshipsOperationCompleted, userState);
        }
        
        private void OnDeleteTouchTimeRelationshipsOperationCompleted(object arg) {
            if ((this.DeleteTouchTimeRelationshipsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteTouchTimeRelationshipsCompleted(this, new DeleteTouchTimeRelationshipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// CrewSize and RateType are nullable and marked IsNullable. A null value is therefore
        /// written as an element flagged xsi:nil rather than left out, so the server sees an
        /// explicit null. licenseID is sent in every call.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimePricing", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimePricing([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] System.Nullable<int> CrewSize, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] System.Nullable<int> RateType, int licenseID, ref string sXML) {
            // The order CrewSize, RateType, licenseID, sXML must match the parameter list above.
            // sXML goes out as the ref input and comes back as results[1].
            object[] results = this.Invoke("GetTouchTimePricing", new object[] {
                        CrewSize,
                        RateType,
                        licenseID,
                        sXML});
            // A successful call always replaces the caller's sXML with the server's string,
            // including when the caller only meant to send a request value.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Each nullable value is boxed into the array, and a null Nullable&lt;int&gt; becomes a
        /// null reference. Because the request is shaped by GetTouchTimePricing's parameter
        /// attributes, that null is still written as nil.
        /// </summary>
        public System.IAsyncResult BeginGetTouchTimePricing(System.Nullable<int> CrewSize, System.Nullable<int> RateType, int licenseID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTimePricing", new object[] {
                        CrewSize,
                        RateType,
                        licenseID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke returns the same two-element array as the blocking call, so index 1 holds the
        /// pricing string and index 0 holds the code.
        /// </summary>
        public ReturnCodes EndGetTouchTimePricing(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTouchTimePricingAsync(System.Nullable<int> CrewSize, System.Nullable<int> RateType, int licenseID, string sXML) {
            this.GetTouchTimePricingAsync(CrewSize, RateType, licenseID, sXML, null);
        }
        
        /// <summary>
        /// The pricing string the caller supplies is sent as the initial sXML. The server's version
        /// reaches the caller only through GetTouchTimePricingCompleted.
        /// </summary>
        public void GetTouchTimePricingAsync(System.Nullable<int> CrewSize, System.Nullable<int> RateType, int licenseID, string sXML, object userState) {
            if ((this.GetTouchTimePricingOperationCompleted == null)) {
                this.GetTouchTimePricingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimePricingOperationCompleted);
            }
            this.InvokeAsync("GetTouchTimePricing", new object[] {
                        CrewSize,
                        RateType,
                        licenseID,
                        sXML}, this.GetTouchTimePricingOperationCompleted, userState);
        }
        
        /// <summary>
        /// The handler is raised on the captured context. The typed args carry both the code and
        /// the returned string from invokeArgs.Results.
        /// </summary>
        private void OnGetTouchTimePricingOperationCompleted(object arg) {
            if ((this.GetTouchTimePricingCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimePricingCompleted(this, new GetTouchTimePricingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Here sXML is input only and comes first, the reverse of the get operations, where
        /// licenseID comes before it. The reply carries just the return code.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTouchTimePricing", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateTouchTimePricing(string sXML, int licenseID) {
            // Swapping sXML and licenseID in this array would misalign them with the signature and
            // break serialization, because the values are matched by position.
            object[] results = this.Invoke("UpdateTouchTimePricing", new object[] {
                        sXML,
                        licenseID});
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The string is sent once and not returned, so the caller's copy is never changed by this
        /// exchange.
        /// </summary>
        public System.IAsyncResult BeginUpdateTouchTimePricing(string sXML, int licenseID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateTouchTimePricing", new object[] {
                        sXML,
                        licenseID}, callback, asyncState);
        }
        
        public ReturnCodes EndUpdateTouchTimePricing(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void UpdateTouchTimePricingAsync(string sXML, int licenseID) {
            this.UpdateTouchTimePricingAsync(sXML, licenseID, null);
        }
        
        /// <summary>
        /// userState is returned in UpdateTouchTimePricingCompletedEventArgs, which lets a caller
        /// with several updates in flight match each completion to its request.
        /// </summary>
        public void UpdateTouchTimePricingAsync(string sXML, int licenseID, object userState) {
            if ((this.UpdateTouchTimePricingOperationCompleted == null)) {
                this.UpdateTouchTimePricingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateTouchTimePricingOperationCompleted);
            }
            this.InvokeAsync("UpdateTouchTimePricing", new object[] {
                        sXML,
                        licenseID}, this.UpdateTouchTimePricingOperationCompleted, userState);
        }
        
        private void OnUpdateTouchTimePricingOperationCompleted(object arg) {
            if ((this.UpdateTouchTimePricingCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateTouchTimePricingCompleted(this, new UpdateTouchTimePricingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Identifies the pricing entry by CrewSize, RateType and licenseID. Either nullable value
        /// may go out as nil, and how the server treats a nil is decided on its side.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteTouchTimePricing", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteTouchTimePricing([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] System.Nullable<int> CrewSize, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] System.Nullable<int> RateType, int licenseID) {
            // No ref or out values exist, so only results[0] is read.
            object[] results = this.Invoke("DeleteTouchTimePricing", new object[] {
                        CrewSize,
                        RateType,
                        licenseID});
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The boxed nullables follow the same nil rule as in the blocking call, because
        /// serialization is driven by the DeleteTouchTimePricing method found by name.
        /// </summary>
        public System.IAsyncResult BeginDeleteTouchTimePricing(System.Nullable<int> CrewSize, System.Nullable<int> RateType, int licenseID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteTouchTimePricing", new object[] {
                        CrewSize,
                        RateType,
                        licenseID}, callback, asyncState);
        }
        
        public ReturnCodes EndDeleteTouchTimePricing(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void DeleteTouchTimePricingAsync(System.Nullable<int> CrewSize, System.Nullable<int> RateType, int licenseID) {
            this.DeleteTouchTimePricingAsync(CrewSize, RateType, licenseID, null);
        }
        
        /// <summary>
        /// The completion delegate is created on first use and reused afterwards. Without a
        /// subscriber to DeleteTouchTimePricingCompleted, the outcome is discarded.
        /// </summary>
        public void DeleteTouchTimePricingAsync(System.Nullable<int> CrewSize, System.Nullable<int> RateType, int licenseID, object userState) {
            if ((this.DeleteTouchTimePricingOperationCompleted == null)) {
                this.DeleteTouchTimePricingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteTouchTimePricingOperationCompleted);
            }
            this.InvokeAsync("DeleteTouchTimePricing", new object[] {
                        CrewSize,
                        RateType,
                        licenseID}, this.DeleteTouchTimePricingOperationCompleted, userState);
        }
        
        private void OnDeleteTouchTimePricingOperationCompleted(object arg) {
            if ((this.DeleteTouchTimePricingCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteTouchTimePricingCompleted(this, new DeleteTouchTimePricingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Keyed only by licenseID. As in GetTouchTimeRelationships, the caller's sXML is sent and
        /// then replaced with the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTouchTimeRelationships", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllTouchTimeRelationships(int licenseID, ref string sXML) {
            // The array holds licenseID then sXML, the same order as the signature.
            object[] results = this.Invoke("GetAllTouchTimeRelationships", new object[] {
                        licenseID,
                        sXML});
            // On success the caller's string is overwritten with the server's relationship data.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginGetAllTouchTimeRelationships(int licenseID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllTouchTimeRelationships", new object[] {
                        licenseID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes the Begin call and unpacks index 1 into the out string. Any fault surfaces
        /// here as an exception instead.
        /// </summary>
        public ReturnCodes EndGetAllTouchTimeRelationships(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetAllTouchTimeRelationshipsAsync(int licenseID, string sXML) {
            this.GetAllTouchTimeRelationshipsAsync(licenseID, sXML, null);
        }
        
        /// <summary>
        /// The returned string is available only from
        /// GetAllTouchTimeRelationshipsCompletedEventArgs once the event fires.
        /// </summary>
        public void GetAllTouchTimeRelationshipsAsync(int licenseID, string sXML, object userState) {
            if ((this.GetAllTouchTimeRelationshipsOperationCompleted == null)) {
                this.GetAllTouchTimeRelationshipsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllTouchTimeRelationshipsOperationCompleted);
            }
            this.InvokeAsync("GetAllTouchTimeRelationships", new object[] {
                        licenseID,
                        sXML}, this.GetAllTouchTimeRelationshipsOperationCompleted, userState);
        }
        
        private void OnGetAllTouchTimeRelationshipsOperationCompleted(object arg) {
            if ((this.GetAllTouchTimeRelationshipsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllTouchTimeRelationshipsCompleted(this, new GetAllTouchTimeRelationshipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// From here on, operations carry the InOut header. Before sending, the framework reads
        /// this instance's ZALDETIASoapHeaderValue member and writes it as a SOAP header. After the
        /// reply, it stores the returned header back into that member, so the next call sends
        /// whatever the server last returned.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTemplateInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTemplateInfo(int templateID, ref string sXML) {
            // templateID and the caller's sXML are sent together with the header. The reply
            // rewrites both sXML and the header member.
            object[] results = this.Invoke("GetTemplateInfo", new object[] {
                        templateID,
                        sXML});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// This method has no attributes, but the name string leads the framework to the header
        /// setting on GetTemplateInfo. The asynchronous forms therefore also send and update
        /// ZALDETIASoapHeaderValue.
        /// </summary>
        public System.IAsyncResult BeginGetTemplateInfo(int templateID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTemplateInfo", new object[] {
                        templateID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// The header member is rewritten from the reply when EndInvoke processes it, before the
        /// out string is assigned here.
        /// </summary>
        public ReturnCodes EndGetTemplateInfo(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetTemplateInfoAsync(int templateID, string sXML) {
            this.GetTemplateInfoAsync(templateID, sXML, null);
        }
        
        /// <summary>
        /// Overlapping calls on one instance all read and write the same header member. The value
        /// each call sends depends on which earlier replies have already been processed.
        /// </summary>
        public void GetTemplateInfoAsync(int templateID, string sXML, object userState) {
            if ((this.GetTemplateInfoOperationCompleted == null)) {
                this.GetTemplateInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTemplateInfoOperationCompleted);
            }
            this.InvokeAsync("GetTemplateInfo", new object[] {
                        templateID,
                        sXML}, this.GetTemplateInfoOperationCompleted, userState);
        }
        
        private void OnGetTemplateInfoOperationCompleted(object arg) {
            if ((this.GetTemplateInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTemplateInfoCompleted(this, new GetTemplateInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// SerializedOuputData is out only, so it is left out of the request array. The request
        /// carries just SerializedInputData plus the header.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDataForLocalSync", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDataForLocalSync(string SerializedInputData, out string SerializedOuputData) {
            object[] results = this.Invoke("GetDataForLocalSync", new object[] {
                        SerializedInputData});
            // The output string comes from results[1] and is assigned only when Invoke returns
            // without a fault.
            SerializedOuputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Only the input string and the callback state are needed to start the call, because the
        /// output is produced entirely by the server.
        /// </summary>
        public System.IAsyncResult BeginGetDataForLocalSync(string SerializedInputData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDataForLocalSync", new object[] {
                        SerializedInputData}, callback, asyncState);
        }
        
        /// <summary>
        /// The output string becomes available here, after EndInvoke has also applied the returned
        /// header to the instance.
        /// </summary>
        public ReturnCodes EndGetDataForLocalSync(System.IAsyncResult asyncResult, out string SerializedOuputData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedOuputData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetDataForLocalSyncAsync(string SerializedInputData) {
            this.GetDataForLocalSyncAsync(SerializedInputData, null);
        }
        
        /// <summary>
        /// The serialized output reaches the caller only through GetDataForLocalSyncCompleted. The
        /// header update still happens on this instance when the reply is read.
        /// </summary>
        public void GetDataForLocalSyncAsync(string SerializedInputData, object userState) {
            if ((this.GetDataForLocalSyncOperationCompleted == null)) {
                this.GetDataForLocalSyncOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDataForLocalSyncOperationCompleted);
            }
            this.InvokeAsync("GetDataForLocalSync", new object[] {
                        SerializedInputData}, this.GetDataForLocalSyncOperationCompleted, userState);
        }
        
        private void OnGetDataForLocalSyncOperationCompleted(object arg) {
            if ((this.GetDataForLocalSyncCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDataForLocalSyncCompleted(this, new GetDataForLocalSyncCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The connection ticket is output only and comes back as a string. This operation also
        /// carries the InOut ZALDETIASoapHeaderValue header.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQBMSConnectionTicketForClient", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQBMSConnectionTicketForClient(System.Guid gClientID, out string sConnectionTicket) {
            // gClientID is sent in the XML form of a Guid, and the ticket string comes back as
            // results[1].
            object[] results = this.Invoke("GetQBMSConnectionTicketForClient", new object[] {
                        gClientID});
            // The out string is set from the reply and is never read from the caller, so whatever
            // it held before the call does not matter.
            sConnectionTicket = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Sends the same header as the blocking form, because the name string resolves to
        /// GetQBMSConnectionTicketForClient and its header attribute.
        /// </summary>
        public System.IAsyncResult BeginGetQBMSConnectionTicketForClient(System.Guid gClientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetQBMSConnectionTicketForClient", new object[] {
                        gClientID}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the reply arrives, rethrows any fault, and then fills the out ticket from
        /// index 1.
        /// </summary>
        public ReturnCodes EndGetQBMSConnectionTicketForClient(System.IAsyncResult asyncResult, out string sConnectionTicket) {
            object[] results = this.EndInvoke(asyncResult);
            sConnectionTicket = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetQBMSConnectionTicketForClientAsync(System.Guid gClientID) {
            this.GetQBMSConnectionTicketForClientAsync(gClientID, null);
        }
        
        /// <summary>
        /// The ticket is delivered in GetQBMSConnectionTicketForClientCompletedEventArgs. With no
        /// subscriber, both the ticket and any Error are lost.
        /// </summary>
        public void GetQBMSConnectionTicketForClientAsync(System.Guid gClientID, object userState) {
            if ((this.GetQBMSConnectionTicketForClientOperationCompleted == null)) {
                this.GetQBMSConnectionTicketForClientOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQBMSConnectionTicketForClientOperationCompleted);
            }
            this.InvokeAsync("GetQBMSConnectionTicketForClient", new object[] {
                        gClientID}, this.GetQBMSConnectionTicketForClientOperationCompleted, userState);
        }
        
        private void OnGetQBMSConnectionTicketForClientOperationCompleted(object arg) {
            if ((this.GetQBMSConnectionTicketForClientCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQBMSConnectionTicketForClientCompleted(this, new GetQBMSConnectionTicketForClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// bHasTemplates is out only. The response puts the flag at results[1] and the return code
        /// at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HasTemplates", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes HasTemplates(System.Guid gClientID, out bool bHasTemplates) {
            object[] results = this.Invoke("HasTemplates", new object[] {
                        gClientID});
            // The flag is assigned whenever Invoke returns, whatever the code says, so callers
            // should check the return code before relying on it.
            bHasTemplates = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginHasTemplates(System.Guid gClientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("HasTemplates", new object[] {
                        gClientID}, callback, asyncState);
        }
        
        /// <summary>
        /// Unpacks the same two positions as the blocking call, after EndInvoke has rethrown any
        /// fault.
        /// </summary>
        public ReturnCodes EndHasTemplates(System.IAsyncResult asyncResult, out bool bHasTemplates) {
            object[] results = this.EndInvoke(asyncResult);
            bHasTemplates = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void HasTemplatesAsync(System.Guid gClientID) {
            this.HasTemplatesAsync(gClientID, null);
        }
        
        /// <summary>
        /// The lazily created delegate routes completion to OnHasTemplatesOperationCompleted, which
        /// passes the flag on in typed args.
        /// </summary>
        public void HasTemplatesAsync(System.Guid gClientID, object userState) {
            if ((this.HasTemplatesOperationCompleted == null)) {
                this.HasTemplatesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnHasTemplatesOperationCompleted);
            }
            this.InvokeAsync("HasTemplates", new object[] {
                        gClientID}, this.HasTemplatesOperationCompleted, userState);
        }
        
        private void OnHasTemplatesOperationCompleted(object arg) {
            if ((this.HasTemplatesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.HasTemplatesCompleted(this, new HasTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The three booleans go out in this order, and the answer comes back as a long in
        /// CategoriesToSynchronize. This code gives that number no meaning of its own.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLoginSynchronizationCategories", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, out long CategoriesToSynchronize) {
            // The array order IsExternalUser, IsClientSync, IsOnlyClientSync must stay aligned
            // with the signature, because three same-typed values can be swapped without any
            // compile error.
            object[] results = this.Invoke("GetLoginSynchronizationCategories", new object[] {
                        IsExternalUser,
                        IsClientSync,
                        IsOnlyClientSync});
            // Unboxes the long from results[1]. It is assigned whenever Invoke returns, regardless
            // of the return code.
            CategoriesToSynchronize = ((long)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Uses GetLoginSynchronizationCategories by name, so its header setting applies to this
        /// asynchronous start as well.
        /// </summary>
        public System.IAsyncResult BeginGetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLoginSynchronizationCategories", new object[] {
                        IsExternalUser,
                        IsClientSync,
                        IsOnlyClientSync}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke rethrows any fault before the count is read, so the out value is assigned only
        /// after a completed exchange.
        /// </summary>
        public ReturnCodes EndGetLoginSynchronizationCategories(System.IAsyncResult asyncResult, out long CategoriesToSynchronize) {
            object[] results = this.EndInvoke(asyncResult);
            CategoriesToSynchronize = ((long)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetLoginSynchronizationCategoriesAsync(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync) {
            this.GetLoginSynchronizationCategoriesAsync(IsExternalUser, IsClientSync, IsOnlyClientSync, null);
        }
        
        /// <summary>
        /// The result reaches subscribers of GetLoginSynchronizationCategoriesCompleted through the
        /// captured context, and the header member is updated when the reply is read.
        /// </summary>
        public void GetLoginSynchronizationCategoriesAsync(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, object userState) {
            if ((this.GetLoginSynchronizationCategoriesOperationCompleted == null)) {
                this.GetLoginSynchronizationCategoriesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLoginSynchronizationCategoriesOperationCompleted);
            }
            this.InvokeAsync("GetLoginSynchronizationCategories", new object[] {
                        IsExternalUser,
                        IsClientSync,
                        IsOnlyClientSync}, this.GetLoginSynchronizationCategoriesOperationCompleted, userState);
        }
        
        private void OnGetLoginSynchronizationCategoriesOperationCompleted(object arg) {
            if ((this.GetLoginSynchronizationCategoriesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLoginSynchronizationCategoriesCompleted(this, new GetLoginSynchronizationCategoriesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sent under its own action name, so the server handles it separately from
        /// GetLoginSynchronizationCategories even though the first three parameters match.
        /// PKVendorID is added as a fourth input.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLoginSynchronizationCategories2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLoginSynchronizationCategories2(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, int PKVendorID, out long CategoriesToSynchronize) {
            // PKVendorID goes fourth in the array to match its position in the signature. The
            // header is sent and rewritten just as for the other header-bearing calls.
            object[] results = this.Invoke("GetLoginSynchronizationCategories2", new object[] {
                        IsExternalUser,
                        IsClientSync,
                        IsOnlyClientSync,
                        PKVendorID});
            // The returned long replaces the caller's variable and comes from index 1, just as in
            // the three-flag variant.
            CategoriesToSynchronize = ((long)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
    }
}
