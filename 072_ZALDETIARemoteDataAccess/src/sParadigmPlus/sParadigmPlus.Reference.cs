/*
 * Client-side SOAP proxy methods that call remote operations for users, message of the day, server
 * culture, client notes, pay terms and sales reps over HTTP, each reporting its outcome as a
 * ReturnCodes value. Most operations come in three forms that meet in the base protocol class: a
 * blocking call through Invoke, a Begin/End pair through BeginInvoke and EndInvoke, and an
 * event-based Async overload through InvokeAsync. All forms pass the operation name as a string,
 * which the base class uses to find the serialization settings of the attributed synchronous
 * method, so that method's name and the string must stay in step. Each response arrives as an
 * object array with the return code at index 0 and any ref values after it, in parameter order.
 * Event-based calls reuse one lazily built callback field per operation on the instance, and raise
 * the matching Completed event only when a handler is attached.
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
        /// Must receive the IAsyncResult that the matching Begin call on this instance returned.
        /// EndInvoke waits until the reply has arrived and rethrows any transport error or SOAP
        /// fault, so the cast below runs only for a call that finished. RemoveUser returns no ref
        /// values, so results holds just the return code at index 0.
        /// </summary>
        public ReturnCodes EndRemoveUser(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Passes null as userState, so the completion args carry no caller token and this call
        /// cannot later be picked out by a token.
        /// </summary>
        public void RemoveUserAsync(UserClient oUC) {
            this.RemoveUserAsync(oUC, null);
        }
        
        /// <summary>
        /// The delegate is built on first use and kept in RemoveUserOperationCompleted, so later
        /// calls reuse that one instance instead of allocating a new delegate each time.
        /// InvokeAsync returns at once; when the request ends, the base class posts an
        /// InvokeCompletedEventArgs to that delegate through the synchronization context captured
        /// when the call started, so a handler started from a UI thread runs back on that thread.
        /// </summary>
        public void RemoveUserAsync(UserClient oUC, object userState) {
            if ((this.RemoveUserOperationCompleted == null)) {
                this.RemoveUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRemoveUserOperationCompleted);
            }
            // userState comes back unchanged in the completion args, and it is the key CancelAsync
            // uses to cancel this pending call.
            this.InvokeAsync("RemoveUser", new object[] {
                        oUC}, this.RemoveUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once for each finished RemoveUserAsync call. When no handler is attached, the
        /// result and any error are dropped without notice.
        /// </summary>
        private void OnRemoveUserOperationCompleted(object arg) {
            if ((this.RemoveUserCompleted != null)) {
                // The cast holds because InvokeAsync always hands this callback an
                // InvokeCompletedEventArgs, whether the call succeeded, failed or was cancelled.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The raw Results array, the error, the cancelled flag and the userState are
                // passed on unchanged into the operation-specific args type, so reading the return
                // code there depends on the same index-0 layout as the synchronous path.
                this.RemoveUserCompleted(this, new RemoveUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Document/literal, wrapped: the request body is a single element named after the
        /// operation with oUC as its child, in the namespace given here, and the first string is
        /// sent as the SOAPAction value. The server dispatches on these names, so changing any of
        /// them changes what goes on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RemoveUserToClient", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes RemoveUserToClient(UserClient oUC) {
            // Invoke blocks until the response has been read and throws on a SOAP fault or an HTTP
            // failure, in which case no ReturnCodes value is produced. The string must equal this
            // method's name, because the base class finds the attribute above by it.
            object[] results = this.Invoke("RemoveUserToClient", new object[] {
                        oUC});
            // The deserializer builds results from this method's signature, so index 0 already
            // holds a boxed ReturnCodes and unboxing it succeeds.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the request without blocking. callback runs when the request ends, and asyncState
        /// is returned on the IAsyncResult; pass that IAsyncResult to EndRemoveUserToClient to
        /// obtain the code or to see the fault.
        /// </summary>
        public System.IAsyncResult BeginRemoveUserToClient(UserClient oUC, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RemoveUserToClient", new object[] {
                        oUC}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke rethrows anything the request raised, so a failed call surfaces here, not in
        /// the Begin call or in its callback.
        /// </summary>
        public ReturnCodes EndRemoveUserToClient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null userState, the same shortcut the other single-argument Async
        /// overloads take.
        /// </summary>
        public void RemoveUserToClientAsync(UserClient oUC) {
            this.RemoveUserToClientAsync(oUC, null);
        }
        
        /// <summary>
        /// Uses its own callback field, separate from the one RemoveUserAsync uses, so completions
        /// of the two operations reach only their own events.
        /// </summary>
        public void RemoveUserToClientAsync(UserClient oUC, object userState) {
            if ((this.RemoveUserToClientOperationCompleted == null)) {
                this.RemoveUserToClientOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRemoveUserToClientOperationCompleted);
            }
            // The argument array is packed in the same order as in the synchronous call, because
            // the base class matches it to that method's parameters by position.
            this.InvokeAsync("RemoveUserToClient", new object[] {
                        oUC}, this.RemoveUserToClientOperationCompleted, userState);
        }
        
        /// <summary>
        /// Converts the generic completion into RemoveUserToClientCompletedEventArgs for
        /// subscribers, and does nothing when the event has no handler.
        /// </summary>
        private void OnRemoveUserToClientOperationCompleted(object arg) {
            if ((this.RemoveUserToClientCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RemoveUserToClientCompleted(this, new RemoveUserToClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same namespace and binding style as the other operations; only the SOAPAction and the
        /// wrapper element name mark this as the create operation on the server.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateUserClient", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CreateUserClient(UserClient oUC) {
            // oUC is serialized whole into the request body. Only the return code is read from the
            // reply, so the proxy writes nothing back into the caller's object.
            object[] results = this.Invoke("CreateUserClient", new object[] {
                        oUC});
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Nothing is sent to the caller until EndCreateUserClient is called with the returned
        /// IAsyncResult; completion alone does not report the return code.
        /// </summary>
        public System.IAsyncResult BeginCreateUserClient(UserClient oUC, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CreateUserClient", new object[] {
                        oUC}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the same single-entry layout as the synchronous CreateUserClient.
        /// </summary>
        public ReturnCodes EndCreateUserClient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void CreateUserClientAsync(UserClient oUC) {
            this.CreateUserClientAsync(oUC, null);
        }
        
        /// <summary>
        /// The null check makes the delegate a one-time allocation per proxy instance; later calls
        /// reuse it.
        /// </summary>
        public void CreateUserClientAsync(UserClient oUC, object userState) {
            if ((this.CreateUserClientOperationCompleted == null)) {
                this.CreateUserClientOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCreateUserClientOperationCompleted);
            }
            this.InvokeAsync("CreateUserClient", new object[] {
                        oUC}, this.CreateUserClientOperationCompleted, userState);
        }
        
        /// <summary>
        /// Subscribers receive the Error and Cancelled values from the base class as they were set,
        /// so they need to check them before reading any result.
        /// </summary>
        private void OnCreateUserClientOperationCompleted(object arg) {
            if ((this.CreateUserClientCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CreateUserClientCompleted(this, new CreateUserClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Declares four ref floats, so the request carries all four current values and the
        /// response is expected to return them as outputs in the same order.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserMinMaxMargins", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserMinMaxMargins(System.Guid UserID, ref float MinMarkupPct, ref float MaxMarkupPct, ref float MinMarkupAmt, ref float MaxMarkupAmt) {
            // The argument order here fixes the element order in the request: UserID first, then
            // the four floats exactly as declared.
            object[] results = this.Invoke("GetUserMinMaxMargins", new object[] {
                        UserID,
                        MinMarkupPct,
                        MaxMarkupPct,
                        MinMarkupAmt,
                        MaxMarkupAmt});
            // results holds five entries: the code at index 0, then MinMarkupPct, MaxMarkupPct,
            // MinMarkupAmt and MaxMarkupAmt at indexes 1 to 4. For a reply carrying 5, 25, 1 and
            // 100, MinMarkupPct becomes 5, MaxMarkupPct 25, MinMarkupAmt 1 and MaxMarkupAmt 100.
            // Each slot is unboxed to float, which throws if that slot is null.
            MinMarkupPct = ((float)(results[1]));
            MaxMarkupPct = ((float)(results[2]));
            MinMarkupAmt = ((float)(results[3]));
            MaxMarkupAmt = ((float)(results[4]));
            // The code is read last, after all four ref values are set, so once this method
            // returns the caller's variables and the return code come from the same reply.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Takes the four floats by value because here they only go out with the request; their new
        /// values come back through the out parameters of EndGetUserMinMaxMargins.
        /// </summary>
        public System.IAsyncResult BeginGetUserMinMaxMargins(System.Guid UserID, float MinMarkupPct, float MaxMarkupPct, float MinMarkupAmt, float MaxMarkupAmt, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetUserMinMaxMargins", new object[] {
                        UserID,
                        MinMarkupPct,
                        MaxMarkupPct,
                        MinMarkupAmt,
                        MaxMarkupAmt}, callback, asyncState);
        }
        
        /// <summary>
        /// Sets the out parameters from results[1] to results[4] in the same order as the
        /// synchronous method, so all four are set whenever EndInvoke returns without throwing.
        /// </summary>
        public ReturnCodes EndGetUserMinMaxMargins(System.IAsyncResult asyncResult, out float MinMarkupPct, out float MaxMarkupPct, out float MinMarkupAmt, out float MaxMarkupAmt) {
            object[] results = this.EndInvoke(asyncResult);
            MinMarkupPct = ((float)(results[1]));
            MaxMarkupPct = ((float)(results[2]));
            MinMarkupAmt = ((float)(results[3]));
            MaxMarkupAmt = ((float)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The four float inputs are sent as given; the values the server returns reach the caller
        /// only through the completion event args.
        /// </summary>
        public void GetUserMinMaxMarginsAsync(System.Guid UserID, float MinMarkupPct, float MaxMarkupPct, float MinMarkupAmt, float MaxMarkupAmt) {
            this.GetUserMinMaxMarginsAsync(UserID, MinMarkupPct, MaxMarkupPct, MinMarkupAmt, MaxMarkupAmt, null);
        }
        
        /// <summary>
        /// Packs UserID and the four floats in declaration order, matching the synchronous method's
        /// parameters; reordering them here would send each value in the wrong element.
        /// </summary>
        public void GetUserMinMaxMarginsAsync(System.Guid UserID, float MinMarkupPct, float MaxMarkupPct, float MinMarkupAmt, float MaxMarkupAmt, object userState) {
            if ((this.GetUserMinMaxMarginsOperationCompleted == null)) {
                this.GetUserMinMaxMarginsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetUserMinMaxMarginsOperationCompleted);
            }
            this.InvokeAsync("GetUserMinMaxMargins", new object[] {
                        UserID,
                        MinMarkupPct,
                        MaxMarkupPct,
                        MinMarkupAmt,
                        MaxMarkupAmt}, this.GetUserMinMaxMarginsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion for the margin lookup: the returned floats are in the Results array handed to
        /// GetUserMinMaxMarginsCompletedEventArgs, at indexes 1 to 4.
        /// </summary>
        private void OnGetUserMinMaxMarginsOperationCompleted(object arg) {
            if ((this.GetUserMinMaxMarginsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetUserMinMaxMarginsCompleted(this, new GetUserMinMaxMarginsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// sXmlMsgOfTheDay is a ref string, so its current value goes out with the request and is
        /// replaced by the string the response returns.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllMessageOfTheDay", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllMessageOfTheDay(ref string sXmlMsgOfTheDay) {
            object[] results = this.Invoke("GetAllMessageOfTheDay", new object[] {
                        sXmlMsgOfTheDay});
            // Casting to string keeps a null slot as null, so the caller can receive null here
            // without an exception.
            sXmlMsgOfTheDay = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The string is sent by value; the returned text is read back through
        /// EndGetAllMessageOfTheDay.
        /// </summary>
        public System.IAsyncResult BeginGetAllMessageOfTheDay(string sXmlMsgOfTheDay, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllMessageOfTheDay", new object[] {
                        sXmlMsgOfTheDay}, callback, asyncState);
        }
        
        /// <summary>
        /// Index 1 holds the returned string and index 0 the code, the same layout as the
        /// synchronous call.
        /// </summary>
        public ReturnCodes EndGetAllMessageOfTheDay(System.IAsyncResult asyncResult, out string sXmlMsgOfTheDay) {
            object[] results = this.EndInvoke(asyncResult);
            sXmlMsgOfTheDay = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetAllMessageOfTheDayAsync(string sXmlMsgOfTheDay) {
            this.GetAllMessageOfTheDayAsync(sXmlMsgOfTheDay, null);
        }
        
        /// <summary>
        /// Reuses GetAllMessageOfTheDayOperationCompleted after the first call; the string sent is
        /// the caller's current value.
        /// </summary>
        public void GetAllMessageOfTheDayAsync(string sXmlMsgOfTheDay, object userState) {
            if ((this.GetAllMessageOfTheDayOperationCompleted == null)) {
                this.GetAllMessageOfTheDayOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllMessageOfTheDayOperationCompleted);
            }
            this.InvokeAsync("GetAllMessageOfTheDay", new object[] {
                        sXmlMsgOfTheDay}, this.GetAllMessageOfTheDayOperationCompleted, userState);
        }
        
        /// <summary>
        /// Hands the raw Results array on, so the returned string sits at index 1 for whoever reads
        /// the event args.
        /// </summary>
        private void OnGetAllMessageOfTheDayOperationCompleted(object arg) {
            if ((this.GetAllMessageOfTheDayCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllMessageOfTheDayCompleted(this, new GetAllMessageOfTheDayCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Same shape as GetAllMessageOfTheDay, one ref string and a return code, but under its own
        /// SOAPAction, so the server runs it as a separate operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMessageOfTheDayToApplications", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetMessageOfTheDayToApplications(ref string sXmlMsgOfTheDay) {
            // The string passed in is sent to the server and replaced by what the server returns,
            // so the caller's variable no longer holds its original value afterwards.
            object[] results = this.Invoke("GetMessageOfTheDayToApplications", new object[] {
                        sXmlMsgOfTheDay});
            sXmlMsgOfTheDay = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begins the request; the returned string is read only in
        /// EndGetMessageOfTheDayToApplications.
        /// </summary>
        public System.IAsyncResult BeginGetMessageOfTheDayToApplications(string sXmlMsgOfTheDay, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMessageOfTheDayToApplications", new object[] {
                        sXmlMsgOfTheDay}, callback, asyncState);
        }
        
        /// <summary>
        /// Assigns the out string before returning the code, matching the synchronous method's
        /// order.
        /// </summary>
        public ReturnCodes EndGetMessageOfTheDayToApplications(System.IAsyncResult asyncResult, out string sXmlMsgOfTheDay) {
            object[] results = this.EndInvoke(asyncResult);
            sXmlMsgOfTheDay = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetMessageOfTheDayToApplicationsAsync(string sXmlMsgOfTheDay) {
            this.GetMessageOfTheDayToApplicationsAsync(sXmlMsgOfTheDay, null);
        }
        
        /// <summary>
        /// The callback field is built once and then shared by every later async call of this
        /// operation on the instance.
        /// </summary>
        public void GetMessageOfTheDayToApplicationsAsync(string sXmlMsgOfTheDay, object userState) {
            if ((this.GetMessageOfTheDayToApplicationsOperationCompleted == null)) {
                this.GetMessageOfTheDayToApplicationsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetMessageOfTheDayToApplicationsOperationCompleted);
            }
            this.InvokeAsync("GetMessageOfTheDayToApplications", new object[] {
                        sXmlMsgOfTheDay}, this.GetMessageOfTheDayToApplicationsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Repacks the completion into GetMessageOfTheDayToApplicationsCompletedEventArgs; without
        /// a subscriber the returned string is discarded.
        /// </summary>
        private void OnGetMessageOfTheDayToApplicationsOperationCompleted(object arg) {
            if ((this.GetMessageOfTheDayToApplicationsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetMessageOfTheDayToApplicationsCompleted(this, new GetMessageOfTheDayToApplicationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// sCultureName is sent with whatever value the caller holds and is overwritten by the
        /// server's reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerCulture", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerCulture(ref string sCultureName) {
            object[] results = this.Invoke("GetServerCulture", new object[] {
                        sCultureName});
            // A null slot becomes a null sCultureName rather than an exception, because the cast
            // is to a reference type.
            sCultureName = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The culture name goes out by value; read the server's value through EndGetServerCulture.
        /// </summary>
        public System.IAsyncResult BeginGetServerCulture(string sCultureName, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetServerCulture", new object[] {
                        sCultureName}, callback, asyncState);
        }
        
        /// <summary>
        /// Follows the same two-entry results layout as the synchronous GetServerCulture.
        /// </summary>
        public ReturnCodes EndGetServerCulture(System.IAsyncResult asyncResult, out string sCultureName) {
            object[] results = this.EndInvoke(asyncResult);
            sCultureName = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetServerCultureAsync(string sCultureName) {
            this.GetServerCultureAsync(sCultureName, null);
        }
        
        /// <summary>
        /// Same lazy delegate set-up as the other Async overloads, kept in a field used by this
        /// operation alone.
        /// </summary>
        public void GetServerCultureAsync(string sCultureName, object userState) {
            if ((this.GetServerCultureOperationCompleted == null)) {
                this.GetServerCultureOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerCultureOperationCompleted);
            }
            this.InvokeAsync("GetServerCulture", new object[] {
                        sCultureName}, this.GetServerCultureOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetServerCultureCompleted only when it has a handler; the returned name sits at
        /// index 1 of the Results it carries.
        /// </summary>
        private void OnGetServerCultureOperationCompleted(object arg) {
            if ((this.GetServerCultureCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerCultureCompleted(this, new GetServerCultureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends UserID and the caller's current timestamp; only the timestamp is a ref value, so
        /// it is the only one read back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastMsgOfTheDayUpdated", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLastMsgOfTheDayUpdated(System.Guid UserID, ref System.DateTime lastMsgOfTheDayUpdated) {
            object[] results = this.Invoke("GetLastMsgOfTheDayUpdated", new object[] {
                        UserID,
                        lastMsgOfTheDayUpdated});
            // Unboxes results[1] to DateTime, so lastMsgOfTheDayUpdated takes the server's value
            // and a null slot would throw instead of producing a default date.
            lastMsgOfTheDayUpdated = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Both UserID and the timestamp go out by value; the updated timestamp is returned by
        /// EndGetLastMsgOfTheDayUpdated.
        /// </summary>
        public System.IAsyncResult BeginGetLastMsgOfTheDayUpdated(System.Guid UserID, System.DateTime lastMsgOfTheDayUpdated, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLastMsgOfTheDayUpdated", new object[] {
                        UserID,
                        lastMsgOfTheDayUpdated}, callback, asyncState);
        }
        
        /// <summary>
        /// Sets the out DateTime from index 1 before returning the code at index 0.
        /// </summary>
        public ReturnCodes EndGetLastMsgOfTheDayUpdated(System.IAsyncResult asyncResult, out System.DateTime lastMsgOfTheDayUpdated) {
            object[] results = this.EndInvoke(asyncResult);
            lastMsgOfTheDayUpdated = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetLastMsgOfTheDayUpdatedAsync(System.Guid UserID, System.DateTime lastMsgOfTheDayUpdated) {
            this.GetLastMsgOfTheDayUpdatedAsync(UserID, lastMsgOfTheDayUpdated, null);
        }
        
        /// <summary>
        /// The arguments are packed as UserID then lastMsgOfTheDayUpdated, the same order as the
        /// synchronous method's parameters.
        /// </summary>
        public void GetLastMsgOfTheDayUpdatedAsync(System.Guid UserID, System.DateTime lastMsgOfTheDayUpdated, object userState) {
            if ((this.GetLastMsgOfTheDayUpdatedOperationCompleted == null)) {
                this.GetLastMsgOfTheDayUpdatedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLastMsgOfTheDayUpdatedOperationCompleted);
            }
            this.InvokeAsync("GetLastMsgOfTheDayUpdated", new object[] {
                        UserID,
                        lastMsgOfTheDayUpdated}, this.GetLastMsgOfTheDayUpdatedOperationCompleted, userState);
        }
        
        /// <summary>
        /// Repacks the completion for subscribers; the updated timestamp is at index 1 of the
        /// Results it forwards.
        /// </summary>
        private void OnGetLastMsgOfTheDayUpdatedOperationCompleted(object arg) {
            if ((this.GetLastMsgOfTheDayUpdatedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetLastMsgOfTheDayUpdatedCompleted(this, new GetLastMsgOfTheDayUpdatedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// With InOut direction, the value in the proxy member named ZALDETIASoapHeaderValue is
        /// written as a SOAP header before the request is sent, and that member is replaced by the
        /// header the response carries. In this file only GetClientNotes and GetClientNoteTypes
        /// carry it. The header value lives on the proxy instance, so every call on that instance
        /// that carries the header reads and rewrites the same member.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientNotes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientNotes(System.Guid UserID, ref string sXML, System.Guid ClientID) {
            // The Begin and Async variants of GetClientNotes pass the same operation name, so they
            // take this method's header setting by name and send and update ZALDETIASoapHeaderValue
            // too.
            object[] results = this.Invoke("GetClientNotes", new object[] {
                        UserID,
                        sXML,
                        ClientID});
            // Only sXML is read back; UserID and ClientID go out with the request and are not
            // returned. Invoke has already applied the response header by this point, so
            // ZALDETIASoapHeaderValue holds the reply's header before this line runs.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Packs UserID, sXML and ClientID in declaration order, so the base class matches them to
        /// the synchronous GetClientNotes parameters by position.
        /// </summary>
        public System.IAsyncResult BeginGetClientNotes(System.Guid UserID, string sXML, System.Guid ClientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientNotes", new object[] {
                        UserID,
                        sXML,
                        ClientID}, callback, asyncState);
        }
        
        /// <summary>
        /// Only the sXML output is returned here; the updated header value is read from
        /// ZALDETIASoapHeaderValue, not from results.
        /// </summary>
        public ReturnCodes EndGetClientNotes(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetClientNotesAsync(System.Guid UserID, string sXML, System.Guid ClientID) {
            this.GetClientNotesAsync(UserID, sXML, ClientID, null);
        }
        
        /// <summary>
        /// Sends the same three arguments as the synchronous call, with the header handling shared
        /// through the operation name.
        /// </summary>
        public void GetClientNotesAsync(System.Guid UserID, string sXML, System.Guid ClientID, object userState) {
            if ((this.GetClientNotesOperationCompleted == null)) {
                this.GetClientNotesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientNotesOperationCompleted);
            }
            this.InvokeAsync("GetClientNotes", new object[] {
                        UserID,
                        sXML,
                        ClientID}, this.GetClientNotesOperationCompleted, userState);
        }
        
        /// <summary>
        /// The header reply is not part of the event args; subscribers read it from the proxy
        /// member.
        /// </summary>
        private void OnGetClientNotesOperationCompleted(object arg) {
            if ((this.GetClientNotesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientNotesCompleted(this, new GetClientNotesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Carries the same InOut header as GetClientNotes, so ZALDETIASoapHeaderValue is sent and
        /// then overwritten by this call as well.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientNoteTypes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientNoteTypes(ref string sXML) {
            // Only sXML goes in the body; the header goes with it, as for GetClientNotes.
            object[] results = this.Invoke("GetClientNoteTypes", new object[] {
                        sXML});
            // The returned note-type data replaces the caller's sXML, and a null slot yields null.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Starts the request with the header setting taken from GetClientNoteTypes by name.
        /// </summary>
        public System.IAsyncResult BeginGetClientNoteTypes(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientNoteTypes", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the code and sets sXML from the same reply that also updated
        /// ZALDETIASoapHeaderValue.
        /// </summary>
        public ReturnCodes EndGetClientNoteTypes(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetClientNoteTypesAsync(string sXML) {
            this.GetClientNoteTypesAsync(sXML, null);
        }
        
        /// <summary>
        /// Lazily creates this operation's completion delegate, then starts the request carrying
        /// the header.
        /// </summary>
        public void GetClientNoteTypesAsync(string sXML, object userState) {
            if ((this.GetClientNoteTypesOperationCompleted == null)) {
                this.GetClientNoteTypesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientNoteTypesOperationCompleted);
            }
            this.InvokeAsync("GetClientNoteTypes", new object[] {
                        sXML}, this.GetClientNoteTypesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetClientNoteTypesCompleted only when a handler is attached.
        /// </summary>
        private void OnGetClientNoteTypesOperationCompleted(object arg) {
            if ((this.GetClientNoteTypesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientNoteTypesCompleted(this, new GetClientNoteTypesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends ClientIDs as an array in a single request and receives one string in sXML for the
        /// whole call, not one per ID. Nothing here checks the array, so an empty array still makes
        /// the round trip.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPayTerms", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPayTerms(System.Guid[] ClientIDs, ref string sXML) {
            object[] results = this.Invoke("GetPayTerms", new object[] {
                        ClientIDs,
                        sXML});
            // The returned string replaces sXML, so any value the caller passed in is lost after
            // the call.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The ID array and the current sXML go out by value; the new sXML comes from
        /// EndGetPayTerms.
        /// </summary>
        public System.IAsyncResult BeginGetPayTerms(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPayTerms", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Same two-entry results layout as the synchronous GetPayTerms.
        /// </summary>
        public ReturnCodes EndGetPayTerms(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetPayTermsAsync(System.Guid[] ClientIDs, string sXML) {
            this.GetPayTermsAsync(ClientIDs, sXML, null);
        }
        
        /// <summary>
        /// Packs ClientIDs then sXML, matching the synchronous parameter order.
        /// </summary>
        public void GetPayTermsAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            if ((this.GetPayTermsOperationCompleted == null)) {
                this.GetPayTermsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPayTermsOperationCompleted);
            }
            this.InvokeAsync("GetPayTerms", new object[] {
                        ClientIDs,
                        sXML}, this.GetPayTermsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards Results unchanged, so the returned XML is at index 1 for subscribers.
        /// </summary>
        private void OnGetPayTermsOperationCompleted(object arg) {
            if ((this.GetPayTermsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPayTermsCompleted(this, new GetPayTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same request and response shape as GetPayTerms under a different SOAPAction, so the
        /// server treats the two as separate operations.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsPayTerms", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsPayTerms(System.Guid[] ClientIDs, ref string sXML) {
            // ClientIDs and the caller's sXML are serialized into the wrapper element for this
            // operation.
            object[] results = this.Invoke("GetClientsPayTerms", new object[] {
                        ClientIDs,
                        sXML});
            // Only sXML is read back; the ID array is not returned.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begins the request; its result is read through EndGetClientsPayTerms with the returned
        /// IAsyncResult.
        /// </summary>
        public System.IAsyncResult BeginGetClientsPayTerms(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientsPayTerms", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Sets sXML from index 1 and returns the code from index 0.
        /// </summary>
        public ReturnCodes EndGetClientsPayTerms(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetClientsPayTermsAsync(System.Guid[] ClientIDs, string sXML) {
            this.GetClientsPayTermsAsync(ClientIDs, sXML, null);
        }
        
        /// <summary>
        /// Reuses GetClientsPayTermsOperationCompleted after the first call on this instance.
        /// </summary>
        public void GetClientsPayTermsAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            if ((this.GetClientsPayTermsOperationCompleted == null)) {
                this.GetClientsPayTermsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientsPayTermsOperationCompleted);
            }
            this.InvokeAsync("GetClientsPayTerms", new object[] {
                        ClientIDs,
                        sXML}, this.GetClientsPayTermsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetClientsPayTermsCompleted only when it has a handler.
        /// </summary>
        private void OnGetClientsPayTermsOperationCompleted(object arg) {
            if ((this.GetClientsPayTermsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientsPayTermsCompleted(this, new GetClientsPayTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes an array of client IDs and returns a single XML string in sXML, the same shape as
        /// the pay-term calls.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSalesRep", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSalesRep(System.Guid[] ClientIDs, ref string sXML) {
            object[] results = this.Invoke("GetSalesRep", new object[] {
                        ClientIDs,
                        sXML});
            // Overwrites the caller's sXML with the returned string.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// The arguments go out by value; the returned string comes back through EndGetSalesRep.
        /// </summary>
        public System.IAsyncResult BeginGetSalesRep(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetSalesRep", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Reads the code and the string from the same two-entry layout as the synchronous call.
        /// </summary>
        public ReturnCodes EndGetSalesRep(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetSalesRepAsync(System.Guid[] ClientIDs, string sXML) {
            this.GetSalesRepAsync(ClientIDs, sXML, null);
        }
        
        /// <summary>
        /// Packs ClientIDs and sXML in declaration order before starting the request.
        /// </summary>
        public void GetSalesRepAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            if ((this.GetSalesRepOperationCompleted == null)) {
                this.GetSalesRepOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSalesRepOperationCompleted);
            }
            this.InvokeAsync("GetSalesRep", new object[] {
                        ClientIDs,
                        sXML}, this.GetSalesRepOperationCompleted, userState);
        }
        
        /// <summary>
        /// Repacks the completion into GetSalesRepCompletedEventArgs, and drops it when there is no
        /// subscriber.
        /// </summary>
        private void OnGetSalesRepOperationCompleted(object arg) {
            if ((this.GetSalesRepCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSalesRepCompleted(this, new GetSalesRepCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same shape as GetSalesRep but with its own SOAPAction, so it runs as a separate server
        /// operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsSalesRep", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsSalesRep(System.Guid[] ClientIDs, ref string sXML) {
            // Sends the ID array and the current sXML inside this operation's wrapper element.
            object[] results = this.Invoke("GetClientsSalesRep", new object[] {
                        ClientIDs,
                        sXML});
            // The returned string replaces sXML, and a null slot stays null.
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begins the request; pass the returned IAsyncResult to EndGetClientsSalesRep.
        /// </summary>
        public System.IAsyncResult BeginGetClientsSalesRep(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientsSalesRep", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <summary>
        /// Sets sXML from index 1 and returns the code from index 0.
        /// </summary>
        public ReturnCodes EndGetClientsSalesRep(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void GetClientsSalesRepAsync(System.Guid[] ClientIDs, string sXML) {
            this.GetClientsSalesRepAsync(ClientIDs, sXML, null);
        }
        
        /// <summary>
        /// Builds this operation's delegate once per instance, then starts the request.
        /// </summary>
        public void GetClientsSalesRepAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            if ((this.GetClientsSalesRepOperationCompleted == null)) {
                this.GetClientsSalesRepOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientsSalesRepOperationCompleted);
            }
            this.InvokeAsync("GetClientsSalesRep", new object[] {
                        ClientIDs,
                        sXML}, this.GetClientsSalesRepOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetClientsSalesRepCompleted with the raw Results array, where the returned XML is
        /// at index 1.
        /// </summary>
        private void OnGetClientsSalesRepOperationCompleted(object arg) {
            if ((this.GetClientsSalesRepCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientsSalesRepCompleted(this, new GetClientsSalesRepCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }


}
