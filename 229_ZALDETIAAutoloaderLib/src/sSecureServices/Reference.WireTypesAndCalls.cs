// The rest of the web reference that the proxy class uses: the wire types (the server's ReturnCodes, as
// WeltaRia.WebCommon declares them), the session header, and the delegates and event-args classes of its asynchronous
// calls, and the calls that the data access makes.
namespace ZALDETIA.AutoloaderLib.sSecureServices {
    using System;

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class UserData {
        /// <summary>
        /// XmlSerializer writes these public fields as elements in declaration order, and a null
        /// string field is left out of the message.
        /// </summary>
        public string UserName;
        public string Password;
        /// <summary>
        /// Guid fields are value types, so they are always written, even when never set.
        /// </summary>
        public System.Guid MachineID;
        public System.Guid UserID;
        /// <summary>
        /// Because AuthenticateUserApp takes userData by ref, the SessionID the server sends back
        /// replaces the one the caller sent.
        /// </summary>
        public string SessionID;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class UserXml {
        /// <summary>
        /// The client list travels as one string, so any XML in it is escaped as text inside the
        /// SOAP body rather than sent as nested elements.
        /// </summary>
        public string sUserToClientXml;
    }

    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <summary>
        /// Starts the call and returns at once. The result comes back only through the
        /// GetScheduleInfoForGroupByDateCompleted event, and userState comes back unchanged in the
        /// event args so a handler can tell overlapping calls apart.
        /// </summary>
        public void GetScheduleInfoForGroupByDateAsync(string XML, System.DateTime dtDate, int iResourceGroupID, object userState) {
            // The completion callback is built on the first call and reused after that, so
            // repeated async calls share one delegate.
            if ((this.GetScheduleInfoForGroupByDateOperationCompleted == null)) {
                this.GetScheduleInfoForGroupByDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetScheduleInfoForGroupByDateOperationCompleted);
            }
            // The values in the object array must follow the web method's parameter order: XML,
            // then the date, then the group ID.
            this.InvokeAsync("GetScheduleInfoForGroupByDate", new object[] { XML, dtDate, iResourceGroupID }, this.GetScheduleInfoForGroupByDateOperationCompleted, userState);
        }

