/*
 * A client proxy that calls operations on a remote SOAP web service over HTTP. It covers filter
 * rules, quote print headers, global settings, pricing profiles, locks, user groups and discounts,
 * and user authentication. Most operations come in four shapes: a blocking call, a Begin/End pair,
 * and an event-based Async call whose result arrives through a Completed event. Every call reads
 * an object[] in which slot 0 is the method's return value and later slots are its ref and out
 * values in declared order. Three operations carry the ZALDETIASoapHeaderValue SOAP header in both
 * directions. Each instance also holds one lazily created completion callback per Async operation.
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
        private void OnGetTranslatedPrefsGlobalChangesOperationCompleted(object arg) {
            // A completed Async call reaches its caller only through this event. With no
            // subscriber, its return code, its output values and any exception it raised are all
            // dropped.
            if ((this.GetTranslatedPrefsGlobalChangesCompleted != null)) {
                // InvokeAsync passes an InvokeCompletedEventArgs as the callback state. Results
                // holds the return code first and then the output values, alongside Error,
                // Cancelled and the caller's UserState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The proxy itself is the sender, so one handler attached to several proxies can
                // tell them apart. The four pieces are handed to the typed args unchanged.
                this.GetTranslatedPrefsGlobalChangesCompleted(this, new GetTranslatedPrefsGlobalChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetBrandVersionFilteringRules", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetBrandVersionFilteringRules(ref string sBrandVersionFilteringRulesXML, System.Guid[] oClientList, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] System.Nullable<int> RuleType) {
            // Invoke finds the operation's metadata by this method name, so the string must match
            // the method's own name. The array must also list the in and ref parameters in
            // declared order. A RuleType of null is sent as an element marked nil, because of
            // IsNullable=true, rather than being left out. The call blocks until the response
            // arrives, and a SOAP fault comes back as a thrown SoapException.
            object[] results = this.Invoke("GetBrandVersionFilteringRules", new object[] {
                        sBrandVersionFilteringRulesXML,
                        oClientList,
                        RuleType});
            // Slot 1 is the ref string as returned by the service, and it replaces whatever the
            // caller sent. If Invoke throws, this line never runs and the caller's string keeps
            // its original value.
            sBrandVersionFilteringRulesXML = ((string)(results[1]));
            // The status travels only as this returned code. A non-success ReturnCodes value
            // raises no exception here, so callers must check it themselves.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetBrandVersionFilteringRules(string sBrandVersionFilteringRulesXML, System.Guid[] oClientList, System.Nullable<int> RuleType, System.AsyncCallback callback, object asyncState) {
            // The ref string is passed here by value because its updated copy can only be read
            // back in EndGetBrandVersionFilteringRules. The callback runs on a worker thread when
            // the response is in.
            return this.BeginInvoke("GetBrandVersionFilteringRules", new object[] {
                        sBrandVersionFilteringRulesXML,
                        oClientList,
                        RuleType}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetBrandVersionFilteringRules(System.IAsyncResult asyncResult, out string sBrandVersionFilteringRulesXML) {
            // EndInvoke waits if the request is still running and rethrows any failure it hit. It
            // needs the IAsyncResult returned by the matching Begin call on this same instance.
            object[] results = this.EndInvoke(asyncResult);
            // This uses the same slot layout as the blocking call, so the ref value becomes an out
            // value here.
            sBrandVersionFilteringRulesXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetBrandVersionFilteringRulesAsync(string sBrandVersionFilteringRulesXML, System.Guid[] oClientList, System.Nullable<int> RuleType) {
            // A null userState means the completion event cannot tell this call apart from others
            // running at the same time on the same proxy.
            this.GetBrandVersionFilteringRulesAsync(sBrandVersionFilteringRulesXML, oClientList, RuleType, null);
        }
        
        /// <remarks/>
        public void GetBrandVersionFilteringRulesAsync(string sBrandVersionFilteringRulesXML, System.Guid[] oClientList, System.Nullable<int> RuleType, object userState) {
            // The callback delegate is created on the first Async call and reused after that, so
            // repeated calls allocate no new delegate.
            if ((this.GetBrandVersionFilteringRulesOperationCompleted == null)) {
                this.GetBrandVersionFilteringRulesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetBrandVersionFilteringRulesOperationCompleted);
            }
            // InvokeAsync returns at once. The completion handler is posted to the synchronization
            // context that is current at this moment, such as a UI thread, and userState is echoed
            // back in the event args.
            this.InvokeAsync("GetBrandVersionFilteringRules", new object[] {
                        sBrandVersionFilteringRulesXML,
                        oClientList,
                        RuleType}, this.GetBrandVersionFilteringRulesOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetBrandVersionFilteringRulesOperationCompleted(object arg) {
            // Like every handler here, this one raises its event on the context captured when the
            // Async call started, not on the network thread.
            if ((this.GetBrandVersionFilteringRulesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetBrandVersionFilteringRulesCompleted(this, new GetBrandVersionFilteringRulesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCentralizedProductFilterRuleVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCentralizedProductFilterRuleVersions(System.Guid UserID, out string sVersionXML) {
            // Only UserID goes into the request. The out string has no entry in the request array,
            // yet it still arrives at slot 1 of the response.
            object[] results = this.Invoke("GetCentralizedProductFilterRuleVersions", new object[] {
                        UserID});
            // The version list is handed back as a raw XML string; the proxy does not parse it.
            sVersionXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCentralizedProductFilterRuleVersions(System.Guid UserID, System.AsyncCallback callback, object asyncState) {
            // There is no out argument here; the version XML can only be collected through
            // EndGetCentralizedProductFilterRuleVersions.
            return this.BeginInvoke("GetCentralizedProductFilterRuleVersions", new object[] {
                        UserID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetCentralizedProductFilterRuleVersions(System.IAsyncResult asyncResult, out string sVersionXML) {
            // If Begin's callback calls this, it returns at once, because the operation is already
            // complete by then.
            object[] results = this.EndInvoke(asyncResult);
            sVersionXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetCentralizedProductFilterRuleVersionsAsync(System.Guid UserID) {
            // This overload forwards with a null userState, so it carries no tag to tell it apart
            // from other calls.
            this.GetCentralizedProductFilterRuleVersionsAsync(UserID, null);
        }
        
        /// <remarks/>
        public void GetCentralizedProductFilterRuleVersionsAsync(System.Guid UserID, object userState) {
            // The delegate field is checked and set without a lock, so two threads starting at
            // once may each create one. Either delegate points at the same handler.
            if ((this.GetCentralizedProductFilterRuleVersionsOperationCompleted == null)) {
                this.GetCentralizedProductFilterRuleVersionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCentralizedProductFilterRuleVersionsOperationCompleted);
            }
            // The single UserID argument is wrapped in a one-element array, matching the request
            // that the blocking overload sends.
            this.InvokeAsync("GetCentralizedProductFilterRuleVersions", new object[] {
                        UserID}, this.GetCentralizedProductFilterRuleVersionsOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetCentralizedProductFilterRuleVersionsOperationCompleted(object arg) {
            // Without a subscriber, the version XML from this call is simply lost.
            if ((this.GetCentralizedProductFilterRuleVersionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCentralizedProductFilterRuleVersionsCompleted(this, new GetCentralizedProductFilterRuleVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserQuotePrintHeaderLastUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserQuotePrintHeaderLastUpdate(System.Guid userid, ref System.DateTime lastupdate) {
            // The ref DateTime is sent as part of the request and also comes back in the response.
            // Both userid and lastupdate must stay in this order, because the serializer maps
            // values to parameters by position.
            object[] results = this.Invoke("GetUserQuotePrintHeaderLastUpdate", new object[] {
                        userid,
                        lastupdate});
            // Slot 1 is unboxed to DateTime and overwrites the caller's variable, so the value
            // passed in does not survive a successful call.
            lastupdate = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserQuotePrintHeaderLastUpdate(System.Guid userid, System.DateTime lastupdate, System.AsyncCallback callback, object asyncState) {
            // The DateTime is copied into the request here; the service's updated value is only
            // available from EndGetUserQuotePrintHeaderLastUpdate.
            return this.BeginInvoke("GetUserQuotePrintHeaderLastUpdate", new object[] {
                        userid,
                        lastupdate}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserQuotePrintHeaderLastUpdate(System.IAsyncResult asyncResult, out System.DateTime lastupdate) {
            // The End method has no ref parameter, so the returned timestamp is exposed as an out
            // value.
            object[] results = this.EndInvoke(asyncResult);
            lastupdate = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserQuotePrintHeaderLastUpdateAsync(System.Guid userid, System.DateTime lastupdate) {
            // Forwards with a null userState.
            this.GetUserQuotePrintHeaderLastUpdateAsync(userid, lastupdate, null);
        }
        
        /// <remarks/>
        public void GetUserQuotePrintHeaderLastUpdateAsync(System.Guid userid, System.DateTime lastupdate, object userState) {
            // The callback is created lazily, as with every other Async operation in this class.
            if ((this.GetUserQuotePrintHeaderLastUpdateOperationCompleted == null)) {
                this.GetUserQuotePrintHeaderLastUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserQuotePrintHeaderLastUpdateOperationCompleted);
            }
            // Unlike the blocking call, this overload leaves the caller's lastupdate unchanged;
            // the new value is only reachable from the completion event args.
            this.InvokeAsync("GetUserQuotePrintHeaderLastUpdate", new object[] {
                        userid,
                        lastupdate}, this.GetUserQuotePrintHeaderLastUpdateOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetUserQuotePrintHeaderLastUpdateOperationCompleted(object arg) {
            // The completed args receive the full Results array, which includes both the return
            // code and the updated DateTime.
            if ((this.GetUserQuotePrintHeaderLastUpdateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserQuotePrintHeaderLastUpdateCompleted(this, new GetUserQuotePrintHeaderLastUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuotePrintHeaders", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuotePrintHeaders(System.Guid UserID, bool IncludeAssignedHeader, ref string sQuotePrintHeadersXML) {
            // Three values are sent in declared order: UserID, the IncludeAssignedHeader flag, and
            // the ref XML string. Swapping array entries would attach values to the wrong request
            // elements.
            object[] results = this.Invoke("GetQuotePrintHeaders", new object[] {
                        UserID,
                        IncludeAssignedHeader,
                        sQuotePrintHeadersXML});
            // The headers XML returned by the service replaces the string the caller passed in.
            sQuotePrintHeadersXML = ((string)(results[1]));
            // The ReturnCodes status comes from slot 0 and is returned without being checked.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuotePrintHeaders(System.Guid UserID, bool IncludeAssignedHeader, string sQuotePrintHeadersXML, System.AsyncCallback callback, object asyncState) {
            // The string goes out as part of the request here; its replacement is read in
            // EndGetQuotePrintHeaders.
            return this.BeginInvoke("GetQuotePrintHeaders", new object[] {
                        UserID,
                        IncludeAssignedHeader,
                        sQuotePrintHeadersXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuotePrintHeaders(System.IAsyncResult asyncResult, out string sQuotePrintHeadersXML) {
            // EndInvoke must get the IAsyncResult that BeginGetQuotePrintHeaders returned, and it
            // rethrows any transport or SOAP error.
            object[] results = this.EndInvoke(asyncResult);
            sQuotePrintHeadersXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuotePrintHeadersAsync(System.Guid UserID, bool IncludeAssignedHeader, string sQuotePrintHeadersXML) {
            // Forwards with a null userState.
            this.GetQuotePrintHeadersAsync(UserID, IncludeAssignedHeader, sQuotePrintHeadersXML, null);
        }
        
        /// <remarks/>
        public void GetQuotePrintHeadersAsync(System.Guid UserID, bool IncludeAssignedHeader, string sQuotePrintHeadersXML, object userState) {
            // As with the other Async operations, one delegate per instance serves every call to
            // this operation.
            if ((this.GetQuotePrintHeadersOperationCompleted == null)) {
                this.GetQuotePrintHeadersOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuotePrintHeadersOperationCompleted);
            }
            // The caller's string is sent, but the returned XML is only delivered through
            // GetQuotePrintHeadersCompleted.
            this.InvokeAsync("GetQuotePrintHeaders", new object[] {
                        UserID,
                        IncludeAssignedHeader,
                        sQuotePrintHeadersXML}, this.GetQuotePrintHeadersOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetQuotePrintHeadersOperationCompleted(object arg) {
            // If nothing is subscribed, the returned headers XML is discarded.
            if ((this.GetQuotePrintHeadersCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuotePrintHeadersCompleted(this, new GetQuotePrintHeadersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetGlobalSettings", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetGlobalSettings(out string GlobalSettingsXML) {
            // An empty argument array still produces a wrapped request element named after the
            // operation; it simply has no child parameters.
            object[] results = this.Invoke("GetGlobalSettings", new object[0]);
            // The settings come back as a single XML string in slot 1 and are not parsed by the
            // proxy.
            GlobalSettingsXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetGlobalSettings(System.AsyncCallback callback, object asyncState) {
            // No arguments are sent, so the only inputs here are the callback and asyncState.
            return this.BeginInvoke("GetGlobalSettings", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetGlobalSettings(System.IAsyncResult asyncResult, out string GlobalSettingsXML) {
            // This mirrors the blocking call: slot 0 holds the status and slot 1 the settings XML.
            object[] results = this.EndInvoke(asyncResult);
            GlobalSettingsXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetGlobalSettingsAsync() {
            // Forwards with a null userState.
            this.GetGlobalSettingsAsync(null);
        }
        
        /// <remarks/>
        public void GetGlobalSettingsAsync(object userState) {
            // The delegate is created once and kept for later calls on this instance.
            if ((this.GetGlobalSettingsOperationCompleted == null)) {
                this.GetGlobalSettingsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetGlobalSettingsOperationCompleted);
            }
            // The request again carries no arguments, and the reply reaches
            // GetGlobalSettingsCompleted through the captured context.
            this.InvokeAsync("GetGlobalSettings", new object[0], this.GetGlobalSettingsOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetGlobalSettingsOperationCompleted(object arg) {
            // The settings string is delivered only inside the event args' results.
            if ((this.GetGlobalSettingsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetGlobalSettingsCompleted(this, new GetGlobalSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllPricingProfiles", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllPricingProfiles(string inputParams, out string outputParams) {
            // The InOut header binding means ZALDETIASoapHeaderValue is written into the request
            // and overwritten from the response header. Whatever the service returns there is what
            // the next header-bearing call sends, so calls sharing one proxy instance observe each
            // other's header updates.
            object[] results = this.Invoke("GetAllPricingProfiles", new object[] {
                        inputParams});
            // The output string is taken from slot 1 after the header exchange has finished, so
            // both reflect the same response.
            outputParams = ((string)(results[1]));
            // The status is returned without interpretation; inputParams and outputParams are
            // opaque strings to the proxy.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllPricingProfiles(string inputParams, System.AsyncCallback callback, object asyncState) {
            // The header value is read when the request is built and written back when the
            // response is read. Overlapping Begin calls on one instance can therefore send or
            // receive each other's header state.
            return this.BeginInvoke("GetAllPricingProfiles", new object[] {
                        inputParams}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllPricingProfiles(System.IAsyncResult asyncResult, out string outputParams) {
            object[] results = this.EndInvoke(asyncResult);
            // The output string is at index 1; any header update has already been applied to
            // ZALDETIASoapHeaderValue before this returns.
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllPricingProfilesAsync(string inputParams) {
            // Forwards with a null userState.
            this.GetAllPricingProfilesAsync(inputParams, null);
        }
        
        /// <remarks/>
        public void GetAllPricingProfilesAsync(string inputParams, object userState) {
            // The lazily created delegate routes completion to
            // OnGetAllPricingProfilesOperationCompleted.
            if ((this.GetAllPricingProfilesOperationCompleted == null)) {
                this.GetAllPricingProfilesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllPricingProfilesOperationCompleted);
            }
            // The header binding applies to this Async path as well, so the shared header value is
            // updated when the response is processed.
            this.InvokeAsync("GetAllPricingProfiles", new object[] {
                        inputParams}, this.GetAllPricingProfilesOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetAllPricingProfilesOperationCompleted(object arg) {
            // Without a subscriber, the profile data and any error are dropped, although the
            // header value has already been updated.
            if ((this.GetAllPricingProfilesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllPricingProfilesCompleted(this, new GetAllPricingProfilesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProductTreeOverlayImageToFilePaths", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProductTreeOverlayImageToFilePaths(out string compressedProductTreeOverlayImageToFilePathList) {
            // No request arguments are sent, and the reply is a single string in slot 1.
            object[] results = this.Invoke("GetProductTreeOverlayImageToFilePaths", new object[0]);
            // The string is handed on exactly as received; no decompression or splitting happens
            // in the proxy.
            compressedProductTreeOverlayImageToFilePathList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProductTreeOverlayImageToFilePaths(System.AsyncCallback callback, object asyncState) {
            // The list string can only be collected through
            // EndGetProductTreeOverlayImageToFilePaths.
            return this.BeginInvoke("GetProductTreeOverlayImageToFilePaths", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProductTreeOverlayImageToFilePaths(System.IAsyncResult asyncResult, out string compressedProductTreeOverlayImageToFilePathList) {
            // This waits for completion if needed, then unpacks the same two slots as the blocking
            // call.
            object[] results = this.EndInvoke(asyncResult);
            compressedProductTreeOverlayImageToFilePathList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProductTreeOverlayImageToFilePathsAsync() {
            // Forwards with a null userState.
            this.GetProductTreeOverlayImageToFilePathsAsync(null);
        }
        
        /// <remarks/>
        public void GetProductTreeOverlayImageToFilePathsAsync(object userState) {
            // The delegate is created on first use only.
            if ((this.GetProductTreeOverlayImageToFilePathsOperationCompleted == null)) {
                this.GetProductTreeOverlayImageToFilePathsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProductTreeOverlayImageToFilePathsOperationCompleted);
            }
            // The call returns at once, and the list arrives in
            // GetProductTreeOverlayImageToFilePathsCompleted.
            this.InvokeAsync("GetProductTreeOverlayImageToFilePaths", new object[0], this.GetProductTreeOverlayImageToFilePathsOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetProductTreeOverlayImageToFilePathsOperationCompleted(object arg) {
            // If nothing is subscribed, the returned list string is lost.
            if ((this.GetProductTreeOverlayImageToFilePathsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetProductTreeOverlayImageToFilePathsCompleted(this, new GetProductTreeOverlayImageToFilePathsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddLock", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddLock(string inputParams, out string outputParams) {
            // This method has no SoapHeader attribute, so ZALDETIASoapHeaderValue is neither sent
            // nor refreshed by a lock request, even when other calls on this instance use it.
            object[] results = this.Invoke("AddLock", new object[] {
                        inputParams});
            // The lock result is passed back as a string in slot 1; the proxy does not inspect it.
            outputParams = ((string)(results[1]));
            // The status comes from slot 0. A failed lock that returns a non-success code raises
            // no exception here.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginAddLock(string inputParams, System.AsyncCallback callback, object asyncState) {
            // The Begin form of AddLock sends the same single inputParams argument.
            return this.BeginInvoke("AddLock", new object[] {
                        inputParams}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndAddLock(System.IAsyncResult asyncResult, out string outputParams) {
            // EndInvoke rethrows a transport or SOAP error, in which case outputParams is never
            // assigned.
            object[] results = this.EndInvoke(asyncResult);
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void AddLockAsync(string inputParams) {
            // Forwards with a null userState.
            this.AddLockAsync(inputParams, null);
        }
        
        /// <remarks/>
        public void AddLockAsync(string inputParams, object userState) {
            // One delegate per instance handles every AddLockAsync completion.
            if ((this.AddLockOperationCompleted == null)) {
                this.AddLockOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddLockOperationCompleted);
            }
            // The call returns at once; whether the lock was taken is known only when
            // AddLockCompleted fires.
            this.InvokeAsync("AddLock", new object[] {
                        inputParams}, this.AddLockOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnAddLockOperationCompleted(object arg) {
            // Without a subscriber, the outcome of the lock request is never seen by the caller.
            if ((this.AddLockCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddLockCompleted(this, new AddLockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserDiscountsVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserDiscountsVersioned(string serializedInput, out string serializedOutput) {
            // Like GetAllPricingProfiles and GetUserGroupsVersioned, this call carries
            // ZALDETIASoapHeaderValue both ways. The Begin and Async variants use the same name, so
            // they take the header binding from this method's attributes.
            object[] results = this.Invoke("GetUserDiscountsVersioned", new object[] {
                        serializedInput});
            // The serialized output string sits at slot 1 and passes through without being
            // deserialized.
            serializedOutput = ((string)(results[1]));
            // Slot 0 gives the status; the header value has already been refreshed from the
            // response by this point.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserDiscountsVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // This sends serializedInput along with the current header value.
            return this.BeginInvoke("GetUserDiscountsVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserDiscountsVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // EndInvoke finishes reading the response, header included, before the slots are
            // unpacked.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserDiscountsVersionedAsync(string serializedInput) {
            // Forwards with a null userState.
            this.GetUserDiscountsVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetUserDiscountsVersionedAsync(string serializedInput, object userState) {
            // The delegate is created lazily and reused by later calls.
            if ((this.GetUserDiscountsVersionedOperationCompleted == null)) {
                this.GetUserDiscountsVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserDiscountsVersionedOperationCompleted);
            }
            // Because the header is exchanged on this path too, the shared header value changes
            // when the response is processed.
            this.InvokeAsync("GetUserDiscountsVersioned", new object[] {
                        serializedInput}, this.GetUserDiscountsVersionedOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetUserDiscountsVersionedOperationCompleted(object arg) {
            // The event carries only the results array; the updated header is read from the
            // proxy's own field.
            if ((this.GetUserDiscountsVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserDiscountsVersionedCompleted(this, new GetUserDiscountsVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserGroupsVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserGroupsVersioned(string serializedInput, out string serializedOutput) {
            // This call carries ZALDETIASoapHeaderValue in both directions through its InOut
            // attribute, so the returned header replaces the one that was sent.
            object[] results = this.Invoke("GetUserGroupsVersioned", new object[] {
                        serializedInput});
            // The serialized output is returned as is, without being deserialized by the proxy.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserGroupsVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // The Begin variant uses the same operation name, so the header is sent and received
            // here as well.
            return this.BeginInvoke("GetUserGroupsVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserGroupsVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Slot 0 holds the status and slot 1 the output, as in the blocking call.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserGroupsVersionedAsync(string serializedInput) {
            // Forwards with a null userState.
            this.GetUserGroupsVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetUserGroupsVersionedAsync(string serializedInput, object userState) {
            // The delegate is created on first use.
            if ((this.GetUserGroupsVersionedOperationCompleted == null)) {
                this.GetUserGroupsVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserGroupsVersionedOperationCompleted);
            }
            // The request carries the current header value, and the response updates it once the
            // reply is processed.
            this.InvokeAsync("GetUserGroupsVersioned", new object[] {
                        serializedInput}, this.GetUserGroupsVersionedOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetUserGroupsVersionedOperationCompleted(object arg) {
            // If nothing is subscribed, the groups output is discarded while the header update
            // still takes effect.
            if ((this.GetUserGroupsVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserGroupsVersionedCompleted(this, new GetUserGroupsVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserGroups", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserGroups(ref Group[] gl, System.Guid UserID, string PassWord) {
            // The Group array goes out with the request as a ref value, together with UserID and
            // PassWord in declared order. PassWord travels as a plain string element in the SOAP
            // body.
            object[] results = this.Invoke("GetUserGroups", new object[] {
                        gl,
                        UserID,
                        PassWord});
            // The array returned by the service replaces the caller's array reference, so the
            // caller's original array is no longer referenced by gl.
            gl = ((Group[])(results[1]));
            // The status is returned without being checked, and gl is replaced whatever its value.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetUserGroups(Group[] gl, System.Guid UserID, string PassWord, System.AsyncCallback callback, object asyncState) {
            // The input array is serialized at send time; the replacement array is read in
            // EndGetUserGroups.
            return this.BeginInvoke("GetUserGroups", new object[] {
                        gl,
                        UserID,
                        PassWord}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetUserGroups(System.IAsyncResult asyncResult, out Group[] gl) {
            // This waits if the call is still running and rethrows any failure before the array is
            // read.
            object[] results = this.EndInvoke(asyncResult);
            // Slot 1 is cast to Group[] and becomes the out array.
            gl = ((Group[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetUserGroupsAsync(Group[] gl, System.Guid UserID, string PassWord) {
            // Forwards with a null userState.
            this.GetUserGroupsAsync(gl, UserID, PassWord, null);
        }
        
        /// <remarks/>
        public void GetUserGroupsAsync(Group[] gl, System.Guid UserID, string PassWord, object userState) {
            // The delegate is created only once per instance.
            if ((this.GetUserGroupsOperationCompleted == null)) {
                this.GetUserGroupsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserGroupsOperationCompleted);
            }
            // The caller's gl array is sent but not replaced by this overload; the returned groups
            // are available only through GetUserGroupsCompleted.
            this.InvokeAsync("GetUserGroups", new object[] {
                        gl,
                        UserID,
                        PassWord}, this.GetUserGroupsOperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnGetUserGroupsOperationCompleted(object arg) {
            // Without a subscriber, the returned group list is lost.
            if ((this.GetUserGroupsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserGroupsCompleted(this, new GetUserGroupsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserSimple2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AuthenticateUserSimple2([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] username, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] password, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] AuthenticationKey, long keyID, out System.Guid userID, out string sessionID, out System.DateTime passwordExpirationDate, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] out byte[] encryptionKey) {
            // The three byte arrays are sent as base64 text because of the base64Binary data type,
            // and keyID is sent as a long. Only these four inputs go out, while four out values
            // come back.
            object[] results = this.Invoke("AuthenticateUserSimple2", new object[] {
                        username,
                        password,
                        AuthenticationKey,
                        keyID});
            // Slots 1 to 4 follow the declared out parameters in order: userID, sessionID,
            // passwordExpirationDate and encryptionKey. Reordering the parameters would misread
            // the response.
            userID = ((System.Guid)(results[1]));
            sessionID = ((string)(results[2]));
            passwordExpirationDate = ((System.DateTime)(results[3]));
            // The key bytes are decoded from base64 by the serializer and handed over as a byte
            // array.
            encryptionKey = ((byte[])(results[4]));
            // Unlike the other operations, this one returns a bool in slot 0 rather than a
            // ReturnCodes value.
            return ((bool)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginAuthenticateUserSimple2(byte[] username, byte[] password, byte[] AuthenticationKey, long keyID, System.AsyncCallback callback, object asyncState) {
            // All four inputs are serialized when the request is sent; the out values are
            // available only after EndAuthenticateUserSimple2.
            return this.BeginInvoke("AuthenticateUserSimple2", new object[] {
                        username,
                        password,
                        AuthenticationKey,
                        keyID}, callback, asyncState);
        }
        
        /// <remarks/>
        public bool EndAuthenticateUserSimple2(System.IAsyncResult asyncResult, out System.Guid userID, out string sessionID, out System.DateTime passwordExpirationDate, out byte[] encryptionKey) {
            // If this call throws, none of the four out values reach the caller.
            object[] results = this.EndInvoke(asyncResult);
            // These unpack the same four slots, in the same order, as the blocking call.
            userID = ((System.Guid)(results[1]));
            sessionID = ((string)(results[2]));
            passwordExpirationDate = ((System.DateTime)(results[3]));
            encryptionKey = ((byte[])(results[4]));
            return ((bool)(results[0]));
        }
        
        /// <remarks/>
        public void AuthenticateUserSimple2Async(byte[] username, byte[] password, byte[] AuthenticationKey, long keyID) {
            // Forwards with a null userState.
            this.AuthenticateUserSimple2Async(username, password, AuthenticationKey, keyID, null);
        }
        
        /// <remarks/>
        public void AuthenticateUserSimple2Async(byte[] username, byte[] password, byte[] AuthenticationKey, long keyID, object userState) {
            // The delegate is created lazily, as for the other Async operations.
            if ((this.AuthenticateUserSimple2OperationCompleted == null)) {
                this.AuthenticateUserSimple2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnAuthenticateUserSimple2OperationCompleted);
            }
            // The call returns at once, and the results, including the key, arrive in
            // AuthenticateUserSimple2Completed.
            this.InvokeAsync("AuthenticateUserSimple2", new object[] {
                        username,
                        password,
                        AuthenticationKey,
                        keyID}, this.AuthenticateUserSimple2OperationCompleted, userState);
        }
        
        /// <remarks/>
        private void OnAuthenticateUserSimple2OperationCompleted(object arg) {
            // Without a subscriber, the authentication outcome and the returned key are dropped.
            if ((this.AuthenticateUserSimple2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AuthenticateUserSimple2Completed(this, new AuthenticateUserSimple2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserSimple3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AuthenticateUserSimple3([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] username, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] password, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] AuthenticationKey, long keyID, out System.Guid userID, out string sessionID, out System.DateTime passwordExpirationDate, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] out byte[] encryptionKey) {
            // This has the same shape as AuthenticateUserSimple2 but targets a different SOAP
            // action, so the two reach separate service operations.
            object[] results = this.Invoke("AuthenticateUserSimple3", new object[] {
                        username,
                        password,
                        AuthenticationKey,
                        keyID});
            // The slot order matches AuthenticateUserSimple2: the user id, session string, expiry
            // date and key occupy slots 1 to 4.
            userID = ((System.Guid)(results[1]));
            sessionID = ((string)(results[2]));
            passwordExpirationDate = ((System.DateTime)(results[3]));
            encryptionKey = ((byte[])(results[4]));
            // The bool result comes from slot 0, and the out values were all assigned before it is
            // returned.
            return ((bool)(results[0]));
        }
    }
}
