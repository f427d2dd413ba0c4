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
        /// Completion callback for the GetCountTasksWithTaskID operation, reached through the
        /// SendOrPostCallback handed to InvokeAsync; the base class posts it to the synchronization
        /// context captured when the call began, so handlers run on the caller's UI thread where
        /// one exists.
        /// </summary>
        private void OnGetCountTasksWithTaskIDOperationCompleted(object arg) {
            // With no handler attached the reply is dropped here, and so is any Error it carries;
            // nothing else sees the outcome.
            if (this.GetCountTasksWithTaskIDCompleted != null) {
                // InvokeAsync supplies the completed call's InvokeCompletedEventArgs as the state
                // object, so the cast does not test the type first.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are passed through unchanged, and the
                // typed args object unpacks Results itself.
                this.GetCountTasksWithTaskIDCompleted(this, new GetCountTasksWithTaskIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteWorkflowGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteWorkflowGroup(int groupID) {
            // The string must match this C# method's name: the base class uses it to find the
            // method's SOAP attribute and parameter list, and the array must follow that parameter
            // order. In the Wrapped style each parameter name becomes a request element name, so
            // renaming groupID changes the message the server receives.
            object[] results = this.Invoke("DeleteWorkflowGroup", new object[] {
                        groupID});
            // results[0] holds the return value. A SOAP fault never reaches this line because
            // Invoke throws it as an exception, so callers must handle both a ReturnCodes status
            // and thrown exceptions.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeleteWorkflowGroup(int groupID, System.AsyncCallback callback, object asyncState) {
            // Uses the same operation name and argument packing as the blocking call, but returns
            // the IAsyncResult at once; callback runs when the reply arrives, and asyncState comes
            // back as IAsyncResult.AsyncState.
            return this.BeginInvoke("DeleteWorkflowGroup", new object[] {
                        groupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDeleteWorkflowGroup(System.IAsyncResult asyncResult) {
            // EndInvoke waits for the reply if it has not arrived yet and rethrows any fault or
            // transport error from the call; it expects the IAsyncResult returned by
            // BeginDeleteWorkflowGroup.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DeleteWorkflowGroupAsync(int groupID) {
            // Forwards with a null userState. CancelAsync identifies a call by its userState, so
            // pass a distinct state object when one pending call must be told apart from another.
            this.DeleteWorkflowGroupAsync(groupID, null);
        }
        
        /// <remarks/>
        public void DeleteWorkflowGroupAsync(int groupID, object userState) {
            // The delegate is built once per proxy instance and cached in this field, so later
            // async calls reuse the one bound to OnDeleteWorkflowGroupOperationCompleted.
            if ((this.DeleteWorkflowGroupOperationCompleted == null)) {
                this.DeleteWorkflowGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteWorkflowGroupOperationCompleted);
            }
            // Returns at once; when the reply comes, the cached callback raises
            // DeleteWorkflowGroupCompleted, and userState is carried through unchanged.
            this.InvokeAsync("DeleteWorkflowGroup", new object[] {
                        groupID}, this.DeleteWorkflowGroupOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the base class's completion data in DeleteWorkflowGroupCompletedEventArgs and
        /// raises the event only if a handler is attached.
        /// </summary>
        private void OnDeleteWorkflowGroupOperationCompleted(object arg) {
            if ((this.DeleteWorkflowGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteWorkflowGroupCompleted(this, new DeleteWorkflowGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteTask", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteTask(int taskID) {
            // taskID is the only request element, and the reply carries only the status, so the
            // array has nothing to copy back.
            object[] results = this.Invoke("DeleteTask", new object[] {
                        taskID});
            // An unboxing cast, so the deserialized value at index 0 must be a ReturnCodes, which
            // the base class builds from this method's return type.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeleteTask(int taskID, System.AsyncCallback callback, object asyncState) {
            // Starts the same DeleteTask request without blocking; pair it with exactly one
            // EndDeleteTask call on the returned IAsyncResult.
            return this.BeginInvoke("DeleteTask", new object[] {
                        taskID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDeleteTask(System.IAsyncResult asyncResult) {
            // Any failure during the call is rethrown here rather than in BeginDeleteTask.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DeleteTaskAsync(int taskID) {
            // Forwards with a null userState to the overload that does the work.
            this.DeleteTaskAsync(taskID, null);
        }
        
        /// <remarks/>
        public void DeleteTaskAsync(int taskID, object userState) {
            // Same create-once caching as the other operations; the field is specific to
            // DeleteTask, so its callback never mixes with other operations' events.
            if ((this.DeleteTaskOperationCompleted == null)) {
                this.DeleteTaskOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteTaskOperationCompleted);
            }
            // The reply is handled by OnDeleteTaskOperationCompleted, which raises
            // DeleteTaskCompleted.
            this.InvokeAsync("DeleteTask", new object[] {
                        taskID}, this.DeleteTaskOperationCompleted, userState);
        }
        
        /// <summary>
        /// Repackages the completion data as DeleteTaskCompletedEventArgs; with no subscriber, the
        /// outcome of the delete is discarded.
        /// </summary>
        private void OnDeleteTaskOperationCompleted(object arg) {
            if ((this.DeleteTaskCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteTaskCompleted(this, new DeleteTaskCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FindWorkflow", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FindWorkflow(ref string sXML) {
            // sXML is both sent and overwritten with the reply, so the caller's original string is
            // gone after the call; keep a copy if it is still needed.
            object[] results = this.Invoke("FindWorkflow", new object[] {
                        sXML});
            // Values after the return value follow the ref and out parameters in order, so the
            // single ref parameter's new value is at index 1. Example: a reply of { status, "<a/>"
            // } sets sXML to "<a/>" and returns status.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginFindWorkflow(string sXML, System.AsyncCallback callback, object asyncState) {
            // Here sXML is passed by value; the server's version of it comes back only through
            // EndFindWorkflow's out parameter.
            return this.BeginInvoke("FindWorkflow", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndFindWorkflow(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows any error from the call before any out value is assigned.
            object[] results = this.EndInvoke(asyncResult);
            // Reads the same slot that the blocking FindWorkflow writes back into its ref
            // argument.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void FindWorkflowAsync(string sXML) {
            // Forwards with a null userState.
            this.FindWorkflowAsync(sXML, null);
        }
        
        /// <remarks/>
        public void FindWorkflowAsync(string sXML, object userState) {
            // Builds the FindWorkflow completion delegate on first use and reuses it afterwards.
            if ((this.FindWorkflowOperationCompleted == null)) {
                this.FindWorkflowOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFindWorkflowOperationCompleted);
            }
            // The event args built in OnFindWorkflowOperationCompleted receive the whole reply
            // array, including the returned XML.
            this.InvokeAsync("FindWorkflow", new object[] {
                        sXML}, this.FindWorkflowOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises FindWorkflowCompleted only when a handler is attached.
        /// </summary>
        private void OnFindWorkflowOperationCompleted(object arg) {
            if ((this.FindWorkflowCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.FindWorkflowCompleted(this, new FindWorkflowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveQuoteWFInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveQuoteWFInfo(ref string sXML) {
            // The record travels as one XML string; after the call, the caller's variable holds
            // whatever string the server returned, which need not match what was sent.
            object[] results = this.Invoke("SaveQuoteWFInfo", new object[] {
                        sXML});
            // One ref parameter, so its reply value sits at index 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveQuoteWFInfo(string sXML, System.AsyncCallback callback, object asyncState) {
            // The asynchronous save sends sXML by value; read the returned string from
            // EndSaveQuoteWFInfo.
            return this.BeginInvoke("SaveQuoteWFInfo", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveQuoteWFInfo(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows any fault from the save before sXML is assigned.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveQuoteWFInfoAsync(string sXML) {
            // Forwards with a null userState.
            this.SaveQuoteWFInfoAsync(sXML, null);
        }
        
        /// <remarks/>
        public void SaveQuoteWFInfoAsync(string sXML, object userState) {
            // Creates the save completion delegate once per proxy instance.
            if ((this.SaveQuoteWFInfoOperationCompleted == null)) {
                this.SaveQuoteWFInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveQuoteWFInfoOperationCompleted);
            }
            // The caller's sXML variable is never updated on this path; the reply reaches only the
            // SaveQuoteWFInfoCompleted handler.
            this.InvokeAsync("SaveQuoteWFInfo", new object[] {
                        sXML}, this.SaveQuoteWFInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// Hands the reply to SaveQuoteWFInfoCompletedEventArgs; with no handler attached, the
        /// save's status is lost.
        /// </summary>
        private void OnSaveQuoteWFInfoOperationCompleted(object arg) {
            if ((this.SaveQuoteWFInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveQuoteWFInfoCompleted(this, new SaveQuoteWFInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteQuoteWFInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteQuoteWFInfo(System.Guid quoteID) {
            // The quote is identified by a Guid, which the XML serializer writes in its standard
            // string form.
            object[] results = this.Invoke("DeleteQuoteWFInfo", new object[] {
                        quoteID});
            // Only a status comes back; there are no ref or out values to copy.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeleteQuoteWFInfo(System.Guid quoteID, System.AsyncCallback callback, object asyncState) {
            // Non-blocking form of DeleteQuoteWFInfo; the status is read from
            // EndDeleteQuoteWFInfo.
            return this.BeginInvoke("DeleteQuoteWFInfo", new object[] {
                        quoteID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDeleteQuoteWFInfo(System.IAsyncResult asyncResult) {
            // Waits for the reply if needed and rethrows any error from the call.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void DeleteQuoteWFInfoAsync(System.Guid quoteID) {
            // Forwards with a null userState.
            this.DeleteQuoteWFInfoAsync(quoteID, null);
        }
        
        /// <remarks/>
        public void DeleteQuoteWFInfoAsync(System.Guid quoteID, object userState) {
            // Caches the delete completion delegate in its own field on first use.
            if ((this.DeleteQuoteWFInfoOperationCompleted == null)) {
                this.DeleteQuoteWFInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteQuoteWFInfoOperationCompleted);
            }
            // The reply arrives through OnDeleteQuoteWFInfoOperationCompleted.
            this.InvokeAsync("DeleteQuoteWFInfo", new object[] {
                        quoteID}, this.DeleteQuoteWFInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises DeleteQuoteWFInfoCompleted with the status wrapped in
        /// DeleteQuoteWFInfoCompletedEventArgs.
        /// </summary>
        private void OnDeleteQuoteWFInfoOperationCompleted(object arg) {
            if ((this.DeleteQuoteWFInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteQuoteWFInfoCompleted(this, new DeleteQuoteWFInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllQuoteWFInfos", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllQuoteWFInfos(ref string sXML) {
            // sXML is sent as well as returned, so whatever the caller puts in it reaches the
            // server before the reply replaces it.
            object[] results = this.Invoke("GetAllQuoteWFInfos", new object[] {
                        sXML});
            // The returned XML overwrites the caller's variable through the ref parameter.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllQuoteWFInfos(string sXML, System.AsyncCallback callback, object asyncState) {
            // Sends sXML by value; the list comes back only through EndGetAllQuoteWFInfos.
            return this.BeginInvoke("GetAllQuoteWFInfos", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllQuoteWFInfos(System.IAsyncResult asyncResult, out string sXML) {
            // Any error from the call is rethrown here.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllQuoteWFInfosAsync(string sXML) {
            // Forwards with a null userState.
            this.GetAllQuoteWFInfosAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetAllQuoteWFInfosAsync(string sXML, object userState) {
            // Creates the GetAllQuoteWFInfos completion delegate once and caches it.
            if ((this.GetAllQuoteWFInfosOperationCompleted == null)) {
                this.GetAllQuoteWFInfosOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllQuoteWFInfosOperationCompleted);
            }
            // The result is delivered through GetAllQuoteWFInfosCompleted rather than to the
            // caller's variable.
            this.InvokeAsync("GetAllQuoteWFInfos", new object[] {
                        sXML}, this.GetAllQuoteWFInfosOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the reply for GetAllQuoteWFInfosCompleted; with no handler attached it is dropped.
        /// </summary>
        private void OnGetAllQuoteWFInfosOperationCompleted(object arg) {
            if ((this.GetAllQuoteWFInfosCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllQuoteWFInfosCompleted(this, new GetAllQuoteWFInfosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteWFInfosForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteWFInfosForUser(System.Guid userID, bool manufacturer, int iStartIndex, int iPageLength, int eOption, ref string sXML) {
            // Arguments go in parameter order: userID, manufacturer, iStartIndex, iPageLength,
            // eOption, then sXML. The two paging ints and eOption are three ints in a row, so a
            // slip in position would still compile while sending values under the wrong element
            // names. None of them is range-checked before sending.
            object[] results = this.Invoke("GetQuoteWFInfosForUser", new object[] {
                        userID,
                        manufacturer,
                        iStartIndex,
                        iPageLength,
                        eOption,
                        sXML});
            // sXML is the sixth argument, but its returned value is at index 1, because the reply
            // array holds only the return value and ref or out values; the five by-value arguments
            // have no slot in it.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteWFInfosForUser(System.Guid userID, bool manufacturer, int iStartIndex, int iPageLength, int eOption, string sXML, System.AsyncCallback callback, object asyncState) {
            // Same six arguments in the same order as the blocking call; sXML is sent by value.
            return this.BeginInvoke("GetQuoteWFInfosForUser", new object[] {
                        userID,
                        manufacturer,
                        iStartIndex,
                        iPageLength,
                        eOption,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuoteWFInfosForUser(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows any error from the call, then reads the returned XML from index 1.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteWFInfosForUserAsync(System.Guid userID, bool manufacturer, int iStartIndex, int iPageLength, int eOption, string sXML) {
            // Forwards every argument unchanged with a null userState.
            this.GetQuoteWFInfosForUserAsync(userID, manufacturer, iStartIndex, iPageLength, eOption, sXML, null);
        }
        
        /// <remarks/>
        public void GetQuoteWFInfosForUserAsync(System.Guid userID, bool manufacturer, int iStartIndex, int iPageLength, int eOption, string sXML, object userState) {
            // Creates the completion delegate for this paged query once per instance.
            if ((this.GetQuoteWFInfosForUserOperationCompleted == null)) {
                this.GetQuoteWFInfosForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteWFInfosForUserOperationCompleted);
            }
            // The array must match the blocking method's parameter order position by position,
            // because the base class takes element names from that method.
            this.InvokeAsync("GetQuoteWFInfosForUser", new object[] {
                        userID,
                        manufacturer,
                        iStartIndex,
                        iPageLength,
                        eOption,
                        sXML}, this.GetQuoteWFInfosForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetQuoteWFInfosForUserCompleted with the reply, including the returned XML.
        /// </summary>
        private void OnGetQuoteWFInfosForUserOperationCompleted(object arg) {
            if ((this.GetQuoteWFInfosForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteWFInfosForUserCompleted(this, new GetQuoteWFInfosForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetQuoteTasksForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteTasksForUser(System.Guid userID, bool manufacturer, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, int eOption, ref string sXML) {
            // Eight arguments, with three bools followed by three ints, so each position must
            // match the parameter list exactly; a swapped pair of the same type compiles and sends
            // the wrong values.
            object[] results = this.Invoke("GetQuoteTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        bShowInactive,
                        bShowFinished,
                        iStartIndex,
                        iPageLength,
                        eOption,
                        sXML});
            // sXML is the only ref parameter, so despite being the eighth argument its reply value
            // is at index 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetQuoteTasksForUser(System.Guid userID, bool manufacturer, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, int eOption, string sXML, System.AsyncCallback callback, object asyncState) {
            // Same eight-element request as the blocking call, started without waiting.
            return this.BeginInvoke("GetQuoteTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        bShowInactive,
                        bShowFinished,
                        iStartIndex,
                        iPageLength,
                        eOption,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetQuoteTasksForUser(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows any failure, then hands back the returned XML through the out parameter.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetQuoteTasksForUserAsync(System.Guid userID, bool manufacturer, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, int eOption, string sXML) {
            // Forwards with a null userState.
            this.GetQuoteTasksForUserAsync(userID, manufacturer, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption, sXML, null);
        }
        
        /// <remarks/>
        public void GetQuoteTasksForUserAsync(System.Guid userID, bool manufacturer, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, int eOption, string sXML, object userState) {
            // Creates the GetQuoteTasksForUser completion delegate on first use.
            if ((this.GetQuoteTasksForUserOperationCompleted == null)) {
                this.GetQuoteTasksForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetQuoteTasksForUserOperationCompleted);
            }
            // The reply is passed to OnGetQuoteTasksForUserOperationCompleted and from there to
            // GetQuoteTasksForUserCompleted.
            this.InvokeAsync("GetQuoteTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        bShowInactive,
                        bShowFinished,
                        iStartIndex,
                        iPageLength,
                        eOption,
                        sXML}, this.GetQuoteTasksForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the reply in GetQuoteTasksForUserCompletedEventArgs; with no handler attached it
        /// is discarded.
        /// </summary>
        private void OnGetQuoteTasksForUserOperationCompleted(object arg) {
            if ((this.GetQuoteTasksForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetQuoteTasksForUserCompleted(this, new GetQuoteTasksForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomProcessQuoteTasksForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCustomProcessQuoteTasksForUser(System.Guid userID, bool manufacturer, string brandIDsXml, string salesTerritoriesXml, ref string sXML) {
            // brandIDsXml and salesTerritoriesXml are ordinary strings sent by value; only sXML is
            // ref, so only sXML is updated from the reply.
            object[] results = this.Invoke("GetCustomProcessQuoteTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        brandIDsXml,
                        salesTerritoriesXml,
                        sXML});
            // With a single ref parameter, index 1 holds sXML's new value.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCustomProcessQuoteTasksForUser(System.Guid userID, bool manufacturer, string brandIDsXml, string salesTerritoriesXml, string sXML, System.AsyncCallback callback, object asyncState) {
            // Sends all five strings and values in the blocking method's order without waiting.
            return this.BeginInvoke("GetCustomProcessQuoteTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        brandIDsXml,
                        salesTerritoriesXml,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetCustomProcessQuoteTasksForUser(System.IAsyncResult asyncResult, out string sXML) {
            // Any error from the call is rethrown before sXML is set.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetCustomProcessQuoteTasksForUserAsync(System.Guid userID, bool manufacturer, string brandIDsXml, string salesTerritoriesXml, string sXML) {
            // Forwards with a null userState.
            this.GetCustomProcessQuoteTasksForUserAsync(userID, manufacturer, brandIDsXml, salesTerritoriesXml, sXML, null);
        }
        
        /// <remarks/>
        public void GetCustomProcessQuoteTasksForUserAsync(System.Guid userID, bool manufacturer, string brandIDsXml, string salesTerritoriesXml, string sXML, object userState) {
            // Caches the completion delegate for this operation in its own field.
            if ((this.GetCustomProcessQuoteTasksForUserOperationCompleted == null)) {
                this.GetCustomProcessQuoteTasksForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCustomProcessQuoteTasksForUserOperationCompleted);
            }
            // The result reaches GetCustomProcessQuoteTasksForUserCompleted, not the caller's
            // variables.
            this.InvokeAsync("GetCustomProcessQuoteTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        brandIDsXml,
                        salesTerritoriesXml,
                        sXML}, this.GetCustomProcessQuoteTasksForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetCustomProcessQuoteTasksForUserCompleted when a handler is attached.
        /// </summary>
        private void OnGetCustomProcessQuoteTasksForUserOperationCompleted(object arg) {
            if ((this.GetCustomProcessQuoteTasksForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCustomProcessQuoteTasksForUserCompleted(this, new GetCustomProcessQuoteTasksForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomProcessTasksForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCustomProcessTasksForUser(System.Guid userID, bool manufacturer, ref string sXML) {
            // Three arguments in parameter order; sXML is both sent and replaced by the reply.
            object[] results = this.Invoke("GetCustomProcessTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        sXML});
            // The returned XML is at index 1, the only slot after the status.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public System.IAsyncResult BeginGetCustomProcessTasksForUser(System.Guid userID, bool manufacturer, string sXML, System.AsyncCallback callback, object asyncState) {
            // Non-blocking form; the returned XML is available only from
            // EndGetCustomProcessTasksForUser.
            return this.BeginInvoke("GetCustomProcessTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        sXML}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndGetCustomProcessTasksForUser(System.IAsyncResult asyncResult, out string sXML) {
            // Rethrows any failure, then reads the returned XML.
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <remarks/>
        public void GetCustomProcessTasksForUserAsync(System.Guid userID, bool manufacturer, string sXML) {
            // Forwards with a null userState.
            this.GetCustomProcessTasksForUserAsync(userID, manufacturer, sXML, null);
        }

        /// <remarks/>
        public void GetCustomProcessTasksForUserAsync(System.Guid userID, bool manufacturer, string sXML, object userState) {
            // Creates the completion delegate on the first async call and reuses it afterwards.
            if ((this.GetCustomProcessTasksForUserOperationCompleted == null)) {
                this.GetCustomProcessTasksForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCustomProcessTasksForUserOperationCompleted);
            }
            // The three arguments keep the blocking method's order.
            this.InvokeAsync("GetCustomProcessTasksForUser", new object[] {
                        userID,
                        manufacturer,
                        sXML}, this.GetCustomProcessTasksForUserOperationCompleted, userState);
        }

        /// <summary>
        /// Wraps the reply for GetCustomProcessTasksForUserCompleted; nothing is raised without a
        /// subscriber.
        /// </summary>
        private void OnGetCustomProcessTasksForUserOperationCompleted(object arg) {
            if ((this.GetCustomProcessTasksForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetCustomProcessTasksForUserCompleted(this, new GetCustomProcessTasksForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineItemInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLineItemInfo(System.Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc) {
            // Both strings are ref: their current values are sent along with gLineItemID, and both
            // are replaced from the reply.
            object[] results = this.Invoke("GetLineItemInfo", new object[] {
                        gLineItemID,
                        sLineItemNumber,
                        sLineItemDesc});
            // Two ref parameters give the reply three slots: the status at 0, then sLineItemNumber
            // at 1 and sLineItemDesc at 2, in the order the parameters are declared.
            sLineItemNumber = ((string)(results[1]));
            sLineItemDesc = ((string)(results[2]));
            // The status is read last, after both ref values have been written back.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetLineItemInfo(System.Guid gLineItemID, string sLineItemNumber, string sLineItemDesc, System.AsyncCallback callback, object asyncState) {
            // Sends the Guid and both strings by value; their updated values come from
            // EndGetLineItemInfo.
            return this.BeginInvoke("GetLineItemInfo", new object[] {
                        gLineItemID,
                        sLineItemNumber,
                        sLineItemDesc}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetLineItemInfo(System.IAsyncResult asyncResult, out string sLineItemNumber, out string sLineItemDesc) {
            // Rethrows any error before either out value is assigned.
            object[] results = this.EndInvoke(asyncResult);
            // Uses the same slot order as the blocking call: number at 1, description at 2.
            sLineItemNumber = ((string)(results[1]));
            sLineItemDesc = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLineItemInfoAsync(System.Guid gLineItemID, string sLineItemNumber, string sLineItemDesc) {
            // Forwards with a null userState.
            this.GetLineItemInfoAsync(gLineItemID, sLineItemNumber, sLineItemDesc, null);
        }
        
        /// <remarks/>
        public void GetLineItemInfoAsync(System.Guid gLineItemID, string sLineItemNumber, string sLineItemDesc, object userState) {
            // Creates the line-item completion delegate once per instance.
            if ((this.GetLineItemInfoOperationCompleted == null)) {
                this.GetLineItemInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLineItemInfoOperationCompleted);
            }
            // Both returned strings reach only the GetLineItemInfoCompleted handler on this path.
            this.InvokeAsync("GetLineItemInfo", new object[] {
                        gLineItemID,
                        sLineItemNumber,
                        sLineItemDesc}, this.GetLineItemInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the three-slot reply in GetLineItemInfoCompletedEventArgs and raises the event if
        /// anyone listens.
        /// </summary>
        private void OnGetLineItemInfoOperationCompleted(object arg) {
            if ((this.GetLineItemInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLineItemInfoCompleted(this, new GetLineItemInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineItemInfoVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLineItemInfoVersioned(string serializedInput, out string serializedOutput) {
            // serializedOutput is out, not ref, so it is left out of the request; only
            // serializedInput is sent.
            object[] results = this.Invoke("GetLineItemInfoVersioned", new object[] {
                        serializedInput});
            // The out parameter is assigned from the reply on every normal return; if Invoke
            // throws, this line is never reached.
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetLineItemInfoVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            // Takes no output parameter; the result string is available only from
            // EndGetLineItemInfoVersioned.
            return this.BeginInvoke("GetLineItemInfoVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetLineItemInfoVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            // Rethrows any failure from the call before serializedOutput is assigned.
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLineItemInfoVersionedAsync(string serializedInput) {
            // Forwards with a null userState.
            this.GetLineItemInfoVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetLineItemInfoVersionedAsync(string serializedInput, object userState) {
            // Creates the completion delegate for the versioned lookup on first use.
            if ((this.GetLineItemInfoVersionedOperationCompleted == null)) {
                this.GetLineItemInfoVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLineItemInfoVersionedOperationCompleted);
            }
            // Only serializedInput is sent; the output string reaches
            // GetLineItemInfoVersionedCompleted.
            this.InvokeAsync("GetLineItemInfoVersioned", new object[] {
                        serializedInput}, this.GetLineItemInfoVersionedOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetLineItemInfoVersionedCompleted with the reply array.
        /// </summary>
        private void OnGetLineItemInfoVersionedOperationCompleted(object arg) {
            if ((this.GetLineItemInfoVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLineItemInfoVersionedCompleted(this, new GetLineItemInfoVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNotificationsCountForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetNotificationsCountForUser(out int count) {
            // An empty argument array matches a request with no parameters, so the request carries
            // no user or filter values.
            object[] results = this.Invoke("GetNotificationsCountForUser", new object[0]);
            // The count is unboxed straight to int, so the reply must supply an integer value in
            // slot 1.
            count = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetNotificationsCountForUser(System.AsyncCallback callback, object asyncState) {
            // Starts the parameterless request without waiting.
            return this.BeginInvoke("GetNotificationsCountForUser", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetNotificationsCountForUser(System.IAsyncResult asyncResult, out int count) {
            // Rethrows any failure before count is assigned.
            object[] results = this.EndInvoke(asyncResult);
            // Reads the count from the same slot as the blocking call.
            count = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetNotificationsCountForUserAsync() {
            // Forwards with a null userState.
            this.GetNotificationsCountForUserAsync(null);
        }
        
        /// <remarks/>
        public void GetNotificationsCountForUserAsync(object userState) {
            // Creates the notifications-count completion delegate once per instance.
            if ((this.GetNotificationsCountForUserOperationCompleted == null)) {
                this.GetNotificationsCountForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetNotificationsCountForUserOperationCompleted);
            }
            // Sends no arguments; the count reaches GetNotificationsCountForUserCompleted.
            this.InvokeAsync("GetNotificationsCountForUser", new object[0], this.GetNotificationsCountForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the reply in GetNotificationsCountForUserCompletedEventArgs and raises the event
        /// if a handler exists.
        /// </summary>
        private void OnGetNotificationsCountForUserOperationCompleted(object arg) {
            if ((this.GetNotificationsCountForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetNotificationsCountForUserCompleted(this, new GetNotificationsCountForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNotificationsForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetNotificationsForUser(System.Guid userID, bool manufacturer, ref string sXML) {
            // userID and manufacturer are sent by value; sXML is sent and then replaced by the
            // returned notification XML.
            object[] results = this.Invoke("GetNotificationsForUser", new object[] {
                        userID,
                        manufacturer,
                        sXML});
            // The single ref parameter's new value is at index 1.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetNotificationsForUser(System.Guid userID, bool manufacturer, string sXML, System.AsyncCallback callback, object asyncState) {
            // Same three arguments in parameter order, started without blocking, with sXML sent by
            // value.
            return this.BeginInvoke("GetNotificationsForUser", new object[] {
                        userID,
                        manufacturer,
                        sXML}, callback, asyncState);
        }
    }
}