        /// <summary>
        /// Runs when the async call finishes. If no handler is subscribed, the results are dropped
        /// and nothing reports the outcome or a failure.
        /// </summary>
        private void OnGetScheduleInfoForGroupByDateOperationCompleted(object arg) {
            if ((this.GetScheduleInfoForGroupByDateCompleted != null)) {
                // InvokeAsync always hands its callback an InvokeCompletedEventArgs, which is why
                // this cast holds.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error and Cancelled are passed on as they are. Reading Result on the
                // new args rethrows a stored error, so a handler should check Error or Cancelled
                // first.
                this.GetScheduleInfoForGroupByDateCompleted(this, new GetScheduleInfoForGroupByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        private bool IsLocalFileSystemWebService(string url) {
            // Null and empty URLs short-circuit to false before Uri parsing, which would throw on
            // them.
            if (url == null || url == string.Empty) {
                return false;
            }
            // A relative or malformed URL makes this constructor throw UriFormatException, which
            // propagates to the caller.
            System.Uri wsUri = new System.Uri(url);
            // The port test runs first, so a remote host on a high port still fails on the host
            // comparison.
            return wsUri.Port >= 1024 && string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0;
        }

        /// <summary>
        /// The session header is sent with the request and refreshed from the response, so after
        /// this call the header member named in the attribute holds whatever the server returned.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserApp", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AuthenticateUserApp(ref UserData userData, string AuthenticationKey, AuthApplications application) {
            // Invoke sends the request synchronously and throws SoapException on a server fault.
            // Its array holds the return value first and then each ref or out value in parameter
            // order.
            object[] results = this.Invoke("AuthenticateUserApp", new object[] { userData, AuthenticationKey, application });
            // results[1] is the server's copy of userData, and it replaces the caller's object
            // entirely. Fields the server leaves out come back as their defaults.
            userData = ((UserData)(results[1]));
            // results[0] is the return value, converted to ReturnCodes from the enum name carried
            // in the XML.
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Sends a single string and returns a single string, with no typed fields; what the text
        /// holds is up to the server.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserAppVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string AuthenticateUserAppVersioned(string p0) {
            // p0 becomes the only request element, and with no ref or out parameters the array has
            // just the return value.
            object[] results = this.Invoke("AuthenticateUserAppVersioned", new object[] { p0 });
            return ((string)(results[0]));
        }
        /// <summary>
        /// Every ref argument goes out with the request and comes back replaced, so userID,
        /// sessionID and passwordExpirationDate hold the server's values after the call.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserSimple", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AuthenticateUserSimple(string username, string password, ref System.Guid userID, ref string sessionID, string AuthenticationKey, ref System.DateTime passwordExpirationDate) {
            // All six arguments are sent, including the current values of the three ref
            // parameters.
            object[] results = this.Invoke("AuthenticateUserSimple", new object[] { username, password, userID, sessionID, AuthenticationKey, passwordExpirationDate });
            // Items 1 to 3 follow the declaration order of the ref parameters: userID, then
            // sessionID, then passwordExpirationDate.
            userID = ((System.Guid)(results[1]));
            sessionID = ((string)(results[2]));
            passwordExpirationDate = ((System.DateTime)(results[3]));
            // Only the bool reports success, so the three ref values are set even when it is
            // false.
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Unlike AuthenticateUserSimple, the credentials go out as byte arrays together with a
        /// KeyID. The four out values are not sent; they are only read from the response.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserSimple2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AuthenticateUserSimple2(byte[] encryptedUserName, byte[] encryptedPassword, byte[] encryptedAuthenticationKey, long KeyID, out System.Guid userID, out string sessionID, out System.DateTime passwordExpirationDate, out byte[] encryptedSessionKey) {
            // Only the four inputs are sent, because out parameters carry no request value.
            object[] results = this.Invoke("AuthenticateUserSimple2", new object[] { encryptedUserName, encryptedPassword, encryptedAuthenticationKey, KeyID });
            userID = ((System.Guid)(results[1]));
            sessionID = ((string)(results[2]));
            passwordExpirationDate = ((System.DateTime)(results[3]));
            // results[4] is the last out parameter. A null response element leaves
            // encryptedSessionKey null.
            encryptedSessionKey = ((byte[])(results[4]));
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Same signature and result layout as AuthenticateUserSimple2; only the SOAP action and
        /// operation name differ, so the server decides what sets the two apart.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AuthenticateUserSimple3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AuthenticateUserSimple3(byte[] encryptedUserName, byte[] encryptedPassword, byte[] encryptedAuthenticationKey, long KeyID, out System.Guid userID, out string sessionID, out System.DateTime passwordExpirationDate, out byte[] encryptedSessionKey) {
            // Only the operation name differs from the Simple2 call, so the same four inputs
            // produce the same five-item result layout.
            object[] results = this.Invoke("AuthenticateUserSimple3", new object[] { encryptedUserName, encryptedPassword, encryptedAuthenticationKey, KeyID });
            userID = ((System.Guid)(results[1]));
            sessionID = ((string)(results[2]));
            passwordExpirationDate = ((System.DateTime)(results[3]));
            encryptedSessionKey = ((byte[])(results[4]));
            return ((bool)(results[0]));
        }
        /// <summary>
        /// The password comes back as an out string next to a ReturnCodes value, so the caller
        /// should check the code before trusting Password.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCenterpointDBPassword", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCenterpointDBPassword(out string Password) {
            // The empty array means no body parameters are sent; the session still goes out in the
            // header.
            object[] results = this.Invoke("GetCenterpointDBPassword", new object[] {  });
            // Password is set from the response whatever the return code is.
            Password = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// This call returns void, so the ref parameter is the only value in the result array.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClients", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void GetClients(System.Guid UserID, ref UserXml userXml) {
            // userXml is sent as the current object and read back at index 0, because there is no
            // return value in front of it.
            object[] results = this.Invoke("GetClients", new object[] { UserID, userXml });
            // The returned UserXml replaces the caller's reference, so any other reference to the
            // old object keeps the old data.
            userXml = ((UserXml)(results[0]));
        }
        /// <summary>
        /// options is both sent and returned, and it is the first request element, ahead of the two
        /// Guids.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserCacheOptions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void GetUserCacheOptions(ref string options, System.Guid UserID, System.Guid MachineID) {
            // The array order is options, UserID, MachineID, which matches the parameter order
            // rather than putting the ref value last.
            object[] results = this.Invoke("GetUserCacheOptions", new object[] { options, UserID, MachineID });
            // With a void return, the updated options sit at index 0.
            options = ((string)(results[0]));
        }
        /// <summary>
        /// inputParams is sent as a string and outputParams only received, with a ReturnCodes
        /// status at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InitializeVersioning", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeVersioning(string inputParams, out string outputParams) {
            // outputParams is not in the request array because it is an out parameter.
            object[] results = this.Invoke("InitializeVersioning", new object[] { inputParams });
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns the server's bool reply; an unreachable server makes Invoke throw instead of
        /// returning false.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsAlive", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsAlive() {
            // No arguments are sent; the header still goes with the request.
            object[] results = this.Invoke("IsAlive", new object[] {  });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Exchanges one string for another. The proxy does no processing of either value.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/KeyExchange", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string KeyExchange(string p0) {
            // The reply at results[0] is returned unchanged.
            object[] results = this.Invoke("KeyExchange", new object[] { p0 });
            return ((string)(results[0]));
        }

    }

    /// <summary>
    /// XmlSerializer writes these members by name, so the names must match the server's. A name it
    /// does not know makes deserialization of the response fail.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum ReturnCodes {
        /// <summary>
        /// Ordinals count from 0: BadUserNameOrPassword is 0 and Success is 4, so an unassigned
        /// ReturnCodes variable reads as BadUserNameOrPassword, not Success.
        /// </summary>
        BadUserNameOrPassword, NetworkProblems, InvalidSessionID, BadUserID, Success, SystemClosed, UserLocked, SystemError,
        /// <summary>
        /// This line runs from QuoteExpired at 8 to InvalidDirectory at 14; the ordinals only
        /// matter to casts and comparisons inside the process.
        /// </summary>
        QuoteExpired, QuoteInvalid, ServerError, DataConcurrencyError, DBNull, AccessServerDatabaseError, InvalidDirectory,
        /// <summary>
        /// SuccessButPasswordAboutToExpire (20) is a separate member from Success, so a check for
        /// Success alone does not match it.
        /// </summary>
        InvalidFile, QuoteLocked, UserNotFound, Canceled, SupportIssue, SuccessButPasswordAboutToExpire, PasswordExpired,
        /// <summary>
        /// DataNotFoundInDatabase is 22 and InactiveUser is 26; adding a member anywhere but the
        /// end shifts the ordinals of the ones after it.
        /// </summary>
        DataNotFoundInDatabase, NotFinished, InvalidUserForApplication, InvalidAuthenticationKey, InactiveUser,
        /// <summary>
        /// FileNotFound is the last of 32 members, at ordinal 31.
        /// </summary>
        QuoteHasBeenArchived, InvalidDeviceForUser, ServerUpdating, IncompatibleVersion, FileNotFound
    }
    /// <summary>
    /// Like ReturnCodes, these go over the wire by name, so the names must match the server's.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum AuthApplications {
        /// <summary>
        /// NotSpecified is ordinal 0, so an unassigned AuthApplications value is sent as
        /// NotSpecified.
        /// </summary>
        NotSpecified, CenterPoint, CalnoVio, ZalnoTix, BOMGenerator, PKTestHarness, CreateLocalDatabase, Autoloader, Upgrader, CacheManager
    }
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ZALDETIASoapHeader : System.Web.Services.Protocols.SoapHeader {
        /// <summary>
        /// The session ID the header carries. Because the proxy's header is declared InOut, this
        /// value goes out with every call and is overwritten from each response.
        /// </summary>
        public string SessionID;
    }
    /// <summary>
    /// Handlers of this and most delegates below receive only the base AsyncCompletedEventArgs, so
    /// they can read Error, Cancelled and UserState but get no typed result.
    /// </summary>
    public delegate void AddLockCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void AddToEmailQueueCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void AuthenticateMachineIDCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void AuthenticateUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Because this handler gets only base args, an async caller cannot read the ReturnCodes or the
    /// updated UserData; the synchronous AuthenticateUserApp returns both.
    /// </summary>
    public delegate void AuthenticateUserAppCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so the string reply that AuthenticateUserAppVersioned returns is not
    /// available to this handler.
    /// </summary>
    public delegate void AuthenticateUserAppVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so this handler does not see the bool or the three ref values that
    /// AuthenticateUserSimple returns.
    /// </summary>
    public delegate void AuthenticateUserSimpleCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so the encrypted session key and other out values of AuthenticateUserSimple2
    /// do not reach this handler.
    /// </summary>
    public delegate void AuthenticateUserSimple2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Same shape as the Simple2 handler, with the same limit: no access to the out values.
    /// </summary>
    public delegate void AuthenticateUserSimple3CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CancelAppointmentCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CheckUserAccessToResourceSchedulesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CheckUserAvailabilityCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CompleteAppointmentCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CreateUserClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DealerCallBackNeedsQuestionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DealerCallBackSaveResponseCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteAppointmentCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteAttributeSignOffDisclaimerCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteInstallationChargesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteQuoteWFInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteResourceGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteTaskCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteTouchTimeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteTouchTimePricingCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteTouchTimeRelationshipsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteWorkflowCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteWorkflowGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void FillHistoricalServiceTableCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void FillUserDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void FillUserDataVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void FindWorkflowCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAccessoryManagementCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllCenterpointViewsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllCustomerPriceItemsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllLocalizationsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllMessageOfTheDayCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllPricingProfilesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllQuoteWFInfosCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllReportsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllTasksCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllTouchTimeDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllTouchTimeRelationshipsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllTouchTimesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllUsersCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllWarrantiesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllWarrantyLengthsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllWorkflowGroupsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllWorkflowsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAppointmentCancellationReasonsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAttributeSignOffDisclaimerCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAvailableSchedulePercentagesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetBrandVersionFilteringRulesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetBusinessSegmentsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so this handler does not get the password that GetCenterpointDBPassword
    /// returns as an out value.
    /// </summary>
    public delegate void GetCenterpointDBPasswordCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCentralizedProductFilterRuleVersionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientDisclaimersForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientExternalClientSearchUpdateTimeStampCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientExternalClientSearchUpdateTimeStamp2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientInformationCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientInstallersCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientListForContactInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// One of the few handlers with typed args: GetClientListForUserCompletedEventArgs exposes a
    /// ReturnCodes Result.
    /// </summary>
    public delegate void GetClientListForUserCompletedEventHandler(object sender, GetClientListForUserCompletedEventArgs e);
    public delegate void GetClientNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientNoteTypesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientNotesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientTaxCodesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so this handler does not receive the UserXml that GetClients passes back by
    /// ref.
    /// </summary>
    public delegate void GetClientsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsForScheduledQuoteTasksCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsForUser2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsForUserVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsPayTermsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsSalesRepCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsToLicensesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsToReportsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsToReportsAssociationSettingCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetContactsForResourceGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCountTasksWithTaskIDCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCountTasksWithWorkflowGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomLineTypesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomLineTypesVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomProcessQuoteTasksForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomProcessTasksForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomSetupChargesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDataForLocalSyncCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDataSetFromLicensedProcedureCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDealerCustomerPaymentTermsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDealerCustomerPaymentTermsListCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDealerVendorsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDiscountCodesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDiscountsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDiscounts2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetDiscountsVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetExcludeDaysCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFaxDataTypeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetGlobalSettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetHistoricalServiceTableCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetInstallationCategoriesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetInstallationCategoriesVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetInstallationChargesAllCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetInstallationChargesAllVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLastMsgOfTheDayUpdatedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Typed handler: its args expose the call's ReturnCodes as Result.
    /// </summary>
    public delegate void GetLeadTimeCodesCompletedEventHandler(object sender, GetLeadTimeCodesCompletedEventArgs e);
    public delegate void GetLicenseIDForClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLicenseIDsForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLicensedApplicationsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLicensesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLineItemInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLineItemInfoVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLineItemInstallationChargesForQuoteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLineItemInstallationChargesForQuoteVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLineItemsForQuoteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLocalizationsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLoginSynchronizationCategoriesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetLoginSynchronizationCategories2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetMachineNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetMessageOfTheDayToApplicationsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetMiscDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetNotificationsForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetOrderTypesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKVendorsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPayTermsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPreferencesGlobalChangesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPreferencesGlobalChanges2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPreferencesGlobalChangesTranslationsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPriceBooksCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetProductTreeNodeOverlayImagesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetProductTreeOverlayImageToFilePathsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionDiscountsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionDiscounts2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotions2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionsDiscountOverridesForClientsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionsDiscountOverridesForClients2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionsForClientsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPromotionsForClients2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQBMSConnectionTicketForClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuoteHeaderExpandableFieldsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuotePrintHeadersCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuoteTaskSearchResultsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuoteTasksForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuoteTemplatesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuoteWFInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetQuoteWFInfosForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetReasonCodesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetResponsibilityCodesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSalesRepCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSalesTerritoriesForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSchedulableHeldItemsForQuoteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSchedulableUsersCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// The handler type for GetScheduleInfoForGroupByDateCompleted.
    /// OnGetScheduleInfoForGroupByDateOperationCompleted builds its typed args from the InvokeAsync
    /// results.
    /// </summary>
    public delegate void GetScheduleInfoForGroupByDateCompletedEventHandler(object sender, GetScheduleInfoForGroupByDateCompletedEventArgs e);
    public delegate void GetScheduledTaskQuoteDetailsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSecuritySettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSecuritySettings2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerCultureCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerTimeStampCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServiceInfoForAppointmentCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServiceInfoForQuoteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServiceQuoteSearchResultsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetShippingBranchesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetShippingMethodNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetShippingMethodsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetShippingZoneNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetShippingZonesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSystemMarginSettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Typed handler: its args carry a ReturnCodes Result, which rethrows the call's error when
    /// read.
    /// </summary>
    public delegate void GetTableSynchronizationDataCompletedEventHandler(object sender, GetTableSynchronizationDataCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingByDateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingListCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingListByDateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeGroupsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeGroupsByDateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeGroupsByDateObjCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeScheduleCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeScheduleByDateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodeScheduleByDateObjCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTaxCodesForClientVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTemplateInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Typed handler whose args expose a ReturnCodes Result.
    /// </summary>
    public delegate void GetTouchQuotePresentationsCompletedEventHandler(object sender, GetTouchQuotePresentationsCompletedEventArgs e);
    /// <summary>
    /// Typed handler, paired with GetTouchQuoteUIConfigurationCompletedEventArgs below.
    /// </summary>
    public delegate void GetTouchQuoteUIConfigurationCompletedEventHandler(object sender, GetTouchQuoteUIConfigurationCompletedEventArgs e);
    public delegate void GetTouchTimeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTouchTimeDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTouchTimeDataSetCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTouchTimeInfoForQuoteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTouchTimePricingCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTouchTimeRelationshipsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTrainingDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTranslatedPrefsGlobalChangesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTwoStepCompaniesForClientsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTwoStepCompanyNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUnavailableDatesForResourceGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUnavailableDatesForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserBusinessSegmentsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserBusinessSegmentsVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so the options string that GetUserCacheOptions returns by ref does not reach
    /// this handler.
    /// </summary>
    public delegate void GetUserCacheOptionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserClientNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserDiscountsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserDiscounts2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserDiscountsVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserEmailCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserGroupsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserGroupsVersionedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserLastUpdateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserMgtDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserMinMaxMarginsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserQuotePrintHeaderLastUpdateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetUserSecurityXMLCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetWorkflowGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetWorkflowUnavailableDatesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void HasTemplatesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so the outputParams and ReturnCodes of InitializeVersioning are not
    /// available to this handler.
    /// </summary>
    public delegate void InitializeVersioningCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void InstallationCategoriesDeleteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so the bool that IsAlive returns does not reach this handler.
    /// </summary>
    public delegate void IsAliveCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Base args only, so this handler cannot read the KeyExchange reply string.
    /// </summary>
    public delegate void KeyExchangeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void LoadAppointmentsForContactsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void LoadEnvironmentInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void LoadResourceGroupsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void LoadWorkflowGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void LoadWorkflowStatusCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void NeedAUsernameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void QuoteTaskHasAppointmentsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Typed handler: RemoveLockCompletedEventArgs exposes the ReturnCodes Result.
    /// </summary>
    public delegate void RemoveLockCompletedEventHandler(object sender, RemoveLockCompletedEventArgs e);
    public delegate void RemoveUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void RemoveUserToClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void ResetPasswordCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveAppointmentCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveAppointmentCancellationReasonsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveAttributeSignOffDisclaimerCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveClientToSalesRepCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveInstallationCategoryListCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveInstallationChargesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveQuoteWFInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveResourceGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveTaskCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveTouchTimeInfoForQuoteCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveUnavailableDatesForResourceGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveUnavailableDatesForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveUserContactTypeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveUsersCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveWorkflowCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveWorkflowGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveWorkflowUnavailableDatesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SetUserSecurityXMLCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Also base args only; no typed result class here goes with this handler.
    /// </summary>
    public delegate void SumOfLineItemsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public partial class GetClientListForUserCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// The raw result array from the async call, with the return value at index 0.
        /// </summary>
        private object[] results;
        /// <summary>
        /// The constructor is internal, so only code in this assembly can create these args; it
        /// keeps the results array as it was passed in.
        /// </summary>
        internal GetClientListForUserCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// RaiseExceptionIfNecessary throws when the call failed or was cancelled, so Result never
        /// casts from a failed call's results. The cast to ReturnCodes expects the return value at
        /// index 0.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class GetLeadTimeCodesCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same pattern as the class above: the results array is kept and only read when Result is
        /// requested.
        /// </summary>
        internal GetLeadTimeCodesCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Throws the stored error first. Otherwise index 0 is returned as ReturnCodes.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class GetScheduleInfoForGroupByDateCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// The results array that OnGetScheduleInfoForGroupByDateOperationCompleted passes in from
        /// InvokeCompletedEventArgs.Results.
        /// </summary>
        private object[] results;
        /// <summary>
        /// Exception, cancelled and userState go to the base class, which supplies Error, Cancelled
        /// and UserState.
        /// </summary>
        internal GetScheduleInfoForGroupByDateCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Reading Result in a handler after an error rethrows that error, wrapped by the base
        /// class. A cancelled call throws on read as well.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class GetTableSynchronizationDataCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction as the classes above: the base class takes the outcome fields, and the
        /// results array is kept here.
        /// </summary>
        internal GetTableSynchronizationDataCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Index 0 is the call's ReturnCodes, read only after the base class confirms there was no
        /// error or cancellation.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class GetTouchQuotePresentationsCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Keeps the result array for the Result getter below.
        /// </summary>
        internal GetTouchQuotePresentationsCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Checks for an error or cancellation before the cast, as every Result getter in this file
        /// does.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class GetTouchQuoteUIConfigurationCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        internal GetTouchQuoteUIConfigurationCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Same guarded read of index 0 as the other Result getters.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class RemoveLockCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        internal RemoveLockCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Guarded read of the RemoveLock return code at index 0.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class TouchTimeDataInUseCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// From here to the end of the file the args classes define no Result property, so handlers
        /// can read only Error, Cancelled and UserState.
        /// </summary>
        private object[] results;
        /// <summary>
        /// The results array is stored, but nothing in this class reads it.
        /// </summary>
        internal TouchTimeDataInUseCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class TouchTimeInUseCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Stores results the same way, with no getter over them.
        /// </summary>
        internal TouchTimeInUseCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateLineItemDescriptionsCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction, and no typed result is exposed.
        /// </summary>
        internal UpdateLineItemDescriptionsCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdatePlannedShipDatesCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction, and no typed result is exposed.
        /// </summary>
        internal UpdatePlannedShipDatesCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdatePlannedShipDates1CompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction as UpdatePlannedShipDatesCompletedEventArgs, under its own class name.
        /// </summary>
        internal UpdatePlannedShipDates1CompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateQuoteToScheduledStatusCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction; handlers see only the base outcome fields.
        /// </summary>
        internal UpdateQuoteToScheduledStatusCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateSchedulableHeldItemsForQuoteCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction; results stays private with no accessor.
        /// </summary>
        internal UpdateSchedulableHeldItemsForQuoteCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateTouchTimeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction; handlers see only Error, Cancelled and UserState.
        /// </summary>
        internal UpdateTouchTimeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateTouchTimeDataCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction; no Result property.
        /// </summary>
        internal UpdateTouchTimeDataCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateTouchTimePricingCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction; no Result property.
        /// </summary>
        internal UpdateTouchTimePricingCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class UpdateTouchTimeRelationshipCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same construction as the classes above; results is kept but never exposed.
        /// </summary>
        internal UpdateTouchTimeRelationshipCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
}
