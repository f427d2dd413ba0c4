/*
 * Client-side SOAP calls to a remote service for reason and responsibility codes, client
 * installers, accessory management, setup charges, cache options, fax data type, warranties,
 * licensed-procedure data, disclaimers, the email queue, user schedule access and availability,
 * and appointment deletion. Most operations come in a blocking form, a Begin/End pair, and an
 * event-based Async form, and all of them hand the operation name and an object array of arguments
 * to the base protocol. The reply array holds the ReturnCodes status at index 0 and the value of
 * the single ref or out parameter, where there is one, at index 1. The forms share one lazily
 * created completion delegate per operation and, for three operations, the ZALDETIASoapHeaderValue
 * member.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Starts the call without blocking; the reply comes back through GetReasonCodesCompleted
        /// rather than as a return value. The userState object travels with the call and is handed
        /// back in the event arguments, so a handler can tell apart several calls that are in
        /// flight at once.
        /// </summary>
        public void GetReasonCodesAsync(string sXML, object userState) {
            // The delegate is built on first use and then kept in a field, so every later async
            // call to this operation on the same instance reuses it.
            if ((this.GetReasonCodesOperationCompleted == null)) {
                this.GetReasonCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetReasonCodesOperationCompleted);
            }
            // The operation name string is how the base protocol finds this operation's SOAP
            // metadata, so it has to match the name of the method that carries the attributes.
            this.InvokeAsync("GetReasonCodes", new object[] {
                        sXML}, this.GetReasonCodesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs when the async call finishes, with arg carrying the raw results, any error, the
        /// cancel flag and the caller's userState.
        /// </summary>
        private void OnGetReasonCodesOperationCompleted(object arg) {
            // With no subscriber the reply is dropped, and any error the call raised is dropped
            // with it.
            if ((this.GetReasonCodesCompleted != null)) {
                // The base protocol passes its completion data as a plain object, so it is cast
                // back to reach Results, Error, Cancelled and UserState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw results array is wrapped in the operation's own event-argument type; the
                // sender is this proxy instance.
                this.GetReasonCodesCompleted(this, new GetReasonCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Document/literal with Wrapped style: the parameters go out as child elements of one
        /// element named after the operation, in the tempuri.org namespace, and the first argument
        /// is the SOAPAction value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetResponsibilityCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetResponsibilityCodes(ref string sXML) {
            // The one-element array carries sXML out as the request body value; because the
            // parameter is ref, the server is expected to send a replacement back.
            object[] results = this.Invoke("GetResponsibilityCodes", new object[] {
                        sXML});
            // Index 1 is the first ref or out value in the reply, and here the only one, so the
            // caller's string is overwritten with whatever the server returned.
            sXML = ((string)(results[1]));
            // The status is read after sXML is assigned, so the caller gets the returned XML even
            // when the status code reports a failure.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The ref parameter becomes a plain input here; its returned value is only available from
        /// EndGetResponsibilityCodes.
        /// </summary>
        public System.IAsyncResult BeginGetResponsibilityCodes(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetResponsibilityCodes", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Must be given the IAsyncResult from BeginGetResponsibilityCodes; the ref value of the
        /// blocking form surfaces here as an out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetResponsibilityCodes(System.IAsyncResult asyncResult, out string sXML) {
            // EndInvoke waits if the call is still running and rethrows any failure, so the casts
            // below only see a finished reply.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Convenience overload that passes a null user state.
        /// </summary>
        public void GetResponsibilityCodesAsync(string sXML) {
            this.GetResponsibilityCodesAsync(sXML, null);
        }
        
        public void GetResponsibilityCodesAsync(string sXML, object userState) {
            // The same lazy set-up as in the other Async methods; the field belongs to this
            // operation only.
            if ((this.GetResponsibilityCodesOperationCompleted == null)) {
                this.GetResponsibilityCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetResponsibilityCodesOperationCompleted);
            }
            this.InvokeAsync("GetResponsibilityCodes", new object[] {
                        sXML}, this.GetResponsibilityCodesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetResponsibilityCodesCompleted when there is a subscriber; otherwise the result
        /// is discarded.
        /// </summary>
        private void OnGetResponsibilityCodesOperationCompleted(object arg) {
            if ((this.GetResponsibilityCodesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetResponsibilityCodesCompleted(this, new GetResponsibilityCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes two inputs, a Guid array and a ref XML string; only the string comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientInstallers", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetClientInstallers(
                    System.Guid[] ClientIDs, 
                    ref string sXML) {
            // Array order must follow the parameter order of the service operation, ClientIDs
            // first and sXML second, because that order is how values are matched to elements.
            object[] results = this.Invoke("GetClientInstallers", new object[] {
                        ClientIDs,
                        sXML});
            // Although sXML is the second argument sent, it is the first ref value returned, so it
            // sits at index 1 of the reply.
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Same argument order as the blocking call; the callback fires when the reply arrives and
        /// asyncState comes back on the IAsyncResult.
        /// </summary>
        public System.IAsyncResult BeginGetClientInstallers(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientInstallers", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Pairs with BeginGetClientInstallers; the XML returned by the server is handed back
        /// through the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetClientInstallers(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetClientInstallersAsync(System.Guid[] ClientIDs, string sXML) {
            this.GetClientInstallersAsync(ClientIDs, sXML, null);
        }
        
        public void GetClientInstallersAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            // Lazily creates the completion delegate shared by every GetClientInstallersAsync call
            // on this instance.
            if ((this.GetClientInstallersOperationCompleted == null)) {
                this.GetClientInstallersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientInstallersOperationCompleted);
            }
            this.InvokeAsync("GetClientInstallers", new object[] {
                        ClientIDs,
                        sXML}, this.GetClientInstallersOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetClientInstallersCompleted only when it has a subscriber.
        /// </summary>
        private void OnGetClientInstallersOperationCompleted(object arg) {
            if ((this.GetClientInstallersCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientInstallersCompleted(this, new GetClientInstallersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Single ref XML string in and out, with the same Wrapped literal binding as the other
        /// operations.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAccessoryManagement", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetAccessoryManagement(ref string sXML) {
            // sXML is both the request value and the slot that receives the reply.
            object[] results = this.Invoke("GetAccessoryManagement", new object[] {
                        sXML});
            // Replaces the caller's string with the server's returned XML before the status is
            // read.
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The returned XML is only available through the matching End call.
        /// </summary>
        public System.IAsyncResult BeginGetAccessoryManagement(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAccessoryManagement", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Hand it the IAsyncResult from BeginGetAccessoryManagement; failures of the call surface
        /// here as exceptions.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetAccessoryManagement(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetAccessoryManagementAsync(string sXML) {
            this.GetAccessoryManagementAsync(sXML, null);
        }
        
        public void GetAccessoryManagementAsync(string sXML, object userState) {
            // Created once per instance and reused for later async calls to this operation.
            if ((this.GetAccessoryManagementOperationCompleted == null)) {
                this.GetAccessoryManagementOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAccessoryManagementOperationCompleted);
            }
            this.InvokeAsync("GetAccessoryManagement", new object[] {
                        sXML}, this.GetAccessoryManagementOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relays the finished call to GetAccessoryManagementCompleted subscribers, if any.
        /// </summary>
        private void OnGetAccessoryManagementOperationCompleted(object arg) {
            if ((this.GetAccessoryManagementCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAccessoryManagementCompleted(this, new GetAccessoryManagementCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same single ref XML pattern: the request string is sent, and the reply's string replaces
        /// it.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomSetupCharges", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetCustomSetupCharges(ref string sXML) {
            // The name passed here selects the operation metadata declared by the attribute above.
            object[] results = this.Invoke("GetCustomSetupCharges", new object[] {
                        sXML});
            // The XML the server returned; the caller's previous value is lost.
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the call; sXML is sent as an input only.
        /// </summary>
        public System.IAsyncResult BeginGetCustomSetupCharges(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCustomSetupCharges", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes a BeginGetCustomSetupCharges call and returns the server's XML through the out
        /// parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetCustomSetupCharges(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetCustomSetupChargesAsync(string sXML) {
            this.GetCustomSetupChargesAsync(sXML, null);
        }
        
        public void GetCustomSetupChargesAsync(string sXML, object userState) {
            // One delegate per operation, built on first use.
            if ((this.GetCustomSetupChargesOperationCompleted == null)) {
                this.GetCustomSetupChargesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCustomSetupChargesOperationCompleted);
            }
            this.InvokeAsync("GetCustomSetupCharges", new object[] {
                        sXML}, this.GetCustomSetupChargesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Without a GetCustomSetupChargesCompleted subscriber the reply is ignored.
        /// </summary>
        private void OnGetCustomSetupChargesOperationCompleted(object arg) {
            if ((this.GetCustomSetupChargesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCustomSetupChargesCompleted(this, new GetCustomSetupChargesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The ref string comes first and is followed by two Guid inputs; only the string is
        /// returned, so the Guids are never changed by the call.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserCacheOptions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetUserCacheOptions(
                    ref string sSerializedCacheOptions, 
                    System.Guid UserID, 
                    System.Guid MachineID) {
            // The three values are sent in declaration order, which must match the operation's
            // parameter order on the server.
            object[] results = this.Invoke("GetUserCacheOptions", new object[] {
                        sSerializedCacheOptions,
                        UserID,
                        MachineID});
            // The serialized cache options the server sent back replace the caller's string.
            sSerializedCacheOptions = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The two Guids and the string are all inputs here; the returned string is collected from
        /// EndGetUserCacheOptions.
        /// </summary>
        public System.IAsyncResult BeginGetUserCacheOptions(
                    string sSerializedCacheOptions, 
                    System.Guid UserID, 
                    System.Guid MachineID, 
                    System.AsyncCallback callback, 
                    object asyncState) {
            return this.BeginInvoke("GetUserCacheOptions", new object[] {
                        sSerializedCacheOptions,
                        UserID,
                        MachineID}, callback, asyncState);
        }
        
        /// <summary>
        /// Only the string is returned through the out parameter; the Guids sent with Begin are not
        /// echoed back.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetUserCacheOptions(System.IAsyncResult asyncResult, out string sSerializedCacheOptions) {
            object[] results = this.EndInvoke(asyncResult);
            sSerializedCacheOptions = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetUserCacheOptionsAsync(string sSerializedCacheOptions, System.Guid UserID, System.Guid MachineID) {
            this.GetUserCacheOptionsAsync(sSerializedCacheOptions, UserID, MachineID, null);
        }
        
        public void GetUserCacheOptionsAsync(string sSerializedCacheOptions, System.Guid UserID, System.Guid MachineID, object userState) {
            // Lazily set up once and reused by later calls.
            if ((this.GetUserCacheOptionsOperationCompleted == null)) {
                this.GetUserCacheOptionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserCacheOptionsOperationCompleted);
            }
            this.InvokeAsync("GetUserCacheOptions", new object[] {
                        sSerializedCacheOptions,
                        UserID,
                        MachineID}, this.GetUserCacheOptionsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relays completion to GetUserCacheOptionsCompleted subscribers, if any.
        /// </summary>
        private void OnGetUserCacheOptionsOperationCompleted(object arg) {
            if ((this.GetUserCacheOptionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserCacheOptionsCompleted(this, new GetUserCacheOptionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes no inputs; the service reports a FaxDataTypes value through the out parameter
        /// alongside the status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFaxDataType", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetFaxDataType(out ZALDETIA.CommonLibrary.FaxDataTypes FaxDataType) {
            // An empty argument array gives a request element with no children.
            object[] results = this.Invoke("GetFaxDataType", new object[0]);
            // The reply value is cast to the FaxDataTypes enum; index 1 holds it because it is the
            // only out parameter.
            FaxDataType = ((ZALDETIA.CommonLibrary.FaxDataTypes)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// No operation arguments, just the callback and state.
        /// </summary>
        public System.IAsyncResult BeginGetFaxDataType(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetFaxDataType", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Completes BeginGetFaxDataType and returns the enum through the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetFaxDataType(System.IAsyncResult asyncResult, out ZALDETIA.CommonLibrary.FaxDataTypes FaxDataType) {
            object[] results = this.EndInvoke(asyncResult);
            FaxDataType = ((ZALDETIA.CommonLibrary.FaxDataTypes)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetFaxDataTypeAsync() {
            this.GetFaxDataTypeAsync(null);
        }
        
        public void GetFaxDataTypeAsync(object userState) {
            // Built on first use and reused.
            if ((this.GetFaxDataTypeOperationCompleted == null)) {
                this.GetFaxDataTypeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetFaxDataTypeOperationCompleted);
            }
            // Sends an empty argument array, matching the blocking form.
            this.InvokeAsync("GetFaxDataType", new object[0], this.GetFaxDataTypeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetFaxDataTypeCompleted only when it has a subscriber.
        /// </summary>
        private void OnGetFaxDataTypeOperationCompleted(object arg) {
            if ((this.GetFaxDataTypeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetFaxDataTypeCompleted(this, new GetFaxDataTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// With an InOut header, the ZALDETIASoapHeaderValue member is sent with the request and
        /// replaced by the header from the response. Only methods carrying this attribute send it.
        /// The other calls in this class go out without it, and their responses do not update it.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllWarranties", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetAllWarranties(ref string SerializedData) {
            // SerializedData is sent in the body while the header member travels separately
            // through the SOAP header declared above.
            object[] results = this.Invoke("GetAllWarranties", new object[] {
                        SerializedData});
            // The returned serialized data overwrites the caller's string.
            SerializedData = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The asynchronous form looks up the same operation name, and with it the metadata
        /// declared on GetAllWarranties.
        /// </summary>
        public System.IAsyncResult BeginGetAllWarranties(string SerializedData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllWarranties", new object[] {
                        SerializedData}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes BeginGetAllWarranties and returns the serialized warranty data through the out
        /// parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetAllWarranties(System.IAsyncResult asyncResult, out string SerializedData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedData = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetAllWarrantiesAsync(string SerializedData) {
            this.GetAllWarrantiesAsync(SerializedData, null);
        }
        
        public void GetAllWarrantiesAsync(string SerializedData, object userState) {
            // Lazily created once per instance.
            if ((this.GetAllWarrantiesOperationCompleted == null)) {
                this.GetAllWarrantiesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllWarrantiesOperationCompleted);
            }
            this.InvokeAsync("GetAllWarranties", new object[] {
                        SerializedData}, this.GetAllWarrantiesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relays completion to GetAllWarrantiesCompleted subscribers, if any.
        /// </summary>
        private void OnGetAllWarrantiesOperationCompleted(object arg) {
            if ((this.GetAllWarrantiesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllWarrantiesCompleted(this, new GetAllWarrantiesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same InOut header as GetAllWarranties, so calling either one updates
        /// ZALDETIASoapHeaderValue from the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllWarrantyLengths", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetAllWarrantyLengths(ref string SerializedData) {
            // A single ref string in and out, as in GetAllWarranties.
            object[] results = this.Invoke("GetAllWarrantyLengths", new object[] {
                        SerializedData});
            // The returned serialized lengths overwrite the caller's string.
            SerializedData = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// SerializedData is sent as an input only; the reply value comes from the End call.
        /// </summary>
        public System.IAsyncResult BeginGetAllWarrantyLengths(string SerializedData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllWarrantyLengths", new object[] {
                        SerializedData}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes BeginGetAllWarrantyLengths and returns the reply string through the out
        /// parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetAllWarrantyLengths(System.IAsyncResult asyncResult, out string SerializedData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedData = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetAllWarrantyLengthsAsync(string SerializedData) {
            this.GetAllWarrantyLengthsAsync(SerializedData, null);
        }
        
        public void GetAllWarrantyLengthsAsync(string SerializedData, object userState) {
            // Built on first use and reused.
            if ((this.GetAllWarrantyLengthsOperationCompleted == null)) {
                this.GetAllWarrantyLengthsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllWarrantyLengthsOperationCompleted);
            }
            this.InvokeAsync("GetAllWarrantyLengths", new object[] {
                        SerializedData}, this.GetAllWarrantyLengthsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Without a GetAllWarrantyLengthsCompleted subscriber the result is dropped.
        /// </summary>
        private void OnGetAllWarrantyLengthsOperationCompleted(object arg) {
            if ((this.GetAllWarrantyLengthsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllWarrantyLengthsCompleted(this, new GetAllWarrantyLengthsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// procedure and iLicenseID are inputs only, and sXML is the single ref value, so the reply
        /// carries just the status and the XML.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDataSetFromLicensedProcedure", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetDataSetFromLicensedProcedure(string procedure, int iLicenseID, ref string sXML) {
            // Sent in declaration order: the procedure name, then the license number, then the XML
            // string.
            object[] results = this.Invoke("GetDataSetFromLicensedProcedure", new object[] {
                        procedure,
                        iLicenseID,
                        sXML});
            // Only sXML comes back; procedure and iLicenseID are left as the caller passed them.
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// All three values are inputs here; the returned XML arrives through
        /// EndGetDataSetFromLicensedProcedure.
        /// </summary>
        public System.IAsyncResult BeginGetDataSetFromLicensedProcedure(string procedure, int iLicenseID, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDataSetFromLicensedProcedure", new object[] {
                        procedure,
                        iLicenseID,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Pass the IAsyncResult from the matching Begin call; the XML comes back through the out
        /// parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetDataSetFromLicensedProcedure(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetDataSetFromLicensedProcedureAsync(string procedure, int iLicenseID, string sXML) {
            this.GetDataSetFromLicensedProcedureAsync(procedure, iLicenseID, sXML, null);
        }
        
        public void GetDataSetFromLicensedProcedureAsync(string procedure, int iLicenseID, string sXML, object userState) {
            // Lazily created completion delegate for this operation.
            if ((this.GetDataSetFromLicensedProcedureOperationCompleted == null)) {
                this.GetDataSetFromLicensedProcedureOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDataSetFromLicensedProcedureOperationCompleted);
            }
            this.InvokeAsync("GetDataSetFromLicensedProcedure", new object[] {
                        procedure,
                        iLicenseID,
                        sXML}, this.GetDataSetFromLicensedProcedureOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetDataSetFromLicensedProcedureCompleted only when it has a subscriber.
        /// </summary>
        private void OnGetDataSetFromLicensedProcedureOperationCompleted(object arg) {
            if ((this.GetDataSetFromLicensedProcedureCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDataSetFromLicensedProcedureCompleted(this, new GetDataSetFromLicensedProcedureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// This call also sends and refreshes the ZALDETIASoapHeaderValue member through the InOut
        /// header.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientDisclaimersForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes GetClientDisclaimersForUser(System.Guid userID, System.Guid clientID, out string xml) {
            // Because xml is an out parameter rather than ref, only the two Guids are sent; the
            // request has no XML element.
            object[] results = this.Invoke("GetClientDisclaimersForUser", new object[] {
                        userID,
                        clientID});
            // The server's XML is assigned to xml whatever it held before, since an out value is
            // never sent.
            xml = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Only the two Guids go out; there is no XML argument to pass.
        /// </summary>
        public System.IAsyncResult BeginGetClientDisclaimersForUser(System.Guid userID, System.Guid clientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientDisclaimersForUser", new object[] {
                        userID,
                        clientID}, callback, asyncState);
        }
        
        /// <summary>
        /// The disclaimer XML is available only here, through the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndGetClientDisclaimersForUser(System.IAsyncResult asyncResult, out string xml) {
            object[] results = this.EndInvoke(asyncResult);
            xml = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void GetClientDisclaimersForUserAsync(System.Guid userID, System.Guid clientID) {
            this.GetClientDisclaimersForUserAsync(userID, clientID, null);
        }
        
        public void GetClientDisclaimersForUserAsync(System.Guid userID, System.Guid clientID, object userState) {
            // Built on first use and reused by later calls.
            if ((this.GetClientDisclaimersForUserOperationCompleted == null)) {
                this.GetClientDisclaimersForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientDisclaimersForUserOperationCompleted);
            }
            this.InvokeAsync("GetClientDisclaimersForUser", new object[] {
                        userID,
                        clientID}, this.GetClientDisclaimersForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relays completion to GetClientDisclaimersForUserCompleted subscribers, if any.
        /// </summary>
        private void OnGetClientDisclaimersForUserOperationCompleted(object arg) {
            if ((this.GetClientDisclaimersForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientDisclaimersForUserCompleted(this, new GetClientDisclaimersForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// No ref or out parameters, so the status code is the only thing the caller gets back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddToEmailQueue", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes AddToEmailQueue(System.Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText) {
            // Six values in parameter order: the Guid first, then the from address, to addresses,
            // body, subject and calendar text strings.
            object[] results = this.Invoke("AddToEmailQueue", new object[] {
                        lineItemID,
                        fromAddress,
                        toAddresses,
                        body,
                        subject,
                        calendarText});
            // With nothing else returned, index 0 is the whole reply.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Same six inputs in the same order as the blocking form, followed by the callback and
        /// state.
        /// </summary>
        public System.IAsyncResult BeginAddToEmailQueue(System.Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddToEmailQueue", new object[] {
                        lineItemID,
                        fromAddress,
                        toAddresses,
                        body,
                        subject,
                        calendarText}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns only the status, since the operation has no ref or out values.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndAddToEmailQueue(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void AddToEmailQueueAsync(System.Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText) {
            this.AddToEmailQueueAsync(lineItemID, fromAddress, toAddresses, body, subject, calendarText, null);
        }
        
        public void AddToEmailQueueAsync(System.Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText, object userState) {
            // Lazily created once per instance.
            if ((this.AddToEmailQueueOperationCompleted == null)) {
                this.AddToEmailQueueOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddToEmailQueueOperationCompleted);
            }
            this.InvokeAsync("AddToEmailQueue", new object[] {
                        lineItemID,
                        fromAddress,
                        toAddresses,
                        body,
                        subject,
                        calendarText}, this.AddToEmailQueueOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises AddToEmailQueueCompleted when there is a subscriber; with none, the status is
        /// discarded.
        /// </summary>
        private void OnAddToEmailQueueOperationCompleted(object arg) {
            if ((this.AddToEmailQueueCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddToEmailQueueCompleted(this, new AddToEmailQueueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// retVal is ref, so the caller's current bool is sent to the server and then replaced by
        /// the server's answer; UserID is an input only.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckUserAccessToResourceSchedules", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes CheckUserAccessToResourceSchedules(ref bool retVal, System.Guid UserID) {
            // retVal is sent first and UserID second, matching the parameter order.
            object[] results = this.Invoke("CheckUserAccessToResourceSchedules", new object[] {
                        retVal,
                        UserID});
            // The reply value is unboxed to bool and overwrites the caller's retVal.
            retVal = ((bool)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The starting retVal is sent as an input; the server's answer is only available from the
        /// End call.
        /// </summary>
        public System.IAsyncResult BeginCheckUserAccessToResourceSchedules(bool retVal, System.Guid UserID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CheckUserAccessToResourceSchedules", new object[] {
                        retVal,
                        UserID}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes BeginCheckUserAccessToResourceSchedules and returns the server's bool through
        /// the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndCheckUserAccessToResourceSchedules(System.IAsyncResult asyncResult, out bool retVal) {
            object[] results = this.EndInvoke(asyncResult);
            retVal = ((bool)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void CheckUserAccessToResourceSchedulesAsync(bool retVal, System.Guid UserID) {
            this.CheckUserAccessToResourceSchedulesAsync(retVal, UserID, null);
        }
        
        public void CheckUserAccessToResourceSchedulesAsync(bool retVal, System.Guid UserID, object userState) {
            // Built on first use and reused.
            if ((this.CheckUserAccessToResourceSchedulesOperationCompleted == null)) {
                this.CheckUserAccessToResourceSchedulesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCheckUserAccessToResourceSchedulesOperationCompleted);
            }
            this.InvokeAsync("CheckUserAccessToResourceSchedules", new object[] {
                        retVal,
                        UserID}, this.CheckUserAccessToResourceSchedulesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Relays completion to CheckUserAccessToResourceSchedulesCompleted subscribers, if any.
        /// </summary>
        private void OnCheckUserAccessToResourceSchedulesOperationCompleted(object arg) {
            if ((this.CheckUserAccessToResourceSchedulesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CheckUserAccessToResourceSchedulesCompleted(this, new CheckUserAccessToResourceSchedulesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// XML is the single ref value; the user Guid and the DateTime array are inputs that the
        /// call does not change.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckUserAvailability", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes CheckUserAvailability(ref string XML, System.Guid userID, System.DateTime[] dateTimes) {
            // Sent in declaration order: XML, then the user Guid, then the array of times.
            object[] results = this.Invoke("CheckUserAvailability", new object[] {
                        XML,
                        userID,
                        dateTimes});
            // The XML the server returned replaces the caller's string.
            XML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// All three values are inputs here; the returned XML comes from EndCheckUserAvailability.
        /// </summary>
        public System.IAsyncResult BeginCheckUserAvailability(string XML, System.Guid userID, System.DateTime[] dateTimes, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CheckUserAvailability", new object[] {
                        XML,
                        userID,
                        dateTimes}, callback, asyncState);
        }
        
        /// <summary>
        /// Pairs with BeginCheckUserAvailability and returns the XML through the out parameter.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndCheckUserAvailability(System.IAsyncResult asyncResult, out string XML) {
            object[] results = this.EndInvoke(asyncResult);
            XML = ((string)(results[1]));
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void CheckUserAvailabilityAsync(string XML, System.Guid userID, System.DateTime[] dateTimes) {
            this.CheckUserAvailabilityAsync(XML, userID, dateTimes, null);
        }
        
        public void CheckUserAvailabilityAsync(string XML, System.Guid userID, System.DateTime[] dateTimes, object userState) {
            // Lazily created completion delegate for this operation.
            if ((this.CheckUserAvailabilityOperationCompleted == null)) {
                this.CheckUserAvailabilityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCheckUserAvailabilityOperationCompleted);
            }
            this.InvokeAsync("CheckUserAvailability", new object[] {
                        XML,
                        userID,
                        dateTimes}, this.CheckUserAvailabilityOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises CheckUserAvailabilityCompleted only when it has a subscriber.
        /// </summary>
        private void OnCheckUserAvailabilityOperationCompleted(object arg) {
            if ((this.CheckUserAvailabilityCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CheckUserAvailabilityCompleted(this, new CheckUserAvailabilityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The appointment is identified by a string, not a Guid, and only the status code comes
        /// back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteAppointment", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WeltaRia.WebCommon.ReturnCodes DeleteAppointment(string AppointmentID) {
            // A single input value; there is nothing to copy back from the reply.
            object[] results = this.Invoke("DeleteAppointment", new object[] {
                        AppointmentID});
            // The status is the only element read from the reply.
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the delete without blocking; the status comes from EndDeleteAppointment.
        /// </summary>
        public System.IAsyncResult BeginDeleteAppointment(string AppointmentID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteAppointment", new object[] {
                        AppointmentID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns only the status code; any failure of the call is rethrown here.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes EndDeleteAppointment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WeltaRia.WebCommon.ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null user state to the overload that takes one.
        /// </summary>
        public void DeleteAppointmentAsync(string AppointmentID) {
            this.DeleteAppointmentAsync(AppointmentID, null);
        }
    }
}
