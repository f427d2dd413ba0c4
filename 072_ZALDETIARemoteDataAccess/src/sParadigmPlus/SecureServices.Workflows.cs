/*
 * Exposes SOAP web-service operations for dealer vendors, PK vendors, workflow status, workflow
 * groups, environment info, workflows and tasks. It builds each operation on
 * SoapHttpClientProtocol, and most are offered as a blocking call, a Begin/End pair and an
 * event-based Async method. A blocking call packs its arguments into an object array in parameter
 * order and calls Invoke. It then unpacks the reply array: element 0 is the ReturnCodes result and
 * element 1, where present, is the value sent back for the ref parameter. Begin/End splits that
 * same exchange around an IAsyncResult. The Async methods cache one SendOrPostCallback per
 * operation in a field, and the handlers shown raise that operation's Completed event with a typed
 * args object.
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
        private void OnGetUserEmailOperationCompleted(object arg) {
            // Runs as the SendOrPostCallback for the GetUserEmail async call. If nothing has
            // subscribed to GetUserEmailCompleted, the reply and any error it carries are dropped
            // without notice, so subscribe before starting the call.
            if ((this.GetUserEmailCompleted != null)) {
                // InvokeAsync hands its completion data through this untyped object parameter,
                // which is why it is cast back to InvokeCompletedEventArgs before use.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are passed unchanged into the
                // operation-specific args type. The proxy itself is the sender, so one handler can
                // serve several proxy instances.
                this.GetUserEmailCompleted(this, new GetUserEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDealerVendors", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDealerVendors(ref string sXML) {
            // The string given to Invoke must equal this proxy method's name, because Invoke uses
            // it to find the method's SOAP attributes. Invoke blocks until the reply arrives, and
            // a SOAP fault or transport failure surfaces as an exception here, so the lines below
            // run only on a returned reply.
            object[] results = this.Invoke("GetDealerVendors", new object[] {
                        sXML});
            // Index 1 is the ref parameter's returned value. The caller's sXML is overwritten with
            // the XML the service sent back, so keep a copy first if the request text is still
            // needed.
            sXML = ((string)(results[1]));
            // Index 0 always holds the method's return value, which is unboxed to ReturnCodes.
            // Invoke puts the return value first and the ref/out values after it in declaration
            // order.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetDealerVendors(string sXML, System.AsyncCallback callback, object asyncState) {
            // Starts the same request without blocking and with the same method-name rule as the
            // synchronous call. sXML goes in by value, so its returned form is only reachable
            // through EndGetDealerVendors. asyncState comes back through IAsyncResult.AsyncState.
            return this.BeginInvoke("GetDealerVendors", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetDealerVendors(System.IAsyncResult asyncResult, out string sXML) {
            // EndInvoke waits if the exchange is still running and rethrows any failure from it.
            // Pass the IAsyncResult returned by BeginGetDealerVendors, since that object
            // identifies which pending reply to collect.
            object[] results = this.EndInvoke(asyncResult);
            // The reply layout matches the blocking form, so the service's XML arrives at index 1
            // and leaves through the out parameter.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetDealerVendorsAsync(string sXML) {
            // This overload supplies no user state, so the completion event reports UserState as
            // null.
            this.GetDealerVendorsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetDealerVendorsAsync(string sXML, object userState) {
            // The callback delegate is created on first use and kept in a field, so later calls
            // reuse one delegate rather than allocating one per request.
            if ((this.GetDealerVendorsOperationCompleted == null)) {
                this.GetDealerVendorsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDealerVendorsOperationCompleted);
            }
            // InvokeAsync returns at once. When the reply arrives, the cached callback is posted
            // to the synchronization context that was current when this method ran, so a call made
            // on a UI thread gets its Completed event back on that thread.
            this.InvokeAsync("GetDealerVendors", new object[] {
                        sXML}, this.GetDealerVendorsOperationCompleted, userState);
        }
        
        private void OnGetDealerVendorsOperationCompleted(object arg) {
            // Same guard as the other completion handlers: without a subscriber to
            // GetDealerVendorsCompleted, the outcome, including an error, goes unseen.
            if ((this.GetDealerVendorsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw Results array is passed on in the order the synchronous call unpacks it,
                // with the return code first and the echoed XML second.
                this.GetDealerVendorsCompleted(this, new GetDealerVendorsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKVendors", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKVendors(ref string sXML) {
            // Same shape as GetDealerVendors: one XML string goes out, a string comes back in the
            // same slot, and a return code is returned. Only the method name differs, and that
            // name both selects the SOAP attributes above and must match this method.
            object[] results = this.Invoke("GetPKVendors", new object[] {
                        sXML});
            // Worked example: if a caller passes a request string in sXML, then after a successful
            // return sXML holds whatever the service placed at reply index 1, not the original
            // request.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPKVendors(string sXML, System.AsyncCallback callback, object asyncState) {
            // The name string and the argument order here must stay in step with the blocking
            // GetPKVendors; changing one without the other sends a mismatched request.
            return this.BeginInvoke("GetPKVendors", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPKVendors(System.IAsyncResult asyncResult, out string sXML) {
            // There is no sXML input on this side of the pair; the out value comes only from the
            // reply collected for this asyncResult.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPKVendorsAsync(string sXML) {
            // Delegates with a null user state.
            this.GetPKVendorsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetPKVendorsAsync(string sXML, object userState) {
            // The handler is bound once per proxy instance and shared by every later
            // GetPKVendorsAsync call on it.
            if ((this.GetPKVendorsOperationCompleted == null)) {
                this.GetPKVendorsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKVendorsOperationCompleted);
            }
            // The supplied userState is carried through to the Completed event, which lets a
            // caller with several requests in flight tell their results apart.
            this.InvokeAsync("GetPKVendors", new object[] {
                        sXML}, this.GetPKVendorsOperationCompleted, userState);
        }
        
        private void OnGetPKVendorsOperationCompleted(object arg) {
            // Skips raising the event when no handler is attached.
            if ((this.GetPKVendorsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed GetPKVendorsCompletedEventArgs wraps the same Results array, so its
                // return code and XML sit at the same indexes as in the blocking call.
                this.GetPKVendorsCompleted(this, new GetPKVendorsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadWorkflowStatus", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadWorkflowStatus(ref string sXML) {
            // LoadWorkflowStatus uses the one-string request/reply pattern again; the whole
            // exchange, request and answer, travels as XML text in sXML.
            object[] results = this.Invoke("LoadWorkflowStatus", new object[] {
                        sXML});
            // After the call, the caller's sXML variable holds the returned status XML in place of
            // what was sent.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginLoadWorkflowStatus(string sXML, System.AsyncCallback callback, object asyncState) {
            // Begins the same LoadWorkflowStatus exchange; callback is invoked on completion, and
            // the caller then collects the result with EndLoadWorkflowStatus.
            return this.BeginInvoke("LoadWorkflowStatus", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadWorkflowStatus(System.IAsyncResult asyncResult, out string sXML) {
            // The out sXML is assigned only if EndInvoke returns, because a failed exchange throws
            // here before the assignment below.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadWorkflowStatusAsync(string sXML) {
            // No-state overload.
            this.LoadWorkflowStatusAsync(sXML, null);
        }
        
        /// <remarks/>
        public void LoadWorkflowStatusAsync(string sXML, object userState) {
            // Lazy one-time creation of the completion delegate, as for the other operations; the
            // field is then reused by every LoadWorkflowStatusAsync call.
            if ((this.LoadWorkflowStatusOperationCompleted == null)) {
                this.LoadWorkflowStatusOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadWorkflowStatusOperationCompleted);
            }
            // Returns without waiting; the reply is reported later through
            // LoadWorkflowStatusCompleted, not through a return value.
            this.InvokeAsync("LoadWorkflowStatus", new object[] {
                        sXML}, this.LoadWorkflowStatusOperationCompleted, userState);
        }
        
        private void OnLoadWorkflowStatusOperationCompleted(object arg) {
            // A missing subscriber means the completion is silently ignored.
            if ((this.LoadWorkflowStatusCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled are forwarded alongside the results, so a handler should
                // check them before relying on the returned XML.
                this.LoadWorkflowStatusCompleted(this, new LoadWorkflowStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadWorkflowGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadWorkflowGroup(ref string sXML) {
            // Sends the XML request for LoadWorkflowGroup and blocks for the reply; the argument
            // array has one element, matching the single parameter.
            object[] results = this.Invoke("LoadWorkflowGroup", new object[] {
                        sXML});
            // Replaces the caller's string with the returned group XML.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginLoadWorkflowGroup(string sXML, System.AsyncCallback callback, object asyncState) {
            // Non-blocking start of LoadWorkflowGroup; sXML is sent by value and its replacement
            // is read later in EndLoadWorkflowGroup.
            return this.BeginInvoke("LoadWorkflowGroup", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadWorkflowGroup(System.IAsyncResult asyncResult, out string sXML) {
            // Waits for and collects the reply that matches this asyncResult, rethrowing any
            // failure.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadWorkflowGroupAsync(string sXML) {
            // Passes null as the user state.
            this.LoadWorkflowGroupAsync(sXML, null);
        }
        
        /// <remarks/>
        public void LoadWorkflowGroupAsync(string sXML, object userState) {
            // Creates the cached completion delegate on first use only.
            if ((this.LoadWorkflowGroupOperationCompleted == null)) {
                this.LoadWorkflowGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadWorkflowGroupOperationCompleted);
            }
            // Starts the call and routes its completion to OnLoadWorkflowGroupOperationCompleted
            // through the cached delegate.
            this.InvokeAsync("LoadWorkflowGroup", new object[] {
                        sXML}, this.LoadWorkflowGroupOperationCompleted, userState);
        }
        
        private void OnLoadWorkflowGroupOperationCompleted(object arg) {
            // The event is raised only when a handler is attached.
            if ((this.LoadWorkflowGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Copies the framework's completion data into LoadWorkflowGroupCompletedEventArgs
                // for typed access by handlers.
                this.LoadWorkflowGroupCompleted(this, new LoadWorkflowGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadEnvironmentInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadEnvironmentInfo(ref string sXML) {
            // LoadEnvironmentInfo follows the same one-string pattern; whatever the caller places
            // in sXML is serialized as the request parameter.
            object[] results = this.Invoke("LoadEnvironmentInfo", new object[] {
                        sXML});
            // The returned environment XML overwrites sXML; the request text is not kept.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginLoadEnvironmentInfo(string sXML, System.AsyncCallback callback, object asyncState) {
            // Begins the LoadEnvironmentInfo exchange; pair it with EndLoadEnvironmentInfo to
            // obtain both the code and the XML.
            return this.BeginInvoke("LoadEnvironmentInfo", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndLoadEnvironmentInfo(System.IAsyncResult asyncResult, out string sXML) {
            // Blocks until this call's reply is available.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void LoadEnvironmentInfoAsync(string sXML) {
            // Forwards with a null user state.
            this.LoadEnvironmentInfoAsync(sXML, null);
        }
        
        /// <remarks/>
        public void LoadEnvironmentInfoAsync(string sXML, object userState) {
            // Builds the completion delegate once per proxy instance.
            if ((this.LoadEnvironmentInfoOperationCompleted == null)) {
                this.LoadEnvironmentInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLoadEnvironmentInfoOperationCompleted);
            }
            // Queues the request; the caller's thread continues, and the result arrives through
            // LoadEnvironmentInfoCompleted.
            this.InvokeAsync("LoadEnvironmentInfo", new object[] {
                        sXML}, this.LoadEnvironmentInfoOperationCompleted, userState);
        }
        
        private void OnLoadEnvironmentInfoOperationCompleted(object arg) {
            // Without a subscriber the result is discarded.
            if ((this.LoadEnvironmentInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Hands handlers the results, error, cancellation flag and user state in one typed
                // args object.
                this.LoadEnvironmentInfoCompleted(this, new LoadEnvironmentInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllWorkflows", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllWorkflows(ref string sXML, bool bCustomProcess) {
            // The argument array is ordered sXML then bCustomProcess, matching the parameter
            // order. Only sXML is a ref parameter, so the reply carries a single value after the
            // return code.
            object[] results = this.Invoke("GetAllWorkflows", new object[] {
                        sXML,
                        bCustomProcess});
            // Worked example: the reply array is [code, xml]; bCustomProcess is sent by value and
            // never echoed, so the XML sits at index 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllWorkflows(string sXML, bool bCustomProcess, System.AsyncCallback callback, object asyncState) {
            // Both inputs are sent, in the same order as the blocking call; the XML reply is
            // available only through EndGetAllWorkflows.
            return this.BeginInvoke("GetAllWorkflows", new object[] {
                        sXML,
                        bCustomProcess}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllWorkflows(System.IAsyncResult asyncResult, out string sXML) {
            // The End method takes no bool, because bCustomProcess is input-only and does not come
            // back in the reply.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllWorkflowsAsync(string sXML, bool bCustomProcess) {
            // Keeps the argument order and adds a null user state.
            this.GetAllWorkflowsAsync(sXML, bCustomProcess, null);
        }
        
        /// <remarks/>
        public void GetAllWorkflowsAsync(string sXML, bool bCustomProcess, object userState) {
            // Creates the delegate for this operation once and caches it in its field.
            if ((this.GetAllWorkflowsOperationCompleted == null)) {
                this.GetAllWorkflowsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllWorkflowsOperationCompleted);
            }
            // Starts the call with both arguments and returns at once.
            this.InvokeAsync("GetAllWorkflows", new object[] {
                        sXML,
                        bCustomProcess}, this.GetAllWorkflowsOperationCompleted, userState);
        }
        
        private void OnGetAllWorkflowsOperationCompleted(object arg) {
            // No handler attached means the outcome is dropped.
            if ((this.GetAllWorkflowsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Handlers receive the same two-element Results array that the blocking call
                // unpacks.
                this.GetAllWorkflowsCompleted(this, new GetAllWorkflowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveWorkflow", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveWorkflow(string sXML, ref int workflowID) {
            // Here the XML is input-only and workflowID is the ref parameter, so the reply array
            // holds the return code and then the integer.
            object[] results = this.Invoke("SaveWorkflow", new object[] {
                        sXML,
                        workflowID});
            // Whatever ID the caller passed in, the variable afterwards holds the integer the
            // service returned at index 1, unboxed to int.
            workflowID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveWorkflow(string sXML, int workflowID, System.AsyncCallback callback, object asyncState) {
            // workflowID is sent as a plain value; the service's integer comes back only through
            // EndSaveWorkflow.
            return this.BeginInvoke("SaveWorkflow", new object[] {
                        sXML,
                        workflowID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveWorkflow(System.IAsyncResult asyncResult, out int workflowID) {
            // Collects the reply for this specific save.
            object[] results = this.EndInvoke(asyncResult);
            // Mirrors the synchronous unpacking: index 1 is the integer reply, written to the out
            // parameter.
            workflowID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveWorkflowAsync(string sXML, int workflowID) {
            // No-state overload; both the XML and the ID are forwarded unchanged.
            this.SaveWorkflowAsync(sXML, workflowID, null);
        }
        
        /// <remarks/>
        public void SaveWorkflowAsync(string sXML, int workflowID, object userState) {
            // One-time creation of the SaveWorkflow completion delegate.
            if ((this.SaveWorkflowOperationCompleted == null)) {
                this.SaveWorkflowOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveWorkflowOperationCompleted);
            }
            // Queues the save; the returned ID is reported through SaveWorkflowCompleted rather
            // than through a ref parameter.
            this.InvokeAsync("SaveWorkflow", new object[] {
                        sXML,
                        workflowID}, this.SaveWorkflowOperationCompleted, userState);
        }
        
        private void OnSaveWorkflowOperationCompleted(object arg) {
            // Without a subscriber, neither the returned ID nor any error reaches the caller.
            if ((this.SaveWorkflowCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // SaveWorkflowCompletedEventArgs receives the Results array with the return code
                // at index 0 and the integer at index 1.
                this.SaveWorkflowCompleted(this, new SaveWorkflowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteWorkflow", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteWorkflow(int iWorkflowID) {
            // DeleteWorkflow has no ref or out parameter, so the reply array carries only the
            // return code.
            object[] results = this.Invoke("DeleteWorkflow", new object[] {
                        iWorkflowID});
            // Only index 0 is read; no other element is expected in this reply.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeleteWorkflow(int iWorkflowID, System.AsyncCallback callback, object asyncState) {
            // Begins the delete with just the ID.
            return this.BeginInvoke("DeleteWorkflow", new object[] {
                        iWorkflowID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDeleteWorkflow(System.IAsyncResult asyncResult) {
            // With no out parameter, End returns only the code once the reply arrives, or throws
            // on failure.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DeleteWorkflowAsync(int iWorkflowID) {
            // Null user state overload.
            this.DeleteWorkflowAsync(iWorkflowID, null);
        }
        
        /// <remarks/>
        public void DeleteWorkflowAsync(int iWorkflowID, object userState) {
            // The delegate is created once per proxy instance.
            if ((this.DeleteWorkflowOperationCompleted == null)) {
                this.DeleteWorkflowOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteWorkflowOperationCompleted);
            }
            // Starts the delete without waiting; the outcome arrives through
            // DeleteWorkflowCompleted.
            this.InvokeAsync("DeleteWorkflow", new object[] {
                        iWorkflowID}, this.DeleteWorkflowOperationCompleted, userState);
        }
        
        private void OnDeleteWorkflowOperationCompleted(object arg) {
            // The completion is ignored when nothing is subscribed.
            if ((this.DeleteWorkflowCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args hold a one-element Results array.
                this.DeleteWorkflowCompleted(this, new DeleteWorkflowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTasks", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllTasks(ref string sXML, bool customProcess) {
            // Same shape as GetAllWorkflows: XML as ref, plus an input-only flag sent second in
            // the array.
            object[] results = this.Invoke("GetAllTasks", new object[] {
                        sXML,
                        customProcess});
            // The returned task XML overwrites sXML; customProcess is not echoed back.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllTasks(string sXML, bool customProcess, System.AsyncCallback callback, object asyncState) {
            // Sends both values; read the XML later with EndGetAllTasks.
            return this.BeginInvoke("GetAllTasks", new object[] {
                        sXML,
                        customProcess}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllTasks(System.IAsyncResult asyncResult, out string sXML) {
            // Waits for this request's reply and rethrows any failure.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllTasksAsync(string sXML, bool customProcess) {
            // Forwards both arguments with no user state.
            this.GetAllTasksAsync(sXML, customProcess, null);
        }
        
        /// <remarks/>
        public void GetAllTasksAsync(string sXML, bool customProcess, object userState) {
            // Caches the completion delegate on first use.
            if ((this.GetAllTasksOperationCompleted == null)) {
                this.GetAllTasksOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllTasksOperationCompleted);
            }
            // The argument order must match the blocking GetAllTasks, or the service receives the
            // values in the wrong places.
            this.InvokeAsync("GetAllTasks", new object[] {
                        sXML,
                        customProcess}, this.GetAllTasksOperationCompleted, userState);
        }
        
        private void OnGetAllTasksOperationCompleted(object arg) {
            // Skips raising the event when no handler is attached.
            if ((this.GetAllTasksCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Passes results, error, cancellation and state to handlers in
                // GetAllTasksCompletedEventArgs.
                this.GetAllTasksCompleted(this, new GetAllTasksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveTask", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveTask(string sXML, ref int taskID) {
            // Mirrors SaveWorkflow: the XML is input-only and taskID travels both ways as the ref
            // parameter.
            object[] results = this.Invoke("SaveTask", new object[] {
                        sXML,
                        taskID});
            // taskID is overwritten with the service's integer from index 1.
            taskID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveTask(string sXML, int taskID, System.AsyncCallback callback, object asyncState) {
            // taskID is sent by value; the returned integer comes only from EndSaveTask.
            return this.BeginInvoke("SaveTask", new object[] {
                        sXML,
                        taskID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveTask(System.IAsyncResult asyncResult, out int taskID) {
            // Collects the reply belonging to this asyncResult.
            object[] results = this.EndInvoke(asyncResult);
            taskID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveTaskAsync(string sXML, int taskID) {
            // No-state overload.
            this.SaveTaskAsync(sXML, taskID, null);
        }
        
        /// <remarks/>
        public void SaveTaskAsync(string sXML, int taskID, object userState) {
            // Creates the SaveTask completion delegate once and keeps it.
            if ((this.SaveTaskOperationCompleted == null)) {
                this.SaveTaskOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveTaskOperationCompleted);
            }
            // Queues the save and returns immediately.
            this.InvokeAsync("SaveTask", new object[] {
                        sXML,
                        taskID}, this.SaveTaskOperationCompleted, userState);
        }
        
        private void OnSaveTaskOperationCompleted(object arg) {
            // Nothing is raised when no handler is attached.
            if ((this.SaveTaskCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The integer reply sits at index 1 of the forwarded Results array.
                this.SaveTaskCompleted(this, new SaveTaskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllWorkflowGroups", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllWorkflowGroups(ref string sXML) {
            // Single-string request and reply, as in LoadWorkflowGroup; sXML is both the input and
            // the place the answer lands.
            object[] results = this.Invoke("GetAllWorkflowGroups", new object[] {
                        sXML});
            // Replaces the caller's XML with the returned list.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllWorkflowGroups(string sXML, System.AsyncCallback callback, object asyncState) {
            // Starts the same exchange without blocking.
            return this.BeginInvoke("GetAllWorkflowGroups", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllWorkflowGroups(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows any failure, or returns the code and the XML.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllWorkflowGroupsAsync(string sXML) {
            // Null user state overload.
            this.GetAllWorkflowGroupsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetAllWorkflowGroupsAsync(string sXML, object userState) {
            // One cached delegate serves every GetAllWorkflowGroupsAsync call on this instance.
            if ((this.GetAllWorkflowGroupsOperationCompleted == null)) {
                this.GetAllWorkflowGroupsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllWorkflowGroupsOperationCompleted);
            }
            // Returns at once; the list arrives through GetAllWorkflowGroupsCompleted.
            this.InvokeAsync("GetAllWorkflowGroups", new object[] {
                        sXML}, this.GetAllWorkflowGroupsOperationCompleted, userState);
        }
        
        private void OnGetAllWorkflowGroupsOperationCompleted(object arg) {
            // Ignored without a subscriber.
            if ((this.GetAllWorkflowGroupsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Forwards the raw completion data as typed args.
                this.GetAllWorkflowGroupsCompleted(this, new GetAllWorkflowGroupsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWorkflowGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetWorkflowGroup(int groupID, ref string sXML) {
            // groupID comes first and sXML second in the request, following the parameter order.
            // groupID is by value, so only sXML comes back.
            object[] results = this.Invoke("GetWorkflowGroup", new object[] {
                        groupID,
                        sXML});
            // Worked example: the reply array is [code, xml]. Even though sXML is the second
            // argument, it is the first ref value, so it is read from index 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetWorkflowGroup(int groupID, string sXML, System.AsyncCallback callback, object asyncState) {
            // Both the ID and the XML are sent in the same order as the blocking call.
            return this.BeginInvoke("GetWorkflowGroup", new object[] {
                        groupID,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetWorkflowGroup(System.IAsyncResult asyncResult, out string sXML) {
            // The End side has no groupID, because only the ref XML returns.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetWorkflowGroupAsync(int groupID, string sXML) {
            // Keeps groupID first and adds a null user state.
            this.GetWorkflowGroupAsync(groupID, sXML, null);
        }
        
        /// <remarks/>
        public void GetWorkflowGroupAsync(int groupID, string sXML, object userState) {
            // Lazily creates the completion delegate.
            if ((this.GetWorkflowGroupOperationCompleted == null)) {
                this.GetWorkflowGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetWorkflowGroupOperationCompleted);
            }
            // Queues the request with groupID and sXML in declared order.
            this.InvokeAsync("GetWorkflowGroup", new object[] {
                        groupID,
                        sXML}, this.GetWorkflowGroupOperationCompleted, userState);
        }
        
        private void OnGetWorkflowGroupOperationCompleted(object arg) {
            // Completion is dropped without a handler.
            if ((this.GetWorkflowGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Handlers read the XML from the typed args, taken from index 1 of Results.
                this.GetWorkflowGroupCompleted(this, new GetWorkflowGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveWorkflowGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveWorkflowGroup(string sXML, ref int groupID) {
            // The XML is input-only; groupID is the ref value returned at index 1.
            object[] results = this.Invoke("SaveWorkflowGroup", new object[] {
                        sXML,
                        groupID});
            // The caller's groupID becomes whatever integer the service returned.
            groupID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveWorkflowGroup(string sXML, int groupID, System.AsyncCallback callback, object asyncState) {
            // groupID is sent as a value; read its returned form through EndSaveWorkflowGroup.
            return this.BeginInvoke("SaveWorkflowGroup", new object[] {
                        sXML,
                        groupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveWorkflowGroup(System.IAsyncResult asyncResult, out int groupID) {
            // Collects this save's reply.
            object[] results = this.EndInvoke(asyncResult);
            groupID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveWorkflowGroupAsync(string sXML, int groupID) {
            // No-state overload.
            this.SaveWorkflowGroupAsync(sXML, groupID, null);
        }
        
        /// <remarks/>
        public void SaveWorkflowGroupAsync(string sXML, int groupID, object userState) {
            // Creates the delegate once per instance.
            if ((this.SaveWorkflowGroupOperationCompleted == null)) {
                this.SaveWorkflowGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveWorkflowGroupOperationCompleted);
            }
            // Starts the save without waiting.
            this.InvokeAsync("SaveWorkflowGroup", new object[] {
                        sXML,
                        groupID}, this.SaveWorkflowGroupOperationCompleted, userState);
        }
        
        private void OnSaveWorkflowGroupOperationCompleted(object arg) {
            // Skips raising the event with no handler.
            if ((this.SaveWorkflowGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Forwards the two-element Results array.
                this.SaveWorkflowGroupCompleted(this, new SaveWorkflowGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCountTasksWithWorkflowGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCountTasksWithWorkflowGroup(int groupID, ref int count) {
            // count is a ref parameter, so the caller's current count is also sent with the
            // request, and the service's count replaces it at index 1.
            object[] results = this.Invoke("GetCountTasksWithWorkflowGroup", new object[] {
                        groupID,
                        count});
            // Unboxes the returned integer into count.
            count = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCountTasksWithWorkflowGroup(int groupID, int count, System.AsyncCallback callback, object asyncState) {
            // The Begin form still sends an initial count value alongside groupID.
            return this.BeginInvoke("GetCountTasksWithWorkflowGroup", new object[] {
                        groupID,
                        count}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetCountTasksWithWorkflowGroup(System.IAsyncResult asyncResult, out int count) {
            // Rethrows a failed exchange, or yields the code and the returned count.
            object[] results = this.EndInvoke(asyncResult);
            count = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetCountTasksWithWorkflowGroupAsync(int groupID, int count) {
            // Forwards both integers with a null user state.
            this.GetCountTasksWithWorkflowGroupAsync(groupID, count, null);
        }
        
        /// <remarks/>
        public void GetCountTasksWithWorkflowGroupAsync(int groupID, int count, object userState) {
            // Lazily creates the completion delegate.
            if ((this.GetCountTasksWithWorkflowGroupOperationCompleted == null)) {
                this.GetCountTasksWithWorkflowGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCountTasksWithWorkflowGroupOperationCompleted);
            }
            // Both integers are sent in declared order, groupID then count.
            this.InvokeAsync("GetCountTasksWithWorkflowGroup", new object[] {
                        groupID,
                        count}, this.GetCountTasksWithWorkflowGroupOperationCompleted, userState);
        }
        
        private void OnGetCountTasksWithWorkflowGroupOperationCompleted(object arg) {
            // Nothing is raised without a subscriber.
            if ((this.GetCountTasksWithWorkflowGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The count is available to handlers from index 1 of the forwarded Results.
                this.GetCountTasksWithWorkflowGroupCompleted(this, new GetCountTasksWithWorkflowGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCountTasksWithTaskID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCountTasksWithTaskID(int taskID, ref int count) {
            // Same two-integer shape as GetCountTasksWithWorkflowGroup, keyed by taskID instead of
            // groupID; count goes out and is replaced by the reply.
            object[] results = this.Invoke("GetCountTasksWithTaskID", new object[] {
                        taskID,
                        count});
            // Index 1 holds the service's count for this task ID.
            count = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCountTasksWithTaskID(int taskID, int count, System.AsyncCallback callback, object asyncState) {
            // taskID and the initial count are sent in declared order.
            return this.BeginInvoke("GetCountTasksWithTaskID", new object[] {
                        taskID,
                        count}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetCountTasksWithTaskID(System.IAsyncResult asyncResult, out int count) {
            // Waits for this request's reply and rethrows on failure.
            object[] results = this.EndInvoke(asyncResult);
            count = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetCountTasksWithTaskIDAsync(int taskID, int count) {
            // No-state overload forwarding both integers.
            this.GetCountTasksWithTaskIDAsync(taskID, count, null);
        }
        
        /// <remarks/>
        public void GetCountTasksWithTaskIDAsync(int taskID, int count, object userState) {
            // The delegate is built on the first async call and reused afterwards.
            if ((this.GetCountTasksWithTaskIDOperationCompleted == null)) {
                this.GetCountTasksWithTaskIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCountTasksWithTaskIDOperationCompleted);
            }
            // Returns immediately; completion is routed through the cached
            // GetCountTasksWithTaskIDOperationCompleted delegate.
            this.InvokeAsync("GetCountTasksWithTaskID", new object[] {
                        taskID,
                        count}, this.GetCountTasksWithTaskIDOperationCompleted, userState);
        }
    }
}
