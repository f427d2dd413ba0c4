// Event arguments of the sUserManagementServices proxy's asynchronous calls that its delegates name, in the form the
// proxy generator gives them, the SOAP header that carries the session ID, and the proxy class itself (constructor, URL
// from the settings, session cookie): the generated reference file that held them is missing.
namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System;
    using System.ComponentModel;

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ZALDETIASoapHeader : System.Web.Services.Protocols.SoapHeader {
        /// <summary>
        /// Serialized as the SessionID element of this header whenever the header object is sent
        /// with a call.
        /// </summary>
        public string SessionID;
    }

    [System.Web.Services.WebServiceBindingAttribute(Name="UserManagementServicesSoap", Namespace="http://tempuri.org/")]
    public partial class UserManagementServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Null until SetSessionCookie is called. While it is null, GetWebRequest adds neither HTTP
        /// header, so any calls made before then go out without them.
        /// </summary>
        private WeltaRia.WebCommon.SessionToken m_oSession;
        /// <summary>
        /// Kept only to be sent as the SessionID HTTP header. It is added only in the same branch
        /// as m_oSession's cookie, never on its own.
        /// </summary>
        private string m_sSessionID;

        /// <summary>
        /// Every web method in the partial class sends this header object through its SoapHeader
        /// attribute. Because the direction is InOut, the framework also sets this field from the
        /// header in each reply. The attributes find the field by its name as a string, so renaming
        /// the field without changing them fails at run time rather than at compile time.
        /// </summary>
        public ZALDETIASoapHeader ZALDETIASoapHeaderValue;

        /// <summary>
        /// Reads the service address from the application settings once, at construction. Setting
        /// Url afterwards sends all later calls to the new address.
        /// </summary>
        public UserManagementServices() {
            this.Url = global::ZALDETIA.UserManagement.Properties.Settings.Default.UserManagementDataAccess_sUserManagementServices_UserManagementServices;
        }

        /// <summary>
        /// Only stores the two values for later requests; nothing is sent here. It must be called
        /// before any web method that needs the session headers, because each request reads these
        /// fields when it is built. Calling it again with a null session turns the headers off.
        /// </summary>
        public void SetSessionCookie(WeltaRia.WebCommon.SessionToken session, string sessionID) {
            this.m_oSession = session;
            this.m_sSessionID = sessionID;
        }

        /// <summary>
        /// SoapHttpClientProtocol asks this method for the request of every web method call. So
        /// every Invoke in the partial class passes through here and gets the session headers once
        /// a session is set.
        /// </summary>
        protected override System.Net.WebRequest GetWebRequest(System.Uri uri) {
            System.Net.WebRequest request = base.GetWebRequest(uri);
            if (m_oSession != null) {
                // FENMEROSessionCookie is read from the session object each time a request is
                // built; it is not copied when SetSessionCookie runs.
                request.Headers.Add("FENMEROSessionID", m_oSession.FENMEROSessionCookie);
                // base.GetWebRequest builds a fresh request for each call, so these two headers
                // are added once per request and never build up across calls.
                request.Headers.Add("SessionID", m_sSessionID);
            }
            // Returns the request as base.GetWebRequest made it, plus the two headers when a
            // session is present.
            return request;
        }
    }

    public partial class CheckForClientManagerSecurityLevelCompletedEventArgs : AsyncCompletedEventArgs { internal CheckForClientManagerSecurityLevelCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class CheckForManagerSecurityLevelCompletedEventArgs : AsyncCompletedEventArgs { internal CheckForManagerSecurityLevelCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class CheckForUserNameCompletedEventArgs : AsyncCompletedEventArgs { internal CheckForUserNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class CheckUserDataConsistencyCompletedEventArgs : AsyncCompletedEventArgs { internal CheckUserDataConsistencyCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class DeleteClientCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteClientCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class DeleteUserCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetAllReportsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllReportsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetAssociatedUsersCompletedEventArgs : AsyncCompletedEventArgs { internal GetAssociatedUsersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetBusinessSegmentOptionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetBusinessSegmentOptionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetClientInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetClientListForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientListForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetClientsAssociatedWithCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsAssociatedWithCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetCompanyCompletedEventArgs : AsyncCompletedEventArgs { internal GetCompanyCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetCompanyCorrespondingToCompletedEventArgs : AsyncCompletedEventArgs { internal GetCompanyCorrespondingToCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetCompressedDataCompletedEventArgs : AsyncCompletedEventArgs { internal GetCompressedDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetDiscountsForClientLimitedInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetDiscountsForClientLimitedInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetLockCompletedEventArgs : AsyncCompletedEventArgs { internal GetLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetMachinesAssociatedWithCompletedEventArgs : AsyncCompletedEventArgs { internal GetMachinesAssociatedWithCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetQuotePrintHeadersCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuotePrintHeadersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetReportsForClientCompletedEventArgs : AsyncCompletedEventArgs { internal GetReportsForClientCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetSalesRepCorrespondingToCompletedEventArgs : AsyncCompletedEventArgs { internal GetSalesRepCorrespondingToCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetUserInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetUserInfoVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserInfoVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetUsersAssociatedWithCompletedEventArgs : AsyncCompletedEventArgs { internal GetUsersAssociatedWithCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetUsersAssociatedWithUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetUsersAssociatedWithUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetUsersAssociatedWithVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetUsersAssociatedWithVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class GetWindowStoreOptionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetWindowStoreOptionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class InitializeGetClientListForUserCompletedEventArgs : AsyncCompletedEventArgs { internal InitializeGetClientListForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class InitializeGetClientsAssocWithUserCompletedEventArgs : AsyncCompletedEventArgs { internal InitializeGetClientsAssocWithUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class InitializeGetClientsAssociatedWithCompletedEventArgs : AsyncCompletedEventArgs { internal InitializeGetClientsAssociatedWithCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class InsertUserCompletedEventArgs : AsyncCompletedEventArgs { internal InsertUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class InsertUserVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal InsertUserVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class IsAliveCompletedEventArgs : AsyncCompletedEventArgs { internal IsAliveCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class IsQuotePrintHeaderExistCompletedEventArgs : AsyncCompletedEventArgs { internal IsQuotePrintHeaderExistCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class RemoveAllUserToClientRelationCompletedEventArgs : AsyncCompletedEventArgs { internal RemoveAllUserToClientRelationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class RetrievePossibleGroupsForCompletedEventArgs : AsyncCompletedEventArgs { internal RetrievePossibleGroupsForCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public partial class SaveQuotePrintHeadersCompletedEventArgs : AsyncCompletedEventArgs { internal SaveQuotePrintHeadersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
}
