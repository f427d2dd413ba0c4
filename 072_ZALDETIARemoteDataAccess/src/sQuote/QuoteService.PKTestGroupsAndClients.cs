/*
 * Client-side SOAP proxy operations for a remote service: client lookups plus queries, existence
 * checks, adds and deletes for PK test groups and tests. The synchronous methods call Invoke with
 * an operation name and an argument array. They read the ReturnCodes status from slot 0 of the
 * returned array and any out or ref value from slot 1. Most operations also have a Begin/End pair
 * built on BeginInvoke and EndInvoke, and an event-based Async path that caches one
 * SendOrPostCallback per operation and raises a Completed event from a private handler. The
 * synchronous methods' attributes send and receive the ZALDETIASoapHeaderValue header on each
 * call.
 */
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public void GetUsersToClientsAsync(object userState) {
            // The completion delegate is created on the first call and kept in a field, so later
            // GetUsersToClientsAsync calls reuse the same callback instead of allocating one each
            // time.
            if ((this.GetUsersToClientsOperationCompleted == null)) {
                // The delegate points at the private handler below, which turns the base class's
                // generic completion data into the typed event for this operation.
                this.GetUsersToClientsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUsersToClientsOperationCompleted);
            }
            // An empty argument array is sent because the operation takes no parameters. The base
            // class uses the name string to find the proxy method that carries the operation's
            // SOAP attributes, so the string must match that method's name exactly. The userState
            // object is handed back in the completion event and lets the base class tell
            // overlapping calls apart.
            this.InvokeAsync("GetUsersToClients", new object[0], this.GetUsersToClientsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once the asynchronous request finishes. The base class posts it through the
        /// synchronization context captured when InvokeAsync was called, so subscribers usually run
        /// on the starting thread, for example a UI thread.
        /// </summary>
        private void OnGetUsersToClientsOperationCompleted(object arg) {
            // With no subscriber attached the completion, including any error, is dropped without
            // notice.
            if ((this.GetUsersToClientsCompleted != null)) {
                // The posted argument is always the InvokeCompletedEventArgs built by the base
                // class; it carries the raw results array, any exception, the cancelled flag and
                // the caller's userState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw results array is passed on unconverted for the typed event args to
                // unpack. A server fault reaches the subscriber through Error rather than being
                // thrown here.
                this.GetUsersToClientsCompleted(this, new GetUsersToClientsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetParentClients", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetParentClients(out string nameGuidList) {
            // Blocks until the response arrives; a SOAP fault or transport failure is thrown from
            // this call. The wrapped, literal response is read into an array holding the return
            // value first and then each out or ref parameter in declaration order.
            object[] results = this.Invoke("GetParentClients", new object[0]);
            // Example: a reply carrying a status code and a list string gives results = { code,
            // list }, so nameGuidList receives results[1].
            nameGuidList = ((string)(results[1]));
            // The status code sits in slot 0 and is cast back from object before being returned
            // alongside the out value.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetParentClients(System.AsyncCallback callback, object asyncState) {
            // Starts the same request without blocking. The returned IAsyncResult must be passed
            // to EndGetParentClients to obtain the status code and list and to surface any
            // failure.
            return this.BeginInvoke("GetParentClients", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetParentClients(System.IAsyncResult asyncResult, out string nameGuidList) {
            // EndInvoke waits if the request is still running and rethrows any failure. It then
            // yields the same results layout as the synchronous call, so the slot indexes below
            // match GetParentClients.
            object[] results = this.EndInvoke(asyncResult);
            nameGuidList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetParentClientsAsync() {
            // Forwards with a null userState. The base class treats the state object as the key of
            // a pending call, so starting a second overlapping call with the same state can be
            // refused.
            this.GetParentClientsAsync(null);
        }
        
        /// <remarks/>
        public void GetParentClientsAsync(object userState) {
            // Lazily creates and caches the completion delegate, as the other Async methods do, so
            // it is built once per proxy instance.
            if ((this.GetParentClientsOperationCompleted == null)) {
                this.GetParentClientsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetParentClientsOperationCompleted);
            }
            // Uses the operation name string, not a delegate, to reach the SOAP metadata; renaming
            // GetParentClients without changing this string would break this path.
            this.InvokeAsync("GetParentClients", new object[0], this.GetParentClientsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raised on the captured context once the parent-client request ends, whether it
        /// succeeded, failed or was cancelled.
        /// </summary>
        private void OnGetParentClientsOperationCompleted(object arg) {
            // Skips building the event args when nobody has subscribed.
            if ((this.GetParentClientsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args receive the raw results, so the list string is still at index 1
                // and the status code at index 0 when they are read.
                this.GetParentClientsCompleted(this, new GetParentClientsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetChildClients", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetChildClients(out string nameGuidList) {
            // Same exchange as GetParentClients with a different operation name; no arguments are
            // sent and the reply supplies a status code and one string.
            object[] results = this.Invoke("GetChildClients", new object[0]);
            // The string in slot 1 is the child list returned by the service; the cast only
            // reinterprets the object and does not parse it.
            nameGuidList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetChildClients(System.AsyncCallback callback, object asyncState) {
            // Begin half of the non-blocking child-client request; pair it with EndGetChildClients
            // using the returned IAsyncResult.
            return this.BeginInvoke("GetChildClients", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetChildClients(System.IAsyncResult asyncResult, out string nameGuidList) {
            // EndInvoke blocks until completion if needed and rethrows any failure raised while
            // the request ran.
            object[] results = this.EndInvoke(asyncResult);
            nameGuidList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetChildClientsAsync() {
            // Convenience overload that supplies null as the userState.
            this.GetChildClientsAsync(null);
        }
        
        /// <remarks/>
        public void GetChildClientsAsync(object userState) {
            // Builds the callback only on first use and keeps it for every later child-client
            // request.
            if ((this.GetChildClientsOperationCompleted == null)) {
                this.GetChildClientsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetChildClientsOperationCompleted);
            }
            // The empty argument array matches an operation with no request parameters.
            this.InvokeAsync("GetChildClients", new object[0], this.GetChildClientsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Turns the generic completion data into GetChildClientsCompletedEventArgs for
        /// subscribers.
        /// </summary>
        private void OnGetChildClientsOperationCompleted(object arg) {
            if ((this.GetChildClientsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, error, cancellation flag and userState are forwarded unchanged.
                this.GetChildClientsCompleted(this, new GetChildClientsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientIDsForIntegrationID", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetClientIDsForIntegrationID(string IntegrationID, out string guidList) {
            // The single argument becomes the IntegrationID element of the wrapped request. Array
            // positions must follow this method's parameter order, because the serializer pairs
            // array entries with parameters by index.
            object[] results = this.Invoke("GetClientIDsForIntegrationID", new object[] {
                        IntegrationID});
            // The id list comes back as one string in slot 1; splitting it into separate ids is
            // left to the caller.
            guidList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientIDsForIntegrationID(string IntegrationID, System.AsyncCallback callback, object asyncState) {
            // Sends the same one-element argument array as the synchronous call without waiting
            // for the reply.
            return this.BeginInvoke("GetClientIDsForIntegrationID", new object[] {
                        IntegrationID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientIDsForIntegrationID(System.IAsyncResult asyncResult, out string guidList) {
            // Returns the list through out; the layout is again { status, guidList }.
            object[] results = this.EndInvoke(asyncResult);
            guidList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientIDsForIntegrationIDAsync(string IntegrationID) {
            // Forwards with a null userState, which identifies this pending call in the base
            // class.
            this.GetClientIDsForIntegrationIDAsync(IntegrationID, null);
        }
        
        /// <remarks/>
        public void GetClientIDsForIntegrationIDAsync(string IntegrationID, object userState) {
            // Creates the completion delegate once per proxy instance and keeps it for later
            // calls.
            if ((this.GetClientIDsForIntegrationIDOperationCompleted == null)) {
                this.GetClientIDsForIntegrationIDOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientIDsForIntegrationIDOperationCompleted);
            }
            // Starts the request; the integration id is the only value placed in the argument
            // array.
            this.InvokeAsync("GetClientIDsForIntegrationID", new object[] {
                        IntegrationID}, this.GetClientIDsForIntegrationIDOperationCompleted, userState);
        }
        
        /// <summary>
        /// Delivers the integration-id lookup result to subscribers through
        /// GetClientIDsForIntegrationIDCompletedEventArgs.
        /// </summary>
        private void OnGetClientIDsForIntegrationIDOperationCompleted(object arg) {
            if ((this.GetClientIDsForIntegrationIDCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Only raised when a handler is attached; otherwise the outcome is lost.
                this.GetClientIDsForIntegrationIDCompleted(this, new GetClientIDsForIntegrationIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllPKTestGroups", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetAllPKTestGroups(ref System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid clientID, int busSegID, string marketSegID) {
            // Six values are sent in signature order. Because arKeys is a ref parameter, its
            // current contents travel in the request as well as coming back in the response.
            object[] results = this.Invoke("GetAllPKTestGroups", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        clientID,
                        busSegID,
                        marketSegID});
            // The caller's array reference is replaced by the array read from the response, not
            // filled in place. For example, passing a 3-element array and receiving 5 keys leaves
            // arKeys pointing at a new 5-element array.
            arKeys = ((System.Guid[])(results[1]));
            // Status code from slot 0; the keys in arKeys are replaced before this value is
            // returned.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllPKTestGroups(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid clientID, int busSegID, string marketSegID, System.AsyncCallback callback, object asyncState) {
            // The ref parameter becomes a plain input here, since updated keys can only be read
            // once the call ends.
            return this.BeginInvoke("GetAllPKTestGroups", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        clientID,
                        busSegID,
                        marketSegID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllPKTestGroups(System.IAsyncResult asyncResult, out System.Guid[] arKeys) {
            // Hands back the keys through out, so the array passed to BeginGetAllPKTestGroups is
            // not itself updated by this pair.
            object[] results = this.EndInvoke(asyncResult);
            // Same slot 1 cast as the synchronous method, because the results layout does not
            // depend on how the call was started.
            arKeys = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllPKTestGroupsAsync(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid clientID, int busSegID, string marketSegID) {
            // Forwards every argument with a null userState.
            this.GetAllPKTestGroupsAsync(arKeys, userID, machineID, clientID, busSegID, marketSegID, null);
        }
        
        /// <remarks/>
        public void GetAllPKTestGroupsAsync(System.Guid[] arKeys, System.Guid userID, System.Guid machineID, System.Guid clientID, int busSegID, string marketSegID, object userState) {
            // Caches the completion delegate on first use so repeated test-group queries share it.
            if ((this.GetAllPKTestGroupsOperationCompleted == null)) {
                this.GetAllPKTestGroupsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllPKTestGroupsOperationCompleted);
            }
            // The argument order here must stay identical to the synchronous call's, because the
            // base class maps it onto that method's parameter list.
            this.InvokeAsync("GetAllPKTestGroups", new object[] {
                        arKeys,
                        userID,
                        machineID,
                        clientID,
                        busSegID,
                        marketSegID}, this.GetAllPKTestGroupsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for the test-group key query; the keys stay inside the raw results
        /// until the typed args unpack them.
        /// </summary>
        private void OnGetAllPKTestGroupsOperationCompleted(object arg) {
            if ((this.GetAllPKTestGroupsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled are forwarded so subscribers can tell failure apart from
                // success.
                this.GetAllPKTestGroupsCompleted(this, new GetAllPKTestGroupsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKTestGroupByName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetPKTestGroupByName(string Name, System.Guid clientID, ref string PKTestGroup) {
            // PKTestGroup is both sent and received: its incoming value is serialized into the
            // request, then replaced by the value in the response.
            object[] results = this.Invoke("GetPKTestGroupByName", new object[] {
                        Name,
                        clientID,
                        PKTestGroup});
            // Example: passing an empty string and receiving a group text from the service leaves
            // PKTestGroup holding that text once the call returns.
            PKTestGroup = ((string)(results[1]));
            // The status is returned after PKTestGroup has been overwritten, so both are current
            // together.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPKTestGroupByName(string Name, System.Guid clientID, string PKTestGroup, System.AsyncCallback callback, object asyncState) {
            // PKTestGroup is only an input in the Begin half; the End half returns the value from
            // the response.
            return this.BeginInvoke("GetPKTestGroupByName", new object[] {
                        Name,
                        clientID,
                        PKTestGroup}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPKTestGroupByName(System.IAsyncResult asyncResult, out string PKTestGroup) {
            // Waits for or collects the completed name lookup and rethrows any failure from it.
            object[] results = this.EndInvoke(asyncResult);
            // The out string is taken from slot 1, exactly as in the synchronous path.
            PKTestGroup = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPKTestGroupByNameAsync(string Name, System.Guid clientID, string PKTestGroup) {
            // Supplies a null userState for callers who start one lookup at a time.
            this.GetPKTestGroupByNameAsync(Name, clientID, PKTestGroup, null);
        }
        
        /// <remarks/>
        public void GetPKTestGroupByNameAsync(string Name, System.Guid clientID, string PKTestGroup, object userState) {
            // Lazily creates the shared callback for by-name group lookups.
            if ((this.GetPKTestGroupByNameOperationCompleted == null)) {
                this.GetPKTestGroupByNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKTestGroupByNameOperationCompleted);
            }
            // Name, client id and the current PKTestGroup value are sent in this order, matching
            // the synchronous signature.
            this.InvokeAsync("GetPKTestGroupByName", new object[] {
                        Name,
                        clientID,
                        PKTestGroup}, this.GetPKTestGroupByNameOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetPKTestGroupByNameCompleted with the raw results of the by-name lookup.
        /// </summary>
        private void OnGetPKTestGroupByNameOperationCompleted(object arg) {
            if ((this.GetPKTestGroupByNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The caller's userState is handed back so the subscriber can match this
                // completion to its request.
                this.GetPKTestGroupByNameCompleted(this, new GetPKTestGroupByNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKTestGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetPKTestGroup(int ID, ref string PKTestGroup) {
            // Looks up a group by numeric ID; the ref string is sent with its current value and
            // overwritten by the reply.
            object[] results = this.Invoke("GetPKTestGroup", new object[] {
                        ID,
                        PKTestGroup});
            // The group text from slot 1 replaces whatever the caller passed in.
            PKTestGroup = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPKTestGroup(int ID, string PKTestGroup, System.AsyncCallback callback, object asyncState) {
            // Non-blocking form; the string is sent but cannot be updated until EndGetPKTestGroup
            // is called.
            return this.BeginInvoke("GetPKTestGroup", new object[] {
                        ID,
                        PKTestGroup}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPKTestGroup(System.IAsyncResult asyncResult, out string PKTestGroup) {
            // EndInvoke gives the same { status, group } layout as the synchronous call.
            object[] results = this.EndInvoke(asyncResult);
            PKTestGroup = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPKTestGroupAsync(int ID, string PKTestGroup) {
            // Forwards with a null userState.
            this.GetPKTestGroupAsync(ID, PKTestGroup, null);
        }
        
        /// <remarks/>
        public void GetPKTestGroupAsync(int ID, string PKTestGroup, object userState) {
            // The delegate is built once per proxy and reused for every later group request by ID.
            if ((this.GetPKTestGroupOperationCompleted == null)) {
                this.GetPKTestGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPKTestGroupOperationCompleted);
            }
            // The argument order ID then PKTestGroup must match the synchronous method's parameter
            // order.
            this.InvokeAsync("GetPKTestGroup", new object[] {
                        ID,
                        PKTestGroup}, this.GetPKTestGroupOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for the request by ID; it does nothing when the event has no
        /// subscribers.
        /// </summary>
        private void OnGetPKTestGroupOperationCompleted(object arg) {
            if ((this.GetPKTestGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPKTestGroupCompleted(this, new GetPKTestGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PKGroupExists", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes PKGroupExists(int PKTestGroupID, [System.Xml.Serialization.XmlElementAttribute("pkGroupExists")] ref bool pkGroupExists1) {
            // The flag is serialized under the element name pkGroupExists set by
            // XmlElementAttribute, not under the C# name pkGroupExists1, so renaming the parameter
            // in code leaves the wire format unchanged.
            object[] results = this.Invoke("PKGroupExists", new object[] {
                        PKTestGroupID,
                        pkGroupExists1});
            // The answer is cast back to bool from slot 1, replacing the value the caller sent.
            pkGroupExists1 = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginPKGroupExists(int PKTestGroupID, bool pkGroupExists1, System.AsyncCallback callback, object asyncState) {
            // The flag is sent as an input only; its answer arrives through EndPKGroupExists.
            return this.BeginInvoke("PKGroupExists", new object[] {
                        PKTestGroupID,
                        pkGroupExists1}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndPKGroupExists(System.IAsyncResult asyncResult, out bool pkGroupExists1) {
            // Collects the existence result and rethrows any failure the request hit.
            object[] results = this.EndInvoke(asyncResult);
            // Slot 1 holds the flag in both the synchronous and the Begin/End paths.
            pkGroupExists1 = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void PKGroupExistsAsync(int PKTestGroupID, bool pkGroupExists1) {
            // Forwards with a null userState.
            this.PKGroupExistsAsync(PKTestGroupID, pkGroupExists1, null);
        }
        
        /// <remarks/>
        public void PKGroupExistsAsync(int PKTestGroupID, bool pkGroupExists1, object userState) {
            // Creates and caches the callback for the existence check on first use.
            if ((this.PKGroupExistsOperationCompleted == null)) {
                this.PKGroupExistsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPKGroupExistsOperationCompleted);
            }
            // Sends the group ID together with the caller's current flag value.
            this.InvokeAsync("PKGroupExists", new object[] {
                        PKTestGroupID,
                        pkGroupExists1}, this.PKGroupExistsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Reports the existence check to PKGroupExistsCompleted subscribers.
        /// </summary>
        private void OnPKGroupExistsOperationCompleted(object arg) {
            if ((this.PKGroupExistsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PKGroupExistsCompleted(this, new PKGroupExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PKGroupExistsByName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes PKGroupExistsByName(string Name, System.Guid clientID, ref bool pkGroupExists) {
            // Checks a group by name within one client; the ref flag is sent and then replaced by
            // the service's answer.
            object[] results = this.Invoke("PKGroupExistsByName", new object[] {
                        Name,
                        clientID,
                        pkGroupExists});
            // The flag from slot 1 overwrites the input, so its value before the call has no
            // effect on the result seen here.
            pkGroupExists = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginPKGroupExistsByName(string Name, System.Guid clientID, bool pkGroupExists, System.AsyncCallback callback, object asyncState) {
            // Name, client id and flag go out in signature order without waiting for the reply.
            return this.BeginInvoke("PKGroupExistsByName", new object[] {
                        Name,
                        clientID,
                        pkGroupExists}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndPKGroupExistsByName(System.IAsyncResult asyncResult, out bool pkGroupExists) {
            // Reads back the by-name existence flag through out.
            object[] results = this.EndInvoke(asyncResult);
            pkGroupExists = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void PKGroupExistsByNameAsync(string Name, System.Guid clientID, bool pkGroupExists) {
            // Null userState overload for a single pending by-name check.
            this.PKGroupExistsByNameAsync(Name, clientID, pkGroupExists, null);
        }
        
        /// <remarks/>
        public void PKGroupExistsByNameAsync(string Name, System.Guid clientID, bool pkGroupExists, object userState) {
            // One cached delegate serves every by-name group check made on this proxy.
            if ((this.PKGroupExistsByNameOperationCompleted == null)) {
                this.PKGroupExistsByNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPKGroupExistsByNameOperationCompleted);
            }
            // Same three-element argument array as the synchronous call, in the same order.
            this.InvokeAsync("PKGroupExistsByName", new object[] {
                        Name,
                        clientID,
                        pkGroupExists}, this.PKGroupExistsByNameOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the by-name group check outcome to its typed completion event.
        /// </summary>
        private void OnPKGroupExistsByNameOperationCompleted(object arg) {
            if ((this.PKGroupExistsByNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PKGroupExistsByNameCompleted(this, new PKGroupExistsByNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PKTestExists", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes PKTestExists(int PKTestID, [System.Xml.Serialization.XmlElementAttribute("pkTestExists")] ref bool pkTestExists1) {
            // As in PKGroupExists, XmlElementAttribute sends the flag under the name pkTestExists
            // rather than the C# name pkTestExists1.
            object[] results = this.Invoke("PKTestExists", new object[] {
                        PKTestID,
                        pkTestExists1});
            // Slot 1 holds the flag after deserialization; it replaces the value passed in.
            pkTestExists1 = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginPKTestExists(int PKTestID, bool pkTestExists1, System.AsyncCallback callback, object asyncState) {
            // Starts the test existence check; the flag is sent but not updated in the Begin/End
            // pair.
            return this.BeginInvoke("PKTestExists", new object[] {
                        PKTestID,
                        pkTestExists1}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndPKTestExists(System.IAsyncResult asyncResult, out bool pkTestExists1) {
            // Rethrows any failure, then returns the status and the flag taken from slot 1.
            object[] results = this.EndInvoke(asyncResult);
            pkTestExists1 = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void PKTestExistsAsync(int PKTestID, bool pkTestExists1) {
            // Forwards with a null userState.
            this.PKTestExistsAsync(PKTestID, pkTestExists1, null);
        }
        
        /// <remarks/>
        public void PKTestExistsAsync(int PKTestID, bool pkTestExists1, object userState) {
            // Builds the test existence callback once and keeps it for later calls.
            if ((this.PKTestExistsOperationCompleted == null)) {
                this.PKTestExistsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPKTestExistsOperationCompleted);
            }
            // The test ID and current flag form the request body in signature order.
            this.InvokeAsync("PKTestExists", new object[] {
                        PKTestID,
                        pkTestExists1}, this.PKTestExistsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises PKTestExistsCompleted with the raw results once the check ends.
        /// </summary>
        private void OnPKTestExistsOperationCompleted(object arg) {
            if ((this.PKTestExistsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PKTestExistsCompleted(this, new PKTestExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientIDFromPKGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes GetClientIDFromPKGroup(int PKTestGroupID, [System.Xml.Serialization.XmlElementAttribute("pkTestGroupID")] ref System.Guid pkTestGroupID1) {
            // The ref Guid travels under the element name pkTestGroupID given by its
            // XmlElementAttribute, while the int argument PKTestGroupID is a separate element; XML
            // names are case-sensitive, so the two stay distinct on the wire.
            object[] results = this.Invoke("GetClientIDFromPKGroup", new object[] {
                        PKTestGroupID,
                        pkTestGroupID1});
            // The Guid from slot 1 is unboxed and replaces the Guid the caller passed in.
            pkTestGroupID1 = ((System.Guid)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientIDFromPKGroup(int PKTestGroupID, System.Guid pkTestGroupID1, System.AsyncCallback callback, object asyncState) {
            // The Guid is only an input here; the reply value comes back through
            // EndGetClientIDFromPKGroup.
            return this.BeginInvoke("GetClientIDFromPKGroup", new object[] {
                        PKTestGroupID,
                        pkTestGroupID1}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientIDFromPKGroup(System.IAsyncResult asyncResult, out System.Guid pkTestGroupID1) {
            // Same results layout as the synchronous call: status in slot 0, Guid in slot 1.
            object[] results = this.EndInvoke(asyncResult);
            pkTestGroupID1 = ((System.Guid)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientIDFromPKGroupAsync(int PKTestGroupID, System.Guid pkTestGroupID1) {
            // Null userState overload for a single pending request.
            this.GetClientIDFromPKGroupAsync(PKTestGroupID, pkTestGroupID1, null);
        }
        
        /// <remarks/>
        public void GetClientIDFromPKGroupAsync(int PKTestGroupID, System.Guid pkTestGroupID1, object userState) {
            // Lazily creates the shared completion delegate for this lookup.
            if ((this.GetClientIDFromPKGroupOperationCompleted == null)) {
                this.GetClientIDFromPKGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientIDFromPKGroupOperationCompleted);
            }
            // The int ID and the current Guid are sent in that order to match the synchronous
            // signature and its element names.
            this.InvokeAsync("GetClientIDFromPKGroup", new object[] {
                        PKTestGroupID,
                        pkTestGroupID1}, this.GetClientIDFromPKGroupOperationCompleted, userState);
        }
        
        /// <summary>
        /// Turns the generic completion data into GetClientIDFromPKGroupCompletedEventArgs.
        /// </summary>
        private void OnGetClientIDFromPKGroupOperationCompleted(object arg) {
            if ((this.GetClientIDFromPKGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientIDFromPKGroupCompleted(this, new GetClientIDFromPKGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PKTestExistsByName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes PKTestExistsByName(string Name, System.Guid clientID, ref bool pkTestExists) {
            // Checks a test by name within one client; the ref flag is sent and replaced from the
            // reply.
            object[] results = this.Invoke("PKTestExistsByName", new object[] {
                        Name,
                        clientID,
                        pkTestExists});
            // After this assignment the flag reflects only the service's answer.
            pkTestExists = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginPKTestExistsByName(string Name, System.Guid clientID, bool pkTestExists, System.AsyncCallback callback, object asyncState) {
            // Sends name, client id and flag without blocking; read the answer with
            // EndPKTestExistsByName.
            return this.BeginInvoke("PKTestExistsByName", new object[] {
                        Name,
                        clientID,
                        pkTestExists}, callback, asyncState);
        }

        /// <remarks/>
        public ReturnCodes EndPKTestExistsByName(System.IAsyncResult asyncResult, out bool pkTestExists) {
            // Blocks if needed until the by-name test check finishes, rethrowing any failure.
            object[] results = this.EndInvoke(asyncResult);
            pkTestExists = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void PKTestExistsByNameAsync(string Name, System.Guid clientID, bool pkTestExists) {
            // Forwards with a null userState.
            this.PKTestExistsByNameAsync(Name, clientID, pkTestExists, null);
        }
        
        /// <remarks/>
        public void PKTestExistsByNameAsync(string Name, System.Guid clientID, bool pkTestExists, object userState) {
            // Creates the callback for by-name test checks once per proxy.
            if ((this.PKTestExistsByNameOperationCompleted == null)) {
                this.PKTestExistsByNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPKTestExistsByNameOperationCompleted);
            }
            // Argument order must match PKTestExistsByName's parameters, because the base class
            // pairs them by position.
            this.InvokeAsync("PKTestExistsByName", new object[] {
                        Name,
                        clientID,
                        pkTestExists}, this.PKTestExistsByNameOperationCompleted, userState);
        }
        
        /// <summary>
        /// Delivers the by-name test check to PKTestExistsByNameCompleted subscribers, if any.
        /// </summary>
        private void OnPKTestExistsByNameOperationCompleted(object arg) {
            if ((this.PKTestExistsByNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.PKTestExistsByNameCompleted(this, new PKTestExistsByNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddPKTestGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes AddPKTestGroup(string Group, ref int PkTestGroupID) {
            // Sends the group text and the current PkTestGroupID; the ID is a ref parameter, so it
            // travels in the request and comes back in the reply.
            object[] results = this.Invoke("AddPKTestGroup", new object[] {
                        Group,
                        PkTestGroupID});
            // Example: passing 0 and receiving 17 in slot 1 leaves PkTestGroupID equal to 17 after
            // the call.
            PkTestGroupID = ((int)(results[1]));
            // The status is returned after the ID has been updated, so the caller can check both
            // together.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginAddPKTestGroup(string Group, int PkTestGroupID, System.AsyncCallback callback, object asyncState) {
            // The ID is only an input here; the value the service sends back is read through
            // EndAddPKTestGroup.
            return this.BeginInvoke("AddPKTestGroup", new object[] {
                        Group,
                        PkTestGroupID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndAddPKTestGroup(System.IAsyncResult asyncResult, out int PkTestGroupID) {
            // Returns the status and delivers the ID from slot 1 through out.
            object[] results = this.EndInvoke(asyncResult);
            PkTestGroupID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void AddPKTestGroupAsync(string Group, int PkTestGroupID) {
            // Forwards with a null userState.
            this.AddPKTestGroupAsync(Group, PkTestGroupID, null);
        }
        
        /// <remarks/>
        public void AddPKTestGroupAsync(string Group, int PkTestGroupID, object userState) {
            // One cached delegate handles completion for every group add made on this proxy.
            if ((this.AddPKTestGroupOperationCompleted == null)) {
                this.AddPKTestGroupOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddPKTestGroupOperationCompleted);
            }
            // Group text and ID are sent in signature order, as in the synchronous add.
            this.InvokeAsync("AddPKTestGroup", new object[] {
                        Group,
                        PkTestGroupID}, this.AddPKTestGroupOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises AddPKTestGroupCompleted; the new ID stays in the raw results for the typed args
        /// to read.
        /// </summary>
        private void OnAddPKTestGroupOperationCompleted(object arg) {
            if ((this.AddPKTestGroupCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddPKTestGroupCompleted(this, new AddPKTestGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeletePKTestGroup", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        public ReturnCodes DeletePKTestGroup(int ID) {
            // Has no out or ref parameters, so the results array carries only the return value in
            // slot 0.
            object[] results = this.Invoke("DeletePKTestGroup", new object[] {
                        ID});
            // The status code is the only outcome of a delete, so callers must inspect it to learn
            // whether the delete took effect.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginDeletePKTestGroup(int ID, System.AsyncCallback callback, object asyncState) {
            // Starts the delete without blocking; the returned IAsyncResult must be passed to
            // EndDeletePKTestGroup.
            return this.BeginInvoke("DeletePKTestGroup", new object[] {
                        ID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndDeletePKTestGroup(System.IAsyncResult asyncResult) {
            // With no out values, End only waits for the delete, rethrows any failure and yields
            // the status from slot 0.
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
    }
}
