/*
 * Lets callers run a set of remote SOAP web methods as if they were local methods. The methods
 * cover price-key version and type lookups, SKU filter saving and searching, touch-time
 * relationship queries, fax queue reads and writes, and report or plain email sending. Most
 * operations come in three forms: a blocking call, a Begin/End pair and an event-based Async call.
 * Each form packs its arguments into an object array in declaration order and sends it under the
 * operation's method name. The reply comes back as an object array: slot 0 holds the ReturnCodes
 * result and slot 1, where present, the single out or ref value. The event-based forms keep one
 * lazily created callback field per operation and raise that operation's Completed event only when
 * a handler is attached.
 */
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Starts GetCurrentPKVersionForBrands without blocking. pkVersion goes out by value, and
        /// the server's pkVersion comes back only through EndGetCurrentPKVersionForBrands. The
        /// returned IAsyncResult must be handed to that End method to collect the result. callback,
        /// if not null, runs once the reply is in.
        /// </summary>
        public System.IAsyncResult BeginGetCurrentPKVersionForBrands(int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID, System.AsyncCallback callback, object asyncState) {
            // The base class looks up the given name among this class's SOAP-attributed methods
            // and uses that method's signature to serialize the array. The entries must therefore
            // stay in that method's parameter order, or values land in the wrong elements.
            return this.BeginInvoke("GetCurrentPKVersionForBrands", new object[] {
                        pkVersion,
                        brandList,
                        configuratorID,
                        UserID}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes a call started by BeginGetCurrentPKVersionForBrands. EndInvoke waits if the
        /// reply has not arrived yet, and rethrows any SOAP fault or transport error raised during
        /// the call.
        /// </summary>
        public ReturnCodes EndGetCurrentPKVersionForBrands(System.IAsyncResult asyncResult, out int pkVersion) {
            // The reply array is in element order: slot 0 is the return value, then each out or
            // ref value in declaration order. So pkVersion is read from slot 1 and the code from
            // slot 0.
            object[] results = this.EndInvoke(asyncResult);
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState. The base class keys pending event-based calls by their state
        /// object, so a second overlapping call through this overload, while the first is still
        /// running, is rejected. Use the userState overload to run calls side by side.
        /// </summary>
        public void GetCurrentPKVersionForBrandsAsync(int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID) {
            this.GetCurrentPKVersionForBrandsAsync(pkVersion, brandList, configuratorID, UserID, null);
        }

        /// <summary>
        /// The reply is delivered through GetCurrentPKVersionForBrandsCompleted, not a return
        /// value. userState is echoed back on the event arguments so a handler can match a reply to
        /// the call that made it.
        /// </summary>
        public void GetCurrentPKVersionForBrandsAsync(int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID, object userState) {
            // The delegate is created on first use and kept in this field, so every later call on
            // this proxy instance reuses it.
            if ((this.GetCurrentPKVersionForBrandsOperationCompleted == null)) {
                this.GetCurrentPKVersionForBrandsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCurrentPKVersionForBrandsOperationCompleted);
            }
            // InvokeAsync returns at once. The base class posts the completion callback through
            // the synchronization context current when the call began, so in a UI or page context
            // the handler runs on that context rather than on a worker thread.
            this.InvokeAsync("GetCurrentPKVersionForBrands", new object[] {
                        pkVersion,
                        brandList,
                        configuratorID,
                        UserID}, this.GetCurrentPKVersionForBrandsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs for every finished call, including failed and cancelled ones. If no handler is
        /// attached to the Completed event, the outcome, errors included, is dropped without
        /// notice.
        /// </summary>
        private void OnGetCurrentPKVersionForBrandsOperationCompleted(object arg) {
            if ((this.GetCurrentPKVersionForBrandsCompleted != null)) {
                // The base class passes its completion data boxed as object. Its Results array has
                // the same slot layout that EndInvoke returns.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error, Cancelled and UserState are carried over from the base class's arguments,
                // so a handler should check Error and Cancelled before reading the results.
                this.GetCurrentPKVersionForBrandsCompleted(this, new GetCurrentPKVersionForBrandsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// With the InOut header attribute, the ZALDETIASoapHeaderValue member goes out with the
        /// request and is replaced by the header in the reply. The string must name a member of
        /// this class. In document/literal wrapped style the parameter names become the XML element
        /// names, so renaming a parameter changes the message the service receives.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKType", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKType(System.Guid versionID, ref PKTypes PKType) {
            // Blocking call. Invoke waits for the reply and throws a SoapException for a server
            // fault or a WebException for a transport failure, so ReturnCodes covers only outcomes
            // the service reports normally. PKType goes out with its current value.
            object[] results = this.Invoke("GetPKType", new object[] {
                        versionID,
                        PKType});
            // The ref parameter is overwritten only after a successful reply. If Invoke throws,
            // the caller's PKType keeps the value it had.
            PKType = ((PKTypes)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// PKType is passed by value here because the updated value can only be read once the reply
        /// has arrived, through EndGetPKType's out parameter.
        /// </summary>
        public System.IAsyncResult BeginGetPKType(System.Guid versionID, PKTypes PKType, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPKType", new object[] {
                        versionID,
                        PKType}, callback, asyncState);
        }
        
        /// <summary>
        /// Call once per IAsyncResult from BeginGetPKType. EndInvoke blocks until the call finishes
        /// and rethrows any error it raised.
        /// </summary>
        public ReturnCodes EndGetPKType(System.IAsyncResult asyncResult, out PKTypes PKType) {
            object[] results = this.EndInvoke(asyncResult);
            PKType = ((PKTypes)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. As with the other operations, overlapping calls need distinct
        /// userState values.
        /// </summary>
        public void GetPKTypeAsync(System.Guid versionID, PKTypes PKType) {
            this.GetPKTypeAsync(versionID, PKType, null);
        }

        /// <summary>
        /// The PKType given here is only the value sent to the service. The updated value arrives
        /// on the GetPKTypeCompleted event arguments.
        /// </summary>
        public void GetPKTypeAsync(System.Guid versionID, PKTypes PKType, object userState) {
            // Built once, then reused for each later GetPKType call on this instance.
            if ((this.GetPKTypeOperationCompleted == null)) {
                this.GetPKTypeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKTypeOperationCompleted);
            }
            this.InvokeAsync("GetPKType", new object[] {
                        versionID,
                        PKType}, this.GetPKTypeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the finished call to GetPKType subscribers. With none attached, the result and
        /// any error are discarded.
        /// </summary>
        private void OnGetPKTypeOperationCompleted(object arg) {
            if ((this.GetPKTypeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPKTypeCompleted(this, new GetPKTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The action string is sent as the SOAPAction HTTP header, which the service can use to
        /// pick the method, so it has to match the service's contract for
        /// SaveSKUFilteringInformation.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSKUFilteringInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveSKUFilteringInformation(string lineitemmasters, System.Guid ClientID, System.Guid CompanyID, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4) {
            // Blocking save. lineitemmasters and the four filter strings are sent exactly as
            // given, with no checks in this method; ClientID and CompanyID travel as Guid values.
            object[] results = this.Invoke("SaveSKUFilteringInformation", new object[] {
                        lineitemmasters,
                        ClientID,
                        CompanyID,
                        FilterOption1,
                        FilterOption2,
                        FilterOption3,
                        FilterOption4});
            // The reply carries nothing but the return code, so that code is the only confirmation
            // the save took effect.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Same seven values in the same order as the blocking form, followed by callback and
        /// asyncState. The code is read later with EndSaveSKUFilteringInformation.
        /// </summary>
        public System.IAsyncResult BeginSaveSKUFilteringInformation(string lineitemmasters, System.Guid ClientID, System.Guid CompanyID, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SaveSKUFilteringInformation", new object[] {
                        lineitemmasters,
                        ClientID,
                        CompanyID,
                        FilterOption1,
                        FilterOption2,
                        FilterOption3,
                        FilterOption4}, callback, asyncState);
        }
        
        /// <summary>
        /// With no out values, only slot 0 is unpacked. EndInvoke still rethrows any fault from the
        /// call.
        /// </summary>
        public ReturnCodes EndSaveSKUFilteringInformation(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. Overlapping saves through it are rejected by the base class,
        /// since they would share the same state key.
        /// </summary>
        public void SaveSKUFilteringInformationAsync(string lineitemmasters, System.Guid ClientID, System.Guid CompanyID, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4) {
            this.SaveSKUFilteringInformationAsync(lineitemmasters, ClientID, CompanyID, FilterOption1, FilterOption2, FilterOption3, FilterOption4, null);
        }
        
        /// <summary>
        /// Completion raises SaveSKUFilteringInformationCompleted with the return code in its
        /// arguments, and userState echoed back for matching.
        /// </summary>
        public void SaveSKUFilteringInformationAsync(string lineitemmasters, System.Guid ClientID, System.Guid CompanyID, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, object userState) {
            // Lazily created, shared completion delegate for this operation.
            if ((this.SaveSKUFilteringInformationOperationCompleted == null)) {
                this.SaveSKUFilteringInformationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveSKUFilteringInformationOperationCompleted);
            }
            this.InvokeAsync("SaveSKUFilteringInformation", new object[] {
                        lineitemmasters,
                        ClientID,
                        CompanyID,
                        FilterOption1,
                        FilterOption2,
                        FilterOption3,
                        FilterOption4}, this.SaveSKUFilteringInformationOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SaveSKUFilteringInformationCompleted if any handler is attached; otherwise the
        /// outcome is lost.
        /// </summary>
        private void OnSaveSKUFilteringInformationOperationCompleted(object arg) {
            if ((this.SaveSKUFilteringInformationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveSKUFilteringInformationCompleted(this, new SaveSKUFilteringInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// SOAP header and action binding for the SKU search. The action must match the service's
        /// entry for FindProductBuilderSKURecords.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FindProductBuilderSKURecords", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FindProductBuilderSKURecords(System.Guid ClientID, System.Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description, out string RecordsSerialized) {
            // Eight search values go out in declaration order. The matching records come back as
            // one serialized string rather than typed objects, so the caller must decode
            // RecordsSerialized in the format the service uses.
            object[] results = this.Invoke("FindProductBuilderSKURecords", new object[] {
                        ClientID,
                        CompanyID,
                        SKUIdentifier,
                        FilterOption1,
                        FilterOption2,
                        FilterOption3,
                        FilterOption4,
                        Description});
            // Slot 1 holds the serialized records. A reply that omits that element yields null
            // here, so callers should check before decoding.
            RecordsSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form of the search. RecordsSerialized is not a parameter here because it only
        /// exists once the reply arrives.
        /// </summary>
        public System.IAsyncResult BeginFindProductBuilderSKURecords(System.Guid ClientID, System.Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("FindProductBuilderSKURecords", new object[] {
                        ClientID,
                        CompanyID,
                        SKUIdentifier,
                        FilterOption1,
                        FilterOption2,
                        FilterOption3,
                        FilterOption4,
                        Description}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the search if needed, rethrows its errors, and hands back the serialized
        /// records and the code.
        /// </summary>
        public ReturnCodes EndFindProductBuilderSKURecords(System.IAsyncResult asyncResult, out string RecordsSerialized) {
            object[] results = this.EndInvoke(asyncResult);
            RecordsSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. Only one such search may be pending at a time.
        /// </summary>
        public void FindProductBuilderSKURecordsAsync(System.Guid ClientID, System.Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description) {
            this.FindProductBuilderSKURecordsAsync(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description, null);
        }
        
        /// <summary>
        /// Results arrive through FindProductBuilderSKURecordsCompleted. The serialized records are
        /// read from its arguments, not returned here.
        /// </summary>
        public void FindProductBuilderSKURecordsAsync(System.Guid ClientID, System.Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description, object userState) {
            // Completion delegate created on the first async search and kept for reuse.
            if ((this.FindProductBuilderSKURecordsOperationCompleted == null)) {
                this.FindProductBuilderSKURecordsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFindProductBuilderSKURecordsOperationCompleted);
            }
            this.InvokeAsync("FindProductBuilderSKURecords", new object[] {
                        ClientID,
                        CompanyID,
                        SKUIdentifier,
                        FilterOption1,
                        FilterOption2,
                        FilterOption3,
                        FilterOption4,
                        Description}, this.FindProductBuilderSKURecordsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Hands the finished search to subscribers. Without a handler attached, both records and
        /// errors are dropped.
        /// </summary>
        private void OnFindProductBuilderSKURecordsOperationCompleted(object arg) {
            if ((this.FindProductBuilderSKURecordsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.FindProductBuilderSKURecordsCompleted(this, new FindProductBuilderSKURecordsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for GetTouchTimeComponentRelationships: the same header exchange as the other
        /// operations, with its own action string.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeComponentRelationships", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeComponentRelationships(int serviceID, int problemID, out string xml) {
            // Two integer keys go out. The relationships come back as an XML string in xml, which
            // this method passes on without parsing or checking.
            object[] results = this.Invoke("GetTouchTimeComponentRelationships", new object[] {
                        serviceID,
                        problemID});
            // Slot 1 is the XML text. It may be null if the reply leaves the element out.
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form: only the two keys are sent, and the XML is read through
        /// EndGetTouchTimeComponentRelationships.
        /// </summary>
        public System.IAsyncResult BeginGetTouchTimeComponentRelationships(int serviceID, int problemID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTimeComponentRelationships", new object[] {
                        serviceID,
                        problemID}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the reply is in if the call is still running, then returns the XML text and
        /// the code. Faults raised during the call are rethrown here.
        /// </summary>
        public ReturnCodes EndGetTouchTimeComponentRelationships(System.IAsyncResult asyncResult, out string xml) {
            object[] results = this.EndInvoke(asyncResult);
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. Concurrent calls need the userState overload with distinct
        /// values.
        /// </summary>
        public void GetTouchTimeComponentRelationshipsAsync(int serviceID, int problemID) {
            this.GetTouchTimeComponentRelationshipsAsync(serviceID, problemID, null);
        }
        
        /// <summary>
        /// The XML result is delivered on GetTouchTimeComponentRelationshipsCompleted's arguments
        /// together with the echoed userState.
        /// </summary>
        public void GetTouchTimeComponentRelationshipsAsync(int serviceID, int problemID, object userState) {
            // One delegate per proxy instance, created on first use.
            if ((this.GetTouchTimeComponentRelationshipsOperationCompleted == null)) {
                this.GetTouchTimeComponentRelationshipsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeComponentRelationshipsOperationCompleted);
            }
            this.InvokeAsync("GetTouchTimeComponentRelationships", new object[] {
                        serviceID,
                        problemID}, this.GetTouchTimeComponentRelationshipsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises the completion event only when a handler is attached.
        /// </summary>
        private void OnGetTouchTimeComponentRelationshipsOperationCompleted(object arg) {
            if ((this.GetTouchTimeComponentRelationshipsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeComponentRelationshipsCompleted(this, new GetTouchTimeComponentRelationshipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for SaveFaxQueueData. Like every operation here, it sends and receives the
        /// shared header member.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveFaxQueueData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveFaxQueueData(long[] arKeys, string SerializedFaxQueueData) {
            // The key array and the serialized fax queue payload go out together in one request.
            // Only a return code comes back.
            object[] results = this.Invoke("SaveFaxQueueData", new object[] {
                        arKeys,
                        SerializedFaxQueueData});
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form with the same two values. The code is read with EndSaveFaxQueueData.
        /// </summary>
        public System.IAsyncResult BeginSaveFaxQueueData(long[] arKeys, string SerializedFaxQueueData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SaveFaxQueueData", new object[] {
                        arKeys,
                        SerializedFaxQueueData}, callback, asyncState);
        }
        
        /// <summary>
        /// Only the return code is unpacked, and any fault from the call is rethrown by EndInvoke.
        /// </summary>
        public ReturnCodes EndSaveFaxQueueData(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. A second overlapping save through it is rejected.
        /// </summary>
        public void SaveFaxQueueDataAsync(long[] arKeys, string SerializedFaxQueueData) {
            this.SaveFaxQueueDataAsync(arKeys, SerializedFaxQueueData, null);
        }
        
        /// <summary>
        /// Completion raises SaveFaxQueueDataCompleted with the code. userState lets a handler tell
        /// several pending saves apart.
        /// </summary>
        public void SaveFaxQueueDataAsync(long[] arKeys, string SerializedFaxQueueData, object userState) {
            // Completion delegate, created once and reused.
            if ((this.SaveFaxQueueDataOperationCompleted == null)) {
                this.SaveFaxQueueDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveFaxQueueDataOperationCompleted);
            }
            this.InvokeAsync("SaveFaxQueueData", new object[] {
                        arKeys,
                        SerializedFaxQueueData}, this.SaveFaxQueueDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// With no subscriber attached, the save's outcome is discarded.
        /// </summary>
        private void OnSaveFaxQueueDataOperationCompleted(object arg) {
            if ((this.SaveFaxQueueDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveFaxQueueDataCompleted(this, new SaveFaxQueueDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for GetFaxQueueForDisplay, using the same header exchange.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFaxQueueForDisplay", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetFaxQueueForDisplay(System.Guid QuoteID, FaxStatuses Status, out string SerializedFaxQueueForDisplay) {
            // QuoteID and the FaxStatuses value select the entries. The list comes back as one
            // serialized string, to be decoded by the caller.
            object[] results = this.Invoke("GetFaxQueueForDisplay", new object[] {
                        QuoteID,
                        Status});
            // Slot 1 carries the serialized list. It is null if the reply omits it.
            SerializedFaxQueueForDisplay = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form. The list is read later through EndGetFaxQueueForDisplay's out parameter.
        /// </summary>
        public System.IAsyncResult BeginGetFaxQueueForDisplay(System.Guid QuoteID, FaxStatuses Status, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetFaxQueueForDisplay", new object[] {
                        QuoteID,
                        Status}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the reply when needed, rethrows any fault, and returns the list text with the
        /// code.
        /// </summary>
        public ReturnCodes EndGetFaxQueueForDisplay(System.IAsyncResult asyncResult, out string SerializedFaxQueueForDisplay) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedFaxQueueForDisplay = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload, limited to one pending call at a time.
        /// </summary>
        public void GetFaxQueueForDisplayAsync(System.Guid QuoteID, FaxStatuses Status) {
            this.GetFaxQueueForDisplayAsync(QuoteID, Status, null);
        }
        
        /// <summary>
        /// The serialized list arrives on GetFaxQueueForDisplayCompleted's arguments.
        /// </summary>
        public void GetFaxQueueForDisplayAsync(System.Guid QuoteID, FaxStatuses Status, object userState) {
            // Shared completion delegate, built on the first async call.
            if ((this.GetFaxQueueForDisplayOperationCompleted == null)) {
                this.GetFaxQueueForDisplayOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetFaxQueueForDisplayOperationCompleted);
            }
            this.InvokeAsync("GetFaxQueueForDisplay", new object[] {
                        QuoteID,
                        Status}, this.GetFaxQueueForDisplayOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the result to subscribers, or drops it if there are none.
        /// </summary>
        private void OnGetFaxQueueForDisplayOperationCompleted(object arg) {
            if ((this.GetFaxQueueForDisplayCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetFaxQueueForDisplayCompleted(this, new GetFaxQueueForDisplayCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for PreChunkFaxQueueData, which exchanges the shared header like the others.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PreChunkFaxQueueData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes PreChunkFaxQueueData(System.Guid FaxQueueID, ref System.Guid[] Keys, System.Guid userID, System.Guid machineID) {
            // Keys goes out with its current contents and is then replaced by the array from the
            // reply. The caller's variable can therefore end up pointing at an array of a
            // different length, or at null. The original array object is not changed in place.
            object[] results = this.Invoke("PreChunkFaxQueueData", new object[] {
                        FaxQueueID,
                        Keys,
                        userID,
                        machineID});
            // Assigned only after Invoke returns normally, so a thrown fault leaves the caller's
            // Keys reference as it was.
            Keys = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Keys is passed by value here. The array from the reply is read through
        /// EndPreChunkFaxQueueData.
        /// </summary>
        public System.IAsyncResult BeginPreChunkFaxQueueData(System.Guid FaxQueueID, System.Guid[] Keys, System.Guid userID, System.Guid machineID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PreChunkFaxQueueData", new object[] {
                        FaxQueueID,
                        Keys,
                        userID,
                        machineID}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the service's key array and the code, after waiting for and rethrowing from the
        /// call as needed.
        /// </summary>
        public ReturnCodes EndPreChunkFaxQueueData(System.IAsyncResult asyncResult, out System.Guid[] Keys) {
            object[] results = this.EndInvoke(asyncResult);
            Keys = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. Overlapping calls through it are rejected.
        /// </summary>
        public void PreChunkFaxQueueDataAsync(System.Guid FaxQueueID, System.Guid[] Keys, System.Guid userID, System.Guid machineID) {
            this.PreChunkFaxQueueDataAsync(FaxQueueID, Keys, userID, machineID, null);
        }
        
        /// <summary>
        /// The new key array is delivered on PreChunkFaxQueueDataCompleted's arguments. The array
        /// passed here is only the value sent.
        /// </summary>
        public void PreChunkFaxQueueDataAsync(System.Guid FaxQueueID, System.Guid[] Keys, System.Guid userID, System.Guid machineID, object userState) {
            // Completion delegate created once per instance.
            if ((this.PreChunkFaxQueueDataOperationCompleted == null)) {
                this.PreChunkFaxQueueDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPreChunkFaxQueueDataOperationCompleted);
            }
            this.InvokeAsync("PreChunkFaxQueueData", new object[] {
                        FaxQueueID,
                        Keys,
                        userID,
                        machineID}, this.PreChunkFaxQueueDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises PreChunkFaxQueueDataCompleted when subscribed; otherwise the keys and any error
        /// are lost.
        /// </summary>
        private void OnPreChunkFaxQueueDataOperationCompleted(object arg) {
            if ((this.PreChunkFaxQueueDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PreChunkFaxQueueDataCompleted(this, new PreChunkFaxQueueDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for GetFaxQueueDataWithoutFaxData, with the shared header exchange.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFaxQueueDataWithoutFaxData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetFaxQueueDataWithoutFaxData(System.Guid FaxQueueID, ref string SerializedFaxQueueData) {
            // Whatever the caller holds in SerializedFaxQueueData is sent along with FaxQueueID,
            // then overwritten by the reply's value. A large value passed in therefore adds to the
            // request for no gain in this method.
            object[] results = this.Invoke("GetFaxQueueDataWithoutFaxData", new object[] {
                        FaxQueueID,
                        SerializedFaxQueueData});
            // Overwritten only on a normal reply. If Invoke throws, the caller's string is left
            // unchanged.
            SerializedFaxQueueData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form. The string given here is only sent, and the reply's value comes from
        /// EndGetFaxQueueDataWithoutFaxData.
        /// </summary>
        public System.IAsyncResult BeginGetFaxQueueDataWithoutFaxData(System.Guid FaxQueueID, string SerializedFaxQueueData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetFaxQueueDataWithoutFaxData", new object[] {
                        FaxQueueID,
                        SerializedFaxQueueData}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the service's serialized data and the code. Faults raised during the call are
        /// rethrown here.
        /// </summary>
        public ReturnCodes EndGetFaxQueueDataWithoutFaxData(System.IAsyncResult asyncResult, out string SerializedFaxQueueData) {
            object[] results = this.EndInvoke(asyncResult);
            SerializedFaxQueueData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload, one pending call at a time.
        /// </summary>
        public void GetFaxQueueDataWithoutFaxDataAsync(System.Guid FaxQueueID, string SerializedFaxQueueData) {
            this.GetFaxQueueDataWithoutFaxDataAsync(FaxQueueID, SerializedFaxQueueData, null);
        }
        
        /// <summary>
        /// The reply's serialized data is read from GetFaxQueueDataWithoutFaxDataCompleted's
        /// arguments.
        /// </summary>
        public void GetFaxQueueDataWithoutFaxDataAsync(System.Guid FaxQueueID, string SerializedFaxQueueData, object userState) {
            // Completion delegate, built on first use and reused.
            if ((this.GetFaxQueueDataWithoutFaxDataOperationCompleted == null)) {
                this.GetFaxQueueDataWithoutFaxDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetFaxQueueDataWithoutFaxDataOperationCompleted);
            }
            this.InvokeAsync("GetFaxQueueDataWithoutFaxData", new object[] {
                        FaxQueueID,
                        SerializedFaxQueueData}, this.GetFaxQueueDataWithoutFaxDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Dispatches to subscribers. With none attached, the outcome is discarded.
        /// </summary>
        private void OnGetFaxQueueDataWithoutFaxDataOperationCompleted(object arg) {
            if ((this.GetFaxQueueDataWithoutFaxDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetFaxQueueDataWithoutFaxDataCompleted(this, new GetFaxQueueDataWithoutFaxDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for SendReportEmail, including the shared header exchange.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendReportEmail", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SendReportEmail(System.Guid QuoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sReportName, string sReportOptionsXML, System.Guid submittedByUserID, ref string sErrorMessage) {
            // Forwards the nine values in order. The report is named by sReportName and configured
            // by the XML text in sReportOptionsXML, and this method builds neither. sErrorMessage
            // is sent with its current value, and the reply's text replaces it so callers can read
            // it alongside the code.
            object[] results = this.Invoke("SendReportEmail", new object[] {
                        QuoteID,
                        sSubject,
                        sEmailAddress,
                        sFromEmail,
                        sEmailMessage,
                        sReportName,
                        sReportOptionsXML,
                        submittedByUserID,
                        sErrorMessage});
            // The error text from slot 1 is written back only on a normal reply. A thrown fault
            // leaves the caller's sErrorMessage unchanged.
            sErrorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form. sErrorMessage is sent by value, and the reply's text is read through
        /// EndSendReportEmail.
        /// </summary>
        public System.IAsyncResult BeginSendReportEmail(System.Guid QuoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sReportName, string sReportOptionsXML, System.Guid submittedByUserID, string sErrorMessage, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SendReportEmail", new object[] {
                        QuoteID,
                        sSubject,
                        sEmailAddress,
                        sFromEmail,
                        sEmailMessage,
                        sReportName,
                        sReportOptionsXML,
                        submittedByUserID,
                        sErrorMessage}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the send if needed, rethrows any fault, and returns the service's error text
        /// with the code.
        /// </summary>
        public ReturnCodes EndSendReportEmail(System.IAsyncResult asyncResult, out string sErrorMessage) {
            object[] results = this.EndInvoke(asyncResult);
            sErrorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. A second send through it while one is pending is rejected.
        /// </summary>
        public void SendReportEmailAsync(System.Guid QuoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sReportName, string sReportOptionsXML, System.Guid submittedByUserID, string sErrorMessage) {
            this.SendReportEmailAsync(QuoteID, sSubject, sEmailAddress, sFromEmail, sEmailMessage, sReportName, sReportOptionsXML, submittedByUserID, sErrorMessage, null);
        }
        
        /// <summary>
        /// The error text and code arrive on SendReportEmailCompleted's arguments. userState
        /// identifies which send finished.
        /// </summary>
        public void SendReportEmailAsync(System.Guid QuoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sReportName, string sReportOptionsXML, System.Guid submittedByUserID, string sErrorMessage, object userState) {
            // Completion delegate created on the first async send.
            if ((this.SendReportEmailOperationCompleted == null)) {
                this.SendReportEmailOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSendReportEmailOperationCompleted);
            }
            this.InvokeAsync("SendReportEmail", new object[] {
                        QuoteID,
                        sSubject,
                        sEmailAddress,
                        sFromEmail,
                        sEmailMessage,
                        sReportName,
                        sReportOptionsXML,
                        submittedByUserID,
                        sErrorMessage}, this.SendReportEmailOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SendReportEmailCompleted when subscribed; otherwise the result and any error are
        /// dropped.
        /// </summary>
        private void OnSendReportEmailOperationCompleted(object arg) {
            if ((this.SendReportEmailCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SendReportEmailCompleted(this, new SendReportEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Binding for SendEmailMessage, with the shared header exchange.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendEmailMessage", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SendEmailMessage(string quoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, ref string sErrorMessage) {
            // Unlike SendReportEmail, quoteID is a string here rather than a Guid, so the caller
            // chooses its text form. No report is named; only subject, addresses and body are
            // sent. sErrorMessage goes out and is replaced by the reply's text.
            object[] results = this.Invoke("SendEmailMessage", new object[] {
                        quoteID,
                        sSubject,
                        sEmailAddress,
                        sFromEmail,
                        sEmailMessage,
                        sErrorMessage});
            // Set from slot 1 only after a normal reply, so a thrown fault keeps the caller's
            // text.
            sErrorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begin form with the same six values. The error text is collected by EndSendEmailMessage.
        /// </summary>
        public System.IAsyncResult BeginSendEmailMessage(string quoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sErrorMessage, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SendEmailMessage", new object[] {
                        quoteID,
                        sSubject,
                        sEmailAddress,
                        sFromEmail,
                        sEmailMessage,
                        sErrorMessage}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the reply's error text and code after waiting for the call and rethrowing any
        /// fault it raised.
        /// </summary>
        public ReturnCodes EndSendEmailMessage(System.IAsyncResult asyncResult, out string sErrorMessage) {
            object[] results = this.EndInvoke(asyncResult);
            sErrorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload. Overlapping sends need the userState overload with distinct
        /// values.
        /// </summary>
        public void SendEmailMessageAsync(string quoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sErrorMessage) {
            this.SendEmailMessageAsync(quoteID, sSubject, sEmailAddress, sFromEmail, sEmailMessage, sErrorMessage, null);
        }
        
        /// <summary>
        /// Completion raises SendEmailMessageCompleted, carrying the error text, code and echoed
        /// userState.
        /// </summary>
        public void SendEmailMessageAsync(string quoteID, string sSubject, string sEmailAddress, string sFromEmail, string sEmailMessage, string sErrorMessage, object userState) {
            // Shared completion delegate for this operation, created once.
            if ((this.SendEmailMessageOperationCompleted == null)) {
                this.SendEmailMessageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSendEmailMessageOperationCompleted);
            }
            this.InvokeAsync("SendEmailMessage", new object[] {
                        quoteID,
                        sSubject,
                        sEmailAddress,
                        sFromEmail,
                        sEmailMessage,
                        sErrorMessage}, this.SendEmailMessageOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the finished send to subscribers. With no handler attached, its outcome is
        /// discarded.
        /// </summary>
        private void OnSendEmailMessageOperationCompleted(object arg) {
            if ((this.SendEmailMessageCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SendEmailMessageCompleted(this, new SendEmailMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
