#pragma warning disable 1591

namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <remarks/>
        public ReturnCodes EndGetInstallationCategoriesVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // EndInvoke blocks until the call started by the matching Begin method has finished; a
            // SOAP fault or transport error surfaces here as an exception, not as a ReturnCodes
            // value.
            object[] results = this.EndInvoke(asyncResult);
            // Slot 1 holds the single out value the service returns; the cast assumes a string or
            // null came back.
            serializedOutput = ((string)(results[1]));
            // Slot 0 is always the method's return value, unboxed to the ReturnCodes enum.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetInstallationCategoriesVersionedAsync(string serializedInput) {
            // A null userState means the caller has no token to tell this call apart from other
            // overlapping calls in the completion handler.
            this.GetInstallationCategoriesVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetInstallationCategoriesVersionedAsync(string serializedInput, object userState) {
            // The completion delegate is built once on first use and then reused for every later
            // call on this proxy instance.
            if ((this.GetInstallationCategoriesVersionedOperationCompleted == null)) {
                this.GetInstallationCategoriesVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetInstallationCategoriesVersionedOperationCompleted);
            }
            // The operation name must match the web method name the service exposes; the single
            // input travels as the only element of the parameter array.
            this.InvokeAsync("GetInstallationCategoriesVersioned", new object[] {
                        serializedInput}, this.GetInstallationCategoriesVersionedOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs through the SendOrPostCallback, so it executes on the synchronization context
        /// captured when InvokeAsync started, e.g. a UI thread.
        /// </summary>
        private void OnGetInstallationCategoriesVersionedOperationCompleted(object arg) {
            // With no subscriber the result is dropped silently; nothing else observes the
            // completion.
            if ((this.GetInstallationCategoriesVersionedCompleted != null)) {
                // The framework always passes InvokeCompletedEventArgs to this callback, so the
                // cast does not need a type check.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are forwarded unchanged, so a handler
                // must check Error and Cancelled before reading results.
                this.GetInstallationCategoriesVersionedCompleted(this, new GetInstallationCategoriesVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InstallationCategoriesDelete", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InstallationCategoriesDelete(string deletedCategoriesXml) {
            // Blocking round trip: the caller's thread waits for the full reply; the XML argument
            // is sent as-is without local validation.
            object[] results = this.Invoke("InstallationCategoriesDelete", new object[] {
                        deletedCategoriesXml});
            // The operation has no out or ref parameters, so the reply array holds only the return
            // code.
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginInstallationCategoriesDelete(string deletedCategoriesXml, System.AsyncCallback callback, object asyncState) {
            // Returns at once; the caller must later pass the returned IAsyncResult to
            // EndInstallationCategoriesDelete to obtain the outcome and to observe any failure.
            return this.BeginInvoke("InstallationCategoriesDelete", new object[] {
                        deletedCategoriesXml}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndInstallationCategoriesDelete(System.IAsyncResult asyncResult) {
            // Must receive the IAsyncResult from BeginInstallationCategoriesDelete on this same
            // proxy; an exception raised during the call is thrown here.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void InstallationCategoriesDeleteAsync(string deletedCategoriesXml) {
            // Convenience overload that forwards with no user state.
            this.InstallationCategoriesDeleteAsync(deletedCategoriesXml, null);
        }
        
        /// <remarks/>
        public void InstallationCategoriesDeleteAsync(string deletedCategoriesXml, object userState) {
            // Same lazy, one-time creation of the completion delegate as for the other Async
            // methods, but with its own field so the right handler and event args are used.
            if ((this.InstallationCategoriesDeleteOperationCompleted == null)) {
                this.InstallationCategoriesDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInstallationCategoriesDeleteOperationCompleted);
            }
            // Completion is reported through InstallationCategoriesDeleteCompleted rather than a
            // return value.
            this.InvokeAsync("InstallationCategoriesDelete", new object[] {
                        deletedCategoriesXml}, this.InstallationCategoriesDeleteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the raw completion in InstallationCategoriesDeleteCompletedEventArgs, whose result
        /// slot carries only the ReturnCodes value.
        /// </summary>
        private void OnInstallationCategoriesDeleteOperationCompleted(object arg) {
            if ((this.InstallationCategoriesDeleteCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InstallationCategoriesDeleteCompleted(this, new InstallationCategoriesDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInstallationCategoryList", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveInstallationCategoryList(string installCategoriesXml) {
            // Sends the category list XML in one request; whether it inserts or updates is decided
            // by the service, not here.
            object[] results = this.Invoke("SaveInstallationCategoryList", new object[] {
                        installCategoriesXml});
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveInstallationCategoryList(string installCategoriesXml, System.AsyncCallback callback, object asyncState) {
            // Asynchronous start of the save; pair with EndSaveInstallationCategoryList to read
            // the return code.
            return this.BeginInvoke("SaveInstallationCategoryList", new object[] {
                        installCategoriesXml}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndSaveInstallationCategoryList(System.IAsyncResult asyncResult) {
            // Blocks until the save finishes if it has not already; rethrows any failure from the
            // remote call.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveInstallationCategoryListAsync(string installCategoriesXml) {
            // Delegates with a null user state, so overlapping saves cannot be distinguished in
            // the handler by state alone.
            this.SaveInstallationCategoryListAsync(installCategoriesXml, null);
        }
        
        /// <remarks/>
        public void SaveInstallationCategoryListAsync(string installCategoriesXml, object userState) {
            // Delegate field specific to this operation, created on the first asynchronous save
            // and kept thereafter.
            if ((this.SaveInstallationCategoryListOperationCompleted == null)) {
                this.SaveInstallationCategoryListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveInstallationCategoryListOperationCompleted);
            }
            // The single XML argument is the only request parameter; no out values come back, only
            // the code.
            this.InvokeAsync("SaveInstallationCategoryList", new object[] {
                        installCategoriesXml}, this.SaveInstallationCategoryListOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raised on the captured context; the event args carry the return code, error and
        /// cancellation flag.
        /// </summary>
        private void OnSaveInstallationCategoryListOperationCompleted(object arg) {
            if ((this.SaveInstallationCategoryListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveInstallationCategoryListCompleted(this, new SaveInstallationCategoryListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteInstallationCharges", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteInstallationCharges(string deletedChargesXml) {
            // Synchronous delete of charges described by the XML argument; the reply array has one
            // element, the return code.
            object[] results = this.Invoke("DeleteInstallationCharges", new object[] {
                        deletedChargesXml});
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginDeleteInstallationCharges(string deletedChargesXml, System.AsyncCallback callback, object asyncState) {
            // Starts the delete without waiting; the callback, if given, runs when the call
            // completes.
            return this.BeginInvoke("DeleteInstallationCharges", new object[] {
                        deletedChargesXml}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndDeleteInstallationCharges(System.IAsyncResult asyncResult) {
            // Completes the Begin call; exceptions from the service call are rethrown here rather
            // than at Begin time.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DeleteInstallationChargesAsync(string deletedChargesXml) {
            // Forwards to the overload below with no user state.
            this.DeleteInstallationChargesAsync(deletedChargesXml, null);
        }
        
        /// <remarks/>
        public void DeleteInstallationChargesAsync(string deletedChargesXml, object userState) {
            // Built once per proxy; later calls skip the allocation because the field is already
            // set.
            if ((this.DeleteInstallationChargesOperationCompleted == null)) {
                this.DeleteInstallationChargesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteInstallationChargesOperationCompleted);
            }
            // Results arrive later through DeleteInstallationChargesCompleted.
            this.InvokeAsync("DeleteInstallationCharges", new object[] {
                        deletedChargesXml}, this.DeleteInstallationChargesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the raw completion data into DeleteInstallationChargesCompletedEventArgs when a
        /// handler is attached.
        /// </summary>
        private void OnDeleteInstallationChargesOperationCompleted(object arg) {
            if ((this.DeleteInstallationChargesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteInstallationChargesCompleted(this, new DeleteInstallationChargesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInstallationCharges", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveInstallationCharges(string installChargesXml) {
            // Blocking save of installation charges; the XML string is the whole payload and
            // nothing is returned beyond the code.
            object[] results = this.Invoke("SaveInstallationCharges", new object[] {
                        installChargesXml});
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginSaveInstallationCharges(string installChargesXml, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start of the charge save; the returned handle is required by
            // EndSaveInstallationCharges.
            return this.BeginInvoke("SaveInstallationCharges", new object[] {
                        installChargesXml}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndSaveInstallationCharges(System.IAsyncResult asyncResult) {
            // Return code sits in slot 0 just as in the synchronous variant, so both paths yield
            // the same value for the same reply.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveInstallationChargesAsync(string installChargesXml) {
            // Null user state overload; a handler receiving its event sees UserState as null.
            this.SaveInstallationChargesAsync(installChargesXml, null);
        }
        
        /// <remarks/>
        public void SaveInstallationChargesAsync(string installChargesXml, object userState) {
            // Lazily creates the delegate that maps completion to
            // SaveInstallationChargesCompleted.
            if ((this.SaveInstallationChargesOperationCompleted == null)) {
                this.SaveInstallationChargesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveInstallationChargesOperationCompleted);
            }
            // Posts the request on a background operation and returns immediately to the caller.
            this.InvokeAsync("SaveInstallationCharges", new object[] {
                        installChargesXml}, this.SaveInstallationChargesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Only raises the event when someone subscribed; the event args wrap the single return
        /// code.
        /// </summary>
        private void OnSaveInstallationChargesOperationCompleted(object arg) {
            if ((this.SaveInstallationChargesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveInstallationChargesCompleted(this, new SaveInstallationChargesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateMachineID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AuthenticateMachineID(System.Guid machineIDFromClient, string machineName, int mdbPathHash, out System.Guid machineIDServerStored) {
            // Sends three values: the client's machine GUID, the machine name and an integer hash;
            // their order in the array must match the service method's parameter order.
            object[] results = this.Invoke("AuthenticateMachineID", new object[] {
                        machineIDFromClient,
                        machineName,
                        mdbPathHash});
            // Slot 1 carries the GUID the server holds for this machine; the cast unboxes it, so
            // the caller can compare it with the GUID it sent.
            machineIDServerStored = ((System.Guid)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginAuthenticateMachineID(System.Guid machineIDFromClient, string machineName, int mdbPathHash, System.AsyncCallback callback, object asyncState) {
            // Begin form takes only the inputs; the server-stored GUID is obtained later from
            // EndAuthenticateMachineID.
            return this.BeginInvoke("AuthenticateMachineID", new object[] {
                        machineIDFromClient,
                        machineName,
                        mdbPathHash}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndAuthenticateMachineID(System.IAsyncResult asyncResult, out System.Guid machineIDServerStored) {
            // Reply layout matches the synchronous call: slot 0 is the code, slot 1 the stored
            // GUID.
            object[] results = this.EndInvoke(asyncResult);
            // Unboxing requires slot 1 to hold a Guid; the out parameter is assigned before the
            // return code is read.
            machineIDServerStored = ((System.Guid)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void AuthenticateMachineIDAsync(System.Guid machineIDFromClient, string machineName, int mdbPathHash) {
            // Passes the three inputs through with a null user state.
            this.AuthenticateMachineIDAsync(machineIDFromClient, machineName, mdbPathHash, null);
        }
        
        /// <remarks/>
        public void AuthenticateMachineIDAsync(System.Guid machineIDFromClient, string machineName, int mdbPathHash, object userState) {
            // One delegate per proxy for machine authentication completions.
            if ((this.AuthenticateMachineIDOperationCompleted == null)) {
                this.AuthenticateMachineIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAuthenticateMachineIDOperationCompleted);
            }
            // Same three-element parameter array as the synchronous path; the out GUID is not part
            // of the request.
            this.InvokeAsync("AuthenticateMachineID", new object[] {
                        machineIDFromClient,
                        machineName,
                        mdbPathHash}, this.AuthenticateMachineIDOperationCompleted, userState);
        }
        
        /// <summary>
        /// The event args receive the full results array, so both the code and the stored GUID are
        /// reachable from the handler.
        /// </summary>
        private void OnAuthenticateMachineIDOperationCompleted(object arg) {
            if ((this.AuthenticateMachineIDCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AuthenticateMachineIDCompleted(this, new AuthenticateMachineIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsToReportsAssociationSetting", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsToReportsAssociationSetting(out string sXML) {
            // No request parameters: the empty array means the request body carries nothing, and
            // the only input is the SoapHeader value named in the attribute above, sent and
            // replaced on return because the direction is InOut.
            object[] results = this.Invoke("GetClientsToReportsAssociationSetting", new object[0]);
            // The setting comes back as an XML string in slot 1; sXML is out only, so any prior
            // value is ignored.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientsToReportsAssociationSetting(System.AsyncCallback callback, object asyncState) {
            // The InOut header applies here too: it is read from the proxy's header member when
            // the request is built.
            return this.BeginInvoke("GetClientsToReportsAssociationSetting", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientsToReportsAssociationSetting(System.IAsyncResult asyncResult, out string sXML) {
            // Completes the header-bearing call; slot layout is code then XML, as in the
            // synchronous version.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientsToReportsAssociationSettingAsync() {
            // Convenience overload with no user state.
            this.GetClientsToReportsAssociationSettingAsync(null);
        }
        
        /// <remarks/>
        public void GetClientsToReportsAssociationSettingAsync(object userState) {
            // Delegate created on first use for this operation.
            if ((this.GetClientsToReportsAssociationSettingOperationCompleted == null)) {
                this.GetClientsToReportsAssociationSettingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientsToReportsAssociationSettingOperationCompleted);
            }
            // Empty parameter array, as the operation takes no body arguments.
            this.InvokeAsync("GetClientsToReportsAssociationSetting", new object[0], this.GetClientsToReportsAssociationSettingOperationCompleted, userState);
        }
        
        /// <summary>
        /// Handler gets the results array containing the code and the XML setting.
        /// </summary>
        private void OnGetClientsToReportsAssociationSettingOperationCompleted(object arg) {
            if ((this.GetClientsToReportsAssociationSettingCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientsToReportsAssociationSettingCompleted(this, new GetClientsToReportsAssociationSettingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientTaxCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientTaxCodes(ref string sXML) {
            // sXML is ref: its current value is sent to the service and then overwritten with what
            // the service returns.
            object[] results = this.Invoke("GetClientTaxCodes", new object[] {
                        sXML});
            // Replaces the caller's string with the reply from slot 1, even if the service
            // returned null.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetClientTaxCodes(string sXML, System.AsyncCallback callback, object asyncState) {
            // For the asynchronous pattern the ref string becomes a plain input here and a
            // separate out parameter on the End method.
            return this.BeginInvoke("GetClientTaxCodes", new object[] {
                        sXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetClientTaxCodes(System.IAsyncResult asyncResult, out string sXML) {
            // Reads the returned XML from slot 1; the value passed to BeginGetClientTaxCodes is
            // not touched.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientTaxCodesAsync(string sXML) {
            // Forwards the input XML with a null user state.
            this.GetClientTaxCodesAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetClientTaxCodesAsync(string sXML, object userState) {
            // One-time creation of the tax-codes completion delegate.
            if ((this.GetClientTaxCodesOperationCompleted == null)) {
                this.GetClientTaxCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientTaxCodesOperationCompleted);
            }
            // The XML is sent as an input only; the returned XML is read by the handler from the
            // event args.
            this.InvokeAsync("GetClientTaxCodes", new object[] {
                        sXML}, this.GetClientTaxCodesOperationCompleted, userState);
        }
        
        /// <summary>
        /// The tax codes XML and return code travel to subscribers inside
        /// GetClientTaxCodesCompletedEventArgs.
        /// </summary>
        private void OnGetClientTaxCodesOperationCompleted(object arg) {
            if ((this.GetClientTaxCodesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientTaxCodesCompleted(this, new GetClientTaxCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPriceBooks", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPriceBooks(ref string sPriceBookXML, System.Guid[] oClientList, ref string sPriceBookClientAssociationXML) {
            // Mixed parameters: the two XML strings are ref, the GUID array is input only, so the
            // reply has three slots: code, price book XML, association XML.
            object[] results = this.Invoke("GetPriceBooks", new object[] {
                        sPriceBookXML,
                        oClientList,
                        sPriceBookClientAssociationXML});
            // Slot 1 maps to the first ref parameter, sPriceBookXML.
            sPriceBookXML = ((string)(results[1]));
            // Slot 2 maps to the second ref parameter; oClientList is absent from the reply
            // because it is not ref.
            sPriceBookClientAssociationXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetPriceBooks(string sPriceBookXML, System.Guid[] oClientList, string sPriceBookClientAssociationXML, System.AsyncCallback callback, object asyncState) {
            // All three values are inputs here; the two updated strings come back only through
            // EndGetPriceBooks.
            return this.BeginInvoke("GetPriceBooks", new object[] {
                        sPriceBookXML,
                        oClientList,
                        sPriceBookClientAssociationXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetPriceBooks(System.IAsyncResult asyncResult, out string sPriceBookXML, out string sPriceBookClientAssociationXML) {
            // Both out strings are filled from slots 1 and 2 before the code in slot 0 is
            // returned.
            object[] results = this.EndInvoke(asyncResult);
            sPriceBookXML = ((string)(results[1]));
            sPriceBookClientAssociationXML = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPriceBooksAsync(string sPriceBookXML, System.Guid[] oClientList, string sPriceBookClientAssociationXML) {
            // Passes the three inputs on with no user state.
            this.GetPriceBooksAsync(sPriceBookXML, oClientList, sPriceBookClientAssociationXML, null);
        }
        
        /// <remarks/>
        public void GetPriceBooksAsync(string sPriceBookXML, System.Guid[] oClientList, string sPriceBookClientAssociationXML, object userState) {
            // Delegate for price book completions, created on the first asynchronous request.
            if ((this.GetPriceBooksOperationCompleted == null)) {
                this.GetPriceBooksOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPriceBooksOperationCompleted);
            }
            // Request array order is XML, client list, association XML, matching the synchronous
            // call.
            this.InvokeAsync("GetPriceBooks", new object[] {
                        sPriceBookXML,
                        oClientList,
                        sPriceBookClientAssociationXML}, this.GetPriceBooksOperationCompleted, userState);
        }
        
        /// <summary>
        /// The handler reaches both returned XML strings through the event args' results array.
        /// </summary>
        private void OnGetPriceBooksOperationCompleted(object arg) {
            if ((this.GetPriceBooksCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPriceBooksCompleted(this, new GetPriceBooksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteHeaderExpandableFields", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteHeaderExpandableFields(ref string sXML) {
            // Ref XML goes out and is replaced by the service's XML for the quote header fields.
            object[] results = this.Invoke("GetQuoteHeaderExpandableFields", new object[] {
                        sXML});
            // The caller's string is overwritten from slot 1 after the call.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteHeaderExpandableFields(string sXML, System.AsyncCallback callback, object asyncState) {
            // The string is sent as a plain input; the reply is read with
            // EndGetQuoteHeaderExpandableFields.
            return this.BeginInvoke("GetQuoteHeaderExpandableFields", new object[] {
                        sXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetQuoteHeaderExpandableFields(System.IAsyncResult asyncResult, out string sXML) {
            // Returns the code and sets the out XML from the same two-slot reply layout.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteHeaderExpandableFieldsAsync(string sXML) {
            // Null user state overload.
            this.GetQuoteHeaderExpandableFieldsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetQuoteHeaderExpandableFieldsAsync(string sXML, object userState) {
            // Completion delegate created once per proxy for this operation.
            if ((this.GetQuoteHeaderExpandableFieldsOperationCompleted == null)) {
                this.GetQuoteHeaderExpandableFieldsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteHeaderExpandableFieldsOperationCompleted);
            }
            // Single-element parameter array holding the input XML.
            this.InvokeAsync("GetQuoteHeaderExpandableFields", new object[] {
                        sXML}, this.GetQuoteHeaderExpandableFieldsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes results through to GetQuoteHeaderExpandableFieldsCompleted subscribers.
        /// </summary>
        private void OnGetQuoteHeaderExpandableFieldsOperationCompleted(object arg) {
            if ((this.GetQuoteHeaderExpandableFieldsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteHeaderExpandableFieldsCompleted(this, new GetQuoteHeaderExpandableFieldsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteTemplates", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteTemplates(ref string xml, System.Guid[] oClientList, System.DateTime dtLastUpdate) {
            // Sends the XML, the client GUID list and a timestamp; only xml is ref, so the reply
            // has two slots.
            object[] results = this.Invoke("GetQuoteTemplates", new object[] {
                        xml,
                        oClientList,
                        dtLastUpdate});
            // xml is replaced with the templates XML from slot 1; dtLastUpdate and oClientList are
            // not returned.
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteTemplates(string xml, System.Guid[] oClientList, System.DateTime dtLastUpdate, System.AsyncCallback callback, object asyncState) {
            // Inputs go in the same order as the synchronous call: xml, client list, timestamp.
            return this.BeginInvoke("GetQuoteTemplates", new object[] {
                        xml,
                        oClientList,
                        dtLastUpdate}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetQuoteTemplates(System.IAsyncResult asyncResult, out string xml) {
            // Reply layout is code then XML.
            object[] results = this.EndInvoke(asyncResult);
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteTemplatesAsync(string xml, System.Guid[] oClientList, System.DateTime dtLastUpdate) {
            // Forwards all three inputs with no user state.
            this.GetQuoteTemplatesAsync(xml, oClientList, dtLastUpdate, null);
        }
        
        /// <remarks/>
        public void GetQuoteTemplatesAsync(string xml, System.Guid[] oClientList, System.DateTime dtLastUpdate, object userState) {
            // Delegate for template completions, built on first use.
            if ((this.GetQuoteTemplatesOperationCompleted == null)) {
                this.GetQuoteTemplatesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteTemplatesOperationCompleted);
            }
            // Posts the three-element request asynchronously; the result arrives through
            // GetQuoteTemplatesCompleted.
            this.InvokeAsync("GetQuoteTemplates", new object[] {
                        xml,
                        oClientList,
                        dtLastUpdate}, this.GetQuoteTemplatesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards completion data into GetQuoteTemplatesCompletedEventArgs when a handler exists.
        /// </summary>
        private void OnGetQuoteTemplatesOperationCompleted(object arg) {
            if ((this.GetQuoteTemplatesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteTemplatesCompleted(this, new GetQuoteTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDealerCustomerPaymentTerms", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDealerCustomerPaymentTerms(System.Guid UserID, ref string sXML) {
            // UserID is sent by value and sXML by ref; the request array order must match the
            // service signature.
            object[] results = this.Invoke("GetDealerCustomerPaymentTerms", new object[] {
                        UserID,
                        sXML});
            // Only sXML comes back, in slot 1; UserID is not echoed.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDealerCustomerPaymentTerms(System.Guid UserID, string sXML, System.AsyncCallback callback, object asyncState) {
            // Both values are inputs; the returned XML is read with
            // EndGetDealerCustomerPaymentTerms.
            return this.BeginInvoke("GetDealerCustomerPaymentTerms", new object[] {
                        UserID,
                        sXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetDealerCustomerPaymentTerms(System.IAsyncResult asyncResult, out string sXML) {
            // Two-slot reply: code in slot 0, payment terms XML in slot 1.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetDealerCustomerPaymentTermsAsync(System.Guid UserID, string sXML) {
            // Null user state overload.
            this.GetDealerCustomerPaymentTermsAsync(UserID, sXML, null);
        }
        
        /// <remarks/>
        public void GetDealerCustomerPaymentTermsAsync(System.Guid UserID, string sXML, object userState) {
            // One delegate per proxy for this operation's completions.
            if ((this.GetDealerCustomerPaymentTermsOperationCompleted == null)) {
                this.GetDealerCustomerPaymentTermsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDealerCustomerPaymentTermsOperationCompleted);
            }
            // UserID then sXML, same order as the blocking call.
            this.InvokeAsync("GetDealerCustomerPaymentTerms", new object[] {
                        UserID,
                        sXML}, this.GetDealerCustomerPaymentTermsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Subscribers get the payment terms XML and code via the event args.
        /// </summary>
        private void OnGetDealerCustomerPaymentTermsOperationCompleted(object arg) {
            if ((this.GetDealerCustomerPaymentTermsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDealerCustomerPaymentTermsCompleted(this, new GetDealerCustomerPaymentTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDealerCustomerPaymentTermsList", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDealerCustomerPaymentTermsList(System.Guid UserID, ref string sXML) {
            // Same parameter shape as GetDealerCustomerPaymentTerms but calls a distinct service
            // operation.
            object[] results = this.Invoke("GetDealerCustomerPaymentTermsList", new object[] {
                        UserID,
                        sXML});
            // Overwrites the caller's XML with the list returned in slot 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetDealerCustomerPaymentTermsList(System.Guid UserID, string sXML, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start; pair with EndGetDealerCustomerPaymentTermsList.
            return this.BeginInvoke("GetDealerCustomerPaymentTermsList", new object[] {
                        UserID,
                        sXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetDealerCustomerPaymentTermsList(System.IAsyncResult asyncResult, out string sXML) {
            // Completes the list call; rethrows any failure from the remote call.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetDealerCustomerPaymentTermsListAsync(System.Guid UserID, string sXML) {
            // Forwards with no user state.
            this.GetDealerCustomerPaymentTermsListAsync(UserID, sXML, null);
        }
        
        /// <remarks/>
        public void GetDealerCustomerPaymentTermsListAsync(System.Guid UserID, string sXML, object userState) {
            // Separate delegate field so list completions are not confused with single-term
            // completions.
            if ((this.GetDealerCustomerPaymentTermsListOperationCompleted == null)) {
                this.GetDealerCustomerPaymentTermsListOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDealerCustomerPaymentTermsListOperationCompleted);
            }
            // Request array holds UserID and sXML in declaration order.
            this.InvokeAsync("GetDealerCustomerPaymentTermsList", new object[] {
                        UserID,
                        sXML}, this.GetDealerCustomerPaymentTermsListOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetDealerCustomerPaymentTermsListCompleted with the list XML and code.
        /// </summary>
        private void OnGetDealerCustomerPaymentTermsListOperationCompleted(object arg) {
            if ((this.GetDealerCustomerPaymentTermsListCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDealerCustomerPaymentTermsListCompleted(this, new GetDealerCustomerPaymentTermsListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetExcludeDays", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetExcludeDays(ref string sXML) {
            // Ref XML round trip for exclude days: the caller's value is sent and replaced by the
            // reply.
            object[] results = this.Invoke("GetExcludeDays", new object[] {
                        sXML});
            // Slot 1 carries the returned exclude-days XML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetExcludeDays(string sXML, System.AsyncCallback callback, object asyncState) {
            // Sends the XML as input; the reply is obtained through EndGetExcludeDays.
            return this.BeginInvoke("GetExcludeDays", new object[] {
                        sXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetExcludeDays(System.IAsyncResult asyncResult, out string sXML) {
            // Same two-slot reply layout as the synchronous call.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetExcludeDaysAsync(string sXML) {
            // Null user state overload.
            this.GetExcludeDaysAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetExcludeDaysAsync(string sXML, object userState) {
            // Delegate for exclude-days completions, created once.
            if ((this.GetExcludeDaysOperationCompleted == null)) {
                this.GetExcludeDaysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetExcludeDaysOperationCompleted);
            }
            // Single-element request carrying the input XML.
            this.InvokeAsync("GetExcludeDays", new object[] {
                        sXML}, this.GetExcludeDaysOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards results to GetExcludeDaysCompleted subscribers when any are attached.
        /// </summary>
        private void OnGetExcludeDaysOperationCompleted(object arg) {
            if ((this.GetExcludeDaysCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetExcludeDaysCompleted(this, new GetExcludeDaysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDiscountCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDiscountCodes(ref string sXML) {
            // Blocking ref XML round trip; the caller's thread waits for the discount codes.
            object[] results = this.Invoke("GetDiscountCodes", new object[] {
                        sXML});
            // The caller's string is replaced with the XML from slot 1.
            sXML = ((string)(results[1]));
            // Slot 0 carries the service's ReturnCodes result for the discount code request.
            return ((ReturnCodes)(results[0]));
        }
    }
}

#pragma warning restore 1591
