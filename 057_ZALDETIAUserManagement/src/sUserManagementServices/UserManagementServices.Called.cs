// Web methods of the UserManagementServices service that the data access calls and the proxy lacks: written from their
// calls (parameters in the order and with the types the calls pass, return value at 0, then the ref/out values).
namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System.Web.Services.Protocols;
    using System.Web.Services.Description;
    public partial class UserManagementServices {
        /// <summary>
        /// Every method in this partial class follows one pattern. The SoapHeader attribute sends
        /// and receives ZALDETIASoapHeaderValue with the call. SoapDocumentMethod sets the
        /// SOAPAction and wraps the parameters in an element named after the method. Invoke returns
        /// an object array: slot 0 holds the return value, and the following slots hold the out or
        /// ref values in the order they are declared.
        /// </summary>
        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/AddPricingProfile", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes AddPricingProfile(string inputParams, out string outputParams)
        {
            // inputParams goes out as one string. Invoke passes through GetWebRequest, so the
            // session HTTP headers are added once a session is set. A SOAP fault from the service
            // surfaces as a SoapException, so the caller gets an exception instead of
            // outputParams.
            object[] results = this.Invoke("AddPricingProfile", new object[] {inputParams});
            // Slot 1 is the only out value here. Each cast like this throws InvalidCastException
            // if the slot holds another type, so the indexes must follow the order of the out
            // parameters in the signature.
            outputParams = ((string)(results[1]));
            // The return value always sits in slot 0 and is cast to the ReturnCodes enum.
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// clientID and userID are sent in this order and under these names, because the wrapped
        /// request names its child elements after the parameters.
        /// </summary>
        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/CheckClientLock", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes CheckClientLock(System.Guid clientID, System.Guid userID, out bool Success)
        {
            object[] results = this.Invoke("CheckClientLock", new object[] {clientID, userID});
            // This cast unboxes: a reply of a ReturnCodes value followed by true sets Success to
            // true. A null in slot 1 would throw NullReferenceException here, whereas the string
            // casts elsewhere let null through.
            Success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// There is no ReturnCodes in this call, so a failure shows only as an exception from
        /// Invoke; otherwise the bool in slot 0 is the whole answer.
        /// </summary>
        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/CheckForClientManagerSecurityLevel", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool CheckForClientManagerSecurityLevel(string data)
        {
            // The single data string is the only argument, and nothing in it is checked before
            // sending.
            object[] results = this.Invoke("CheckForClientManagerSecurityLevel", new object[] {data});
            return ((bool)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/CheckForManagerSecurityLevel", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool CheckForManagerSecurityLevel(string data)
        {
            // Same shape as CheckForClientManagerSecurityLevel above: one string goes in and a
            // bool comes back from slot 0; only the action name differs.
            object[] results = this.Invoke("CheckForManagerSecurityLevel", new object[] {data});
            return ((bool)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/CheckForUserName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool CheckForUserName(string data)
        {
            // The bool is unboxed from slot 0, just as in the two security-level checks above.
            object[] results = this.Invoke("CheckForUserName", new object[] {data});
            return ((bool)(results[0]));
        }

        /// <summary>
        /// Sends only the client Guid, and the reply carries nothing but a ReturnCodes value.
        /// </summary>
        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/DeleteClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteClient(System.Guid clientID)
        {
            object[] results = this.Invoke("DeleteClient", new object[] {clientID});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/DeletePricingProfile", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes DeletePricingProfile(string inputParams, out string outputParams)
        {
            // Same string-in, string-out shape as AddPricingProfile, with outputParams taken from
            // slot 1.
            object[] results = this.Invoke("DeletePricingProfile", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Here the user is named by a data string rather than a Guid, and only a ReturnCodes value
        /// comes back.
        /// </summary>
        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/DeleteUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteUser(string data)
        {
            object[] results = this.Invoke("DeleteUser", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetAllReports", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetAllReports()
        {
            // Sends an empty argument array, so the request element has no children. The string
            // from slot 0 is returned as it is, and a null there passes through the cast.
            object[] results = this.Invoke("GetAllReports", new object[] {});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetAssociatedUsers", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAssociatedUsers(string inputParams, out string outputParams)
        {
            // Same versioned shape as AddPricingProfile: one inputParams string in, outputParams
            // out from slot 1, and a ReturnCodes value in slot 0.
            object[] results = this.Invoke("GetAssociatedUsers", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetBusinessSegmentOptions", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetBusinessSegmentOptions(string data)
        {
            // One data string goes in and the string from slot 0 is returned unchanged.
            object[] results = this.Invoke("GetBusinessSegmentOptions", new object[] {data});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetClientInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetClientInfo(System.Guid clientID)
        {
            // The client's Guid goes in, and its information comes back as one string in slot 0.
            object[] results = this.Invoke("GetClientInfo", new object[] {clientID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetClientLock", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientLock(System.Guid clientID, System.Guid userID, out string LockedByUserName, out System.DateTime LockedTime, out bool Success)
        {
            // There are three out values, in slots 1, 2 and 3, following the declared order
            // LockedByUserName, LockedTime, Success. A reply of a code, a name, a time and false
            // gives the caller that name and time with Success false.
            object[] results = this.Invoke("GetClientLock", new object[] {clientID, userID});
            LockedByUserName = ((string)(results[1]));
            // LockedTime and Success are value types, so this cast and the next one unbox and
            // throw on null, while the string in slot 1 may be null.
            LockedTime = ((System.DateTime)(results[2]));
            Success = ((bool)(results[3]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetCompany", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetCompany(System.Guid companyID)
        {
            // Sends only companyID and returns the string from slot 0.
            object[] results = this.Invoke("GetCompany", new object[] {companyID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetCompanyCorrespondingTo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetCompanyCorrespondingTo(System.Guid clientID, bool isManufacturer)
        {
            // isManufacturer goes out as its own bool element next to clientID, in that order.
            object[] results = this.Invoke("GetCompanyCorrespondingTo", new object[] {clientID, isManufacturer});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetCompressedData", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetCompressedData(System.Guid dataID)
        {
            // Takes only a data Guid and returns the string from slot 0 as received; nothing in
            // this method decompresses it.
            object[] results = this.Invoke("GetCompressedData", new object[] {dataID});
            return ((string)(results[0]));
        }

        /// <summary>
        /// The parameter names userId and clientId become the element names of the request, so
        /// renaming a parameter here changes the XML the service receives.
        /// </summary>
        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetDefaultTwoStepCompanyID", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDefaultTwoStepCompanyID(System.Guid userId, System.Guid clientId, out System.Guid defaultId)
        {
            object[] results = this.Invoke("GetDefaultTwoStepCompanyID", new object[] {userId, clientId});
            // defaultId is unboxed as a Guid from slot 1.
            defaultId = ((System.Guid)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetDiscountsForClientLimitedInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetDiscountsForClientLimitedInfo(System.Guid clientID)
        {
            // Takes the client Guid and returns the string from slot 0 without reading it.
            object[] results = this.Invoke("GetDiscountsForClientLimitedInfo", new object[] {clientID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetEULAAcceptedVersion", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetEULAAcceptedVersion(System.Guid userID, out int acceptedVersion)
        {
            object[] results = this.Invoke("GetEULAAcceptedVersion", new object[] {userID});
            // acceptedVersion is an int unboxed from slot 1.
            acceptedVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetLock", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool GetLock(string data)
        {
            // The lock request is a plain string, and the reply is a bool in slot 0 with no
            // ReturnCodes.
            object[] results = this.Invoke("GetLock", new object[] {data});
            return ((bool)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetMachinesAssociatedWith", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetMachinesAssociatedWith(System.Guid userID)
        {
            // Only userID is sent, and the string from slot 0 is returned.
            object[] results = this.Invoke("GetMachinesAssociatedWith", new object[] {userID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetPricingProfile", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPricingProfile(string inputParams, out string outputParams)
        {
            // Same versioned string-in, string-out shape as the other pricing profile calls.
            object[] results = this.Invoke("GetPricingProfile", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetQuotePrintHeaders", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuotePrintHeaders(System.Guid userID, bool includeAssignedHeader, out string headers)
        {
            // includeAssignedHeader is sent after userID, and headers comes back as a string in
            // slot 1.
            object[] results = this.Invoke("GetQuotePrintHeaders", new object[] {userID, includeAssignedHeader});
            headers = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetReportsForClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetReportsForClient(System.Guid clientID)
        {
            // SetReportsForClient below sends a reports string for a client Guid; this call reads
            // a string back for one client Guid.
            object[] results = this.Invoke("GetReportsForClient", new object[] {clientID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetSalesRepCorrespondingTo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetSalesRepCorrespondingTo(System.Guid[] clients, bool isManufacturer)
        {
            // The whole Guid array goes out as one argument and one string comes back for all of
            // them. An empty array still makes a call to the service.
            object[] results = this.Invoke("GetSalesRepCorrespondingTo", new object[] {clients, isManufacturer});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetSupportedUsersForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSupportedUsersForUser(System.Guid userID, bool manufacturer, out string serializedSupportedUsers)
        {
            // manufacturer is sent as a bool after userID, and serializedSupportedUsers comes from
            // slot 1.
            object[] results = this.Invoke("GetSupportedUsersForUser", new object[] {userID, manufacturer});
            serializedSupportedUsers = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetSupportedUsersForUserVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSupportedUsersForUserVersioned(string inputParams, out string serializedOutput)
        {
            // The versioned form takes one inputParams string in place of the userID and
            // manufacturer pair used by GetSupportedUsersForUser.
            object[] results = this.Invoke("GetSupportedUsersForUserVersioned", new object[] {inputParams});
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetTwoStepCompaniesForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTwoStepCompaniesForUser(System.Guid userId, System.Nullable<System.Guid> clientId, out string companiesSerialized)
        {
            // clientId is a Nullable<Guid> and is boxed into the array as it is, so a null value
            // reaches the serializer as null rather than as Guid.Empty.
            object[] results = this.Invoke("GetTwoStepCompaniesForUser", new object[] {userId, clientId});
            companiesSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUserCacheOptions", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetUserCacheOptions(System.Guid userID, System.Guid machineID)
        {
            // Reads a string for one user on one machine. UpdateUserCacheOptions below sends a
            // string for the same userID and machineID pair.
            object[] results = this.Invoke("GetUserCacheOptions", new object[] {userID, machineID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUserInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetUserInfo(string data)
        {
            // Returns the data string itself, whereas GetUserInfoVersioned below returns a
            // ReturnCodes value and puts the data in outputParams.
            object[] results = this.Invoke("GetUserInfo", new object[] {data});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUserInfoVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserInfoVersioned(string inputParams, out string outputParams)
        {
            // The reply string comes from slot 1 and the status from slot 0.
            object[] results = this.Invoke("GetUserInfoVersioned", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUserPricingProfiles", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserPricingProfiles(string inputParams, out string outputParams)
        {
            // Same versioned shape as the pricing profile calls above.
            object[] results = this.Invoke("GetUserPricingProfiles", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUsersAssociatedWith", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetUsersAssociatedWith(string data)
        {
            // One data string goes in and the string from slot 0 is returned.
            object[] results = this.Invoke("GetUsersAssociatedWith", new object[] {data});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUsersAssociatedWithUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetUsersAssociatedWithUser(string data, string userNamePattern, string fullNamePattern, string companyNamePattern, System.Guid groupID)
        {
            // Five values go out in this order: data, the three name patterns, then groupID. The
            // three patterns are all strings, so two swapped at a call still compile and go out
            // under the wrong element names.
            object[] results = this.Invoke("GetUsersAssociatedWithUser", new object[] {data, userNamePattern, fullNamePattern, companyNamePattern, groupID});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetUsersAssociatedWithVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUsersAssociatedWithVersioned(string inputParams, out string outputParams)
        {
            // Versioned form of GetUsersAssociatedWith: a ReturnCodes value from slot 0 and the
            // data from slot 1.
            object[] results = this.Invoke("GetUsersAssociatedWithVersioned", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/GetWindowStoreOptions", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetWindowStoreOptions(string data)
        {
            // One data string goes in and the string from slot 0 is returned unchanged.
            object[] results = this.Invoke("GetWindowStoreOptions", new object[] {data});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/InitializeGetClientListForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeGetClientListForUser(ref System.Guid[] compData, System.Guid userID, System.Guid machineID, string data)
        {
            // compData is a ref parameter: the caller's array is sent as the first argument, so it
            // must be set before the call, even if only to null.
            object[] results = this.Invoke("InitializeGetClientListForUser", new object[] {compData, userID, machineID, data});
            // The caller's variable is then replaced by the array from slot 1, so after the call
            // it refers to the array the service returned, not the one passed in; a null in that
            // slot leaves it null.
            compData = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/InitializeGetClientsAssocWithUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeGetClientsAssocWithUser(ref System.Guid[] compData, System.Guid currentUserID, System.Guid machineID, System.Guid userID, bool skipUserToClientsFiltering, string clientNamePattern, string clientNumberPattern)
        {
            // Seven arguments: ref compData first, then currentUserID, machineID and userID as
            // three Guids in that order. Swapping two of the Guids compiles but sends the wrong
            // IDs.
            object[] results = this.Invoke("InitializeGetClientsAssocWithUser", new object[] {compData, currentUserID, machineID, userID, skipUserToClientsFiltering, clientNamePattern, clientNumberPattern});
            compData = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/InitializeGetClientsAssociatedWith", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeGetClientsAssociatedWith(ref System.Guid[] compData, System.Guid userID, System.Guid machineID, System.Guid clientID, bool skipUserToClientsFiltering)
        {
            // compData is handled the same way as in the two Initialize calls above, and
            // skipUserToClientsFiltering is the last value sent.
            object[] results = this.Invoke("InitializeGetClientsAssociatedWith", new object[] {compData, userID, machineID, clientID, skipUserToClientsFiltering});
            compData = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/InsertUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes InsertUser(string data)
        {
            // One data string in, only a ReturnCodes value back.
            object[] results = this.Invoke("InsertUser", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/InsertUserVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes InsertUserVersioned(string inputParams, out string outputParams)
        {
            // Versioned form of InsertUser, which also returns outputParams from slot 1.
            object[] results = this.Invoke("InsertUserVersioned", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/IsAlive", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool IsAlive()
        {
            // Takes no arguments and returns the bool from slot 0. If the service cannot be
            // reached, Invoke throws instead of returning false, so a caller that wants a plain
            // false has to catch the exception.
            object[] results = this.Invoke("IsAlive", new object[] {});
            return ((bool)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/IsQuotePrintHeaderExist", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes IsQuotePrintHeaderExist(string headerName, out bool exist)
        {
            object[] results = this.Invoke("IsQuotePrintHeaderExist", new object[] {headerName});
            // exist is unboxed from slot 1. The header is looked up by its name alone.
            exist = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/ReleaseClientLock", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes ReleaseClientLock(System.Guid clientID, System.Guid userID, out bool Success)
        {
            // Same shape as CheckClientLock: clientID and userID go in, and Success comes out of
            // slot 1.
            object[] results = this.Invoke("ReleaseClientLock", new object[] {clientID, userID});
            Success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/ReleaseLock", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void ReleaseLock(string data)
        {
            // The method returns nothing and the array from Invoke is dropped, so the only sign of
            // failure is an exception.
            this.Invoke("ReleaseLock", new object[] {data});
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/RemoveAllUserToClientRelation", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes RemoveAllUserToClientRelation(string data)
        {
            // One data string in, only a ReturnCodes value back.
            object[] results = this.Invoke("RemoveAllUserToClientRelation", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/RemoveTwoStepCompanyForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes RemoveTwoStepCompanyForUser(System.Guid userId, System.Guid twoStepCompanyId)
        {
            // Takes the same pair of Guids as SaveUserTwoStepCompany below, without its setDefault
            // flag.
            object[] results = this.Invoke("RemoveTwoStepCompanyForUser", new object[] {userId, twoStepCompanyId});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/RetrievePossibleGroupsFor", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string RetrievePossibleGroupsFor(string data)
        {
            // One data string in, and the string from slot 0 is returned.
            object[] results = this.Invoke("RetrievePossibleGroupsFor", new object[] {data});
            return ((string)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/SaveQuotePrintHeaders", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveQuotePrintHeaders(string headers)
        {
            // Sends all the headers as one string, and only a ReturnCodes value comes back.
            object[] results = this.Invoke("SaveQuotePrintHeaders", new object[] {headers});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/SaveSupportedUsersForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveSupportedUsersForUser(string serializedSupportedUsers, System.Guid userID)
        {
            // Note the order: the serialized users string comes first and userID second.
            object[] results = this.Invoke("SaveSupportedUsersForUser", new object[] {serializedSupportedUsers, userID});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/SaveUserTwoStepCompany", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveUserTwoStepCompany(System.Guid userId, System.Guid twoStepCompanyId, bool setDefault)
        {
            // setDefault goes out as a bool after userId and twoStepCompanyId.
            object[] results = this.Invoke("SaveUserTwoStepCompany", new object[] {userId, twoStepCompanyId, setDefault});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/SetReportsForClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void SetReportsForClient(System.Guid clientID, string reports)
        {
            // Nothing comes back, so as with ReleaseLock, only an exception shows that the call
            // failed.
            this.Invoke("SetReportsForClient", new object[] {clientID, reports});
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateClient(string data)
        {
            // One data string in, only a ReturnCodes value back.
            object[] results = this.Invoke("UpdateClient", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateEULAVersion", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateEULAVersion(System.Guid userID, int acceptedVersion)
        {
            // Sends the version as an int. GetEULAAcceptedVersion above reads back an int under
            // the same name.
            object[] results = this.Invoke("UpdateEULAVersion", new object[] {userID, acceptedVersion});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdatePasswordUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdatePasswordUser(string data, int updateExpirationDays)
        {
            // updateExpirationDays goes out as its own int beside the data string. The versioned
            // call below carries everything in one inputParams string.
            object[] results = this.Invoke("UpdatePasswordUser", new object[] {data, updateExpirationDays});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdatePasswordUserVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdatePasswordUserVersioned(string inputParams, out string outputParams)
        {
            // UpdatePasswordForUserInput.GetSerialization builds an XML string holding UserID,
            // Password and UpdateExpirationDays. UpdatePasswordForUserOutput.LoadSerialization
            // reads a base64, encrypted reply. This method passes inputParams and outputParams
            // through as plain strings and touches neither.
            object[] results = this.Invoke("UpdatePasswordUserVersioned", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdatePricingProfile", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdatePricingProfile(string inputParams, out string outputParams)
        {
            // Same versioned shape as the other pricing profile calls.
            object[] results = this.Invoke("UpdatePricingProfile", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateSelf", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateSelf(string data)
        {
            // One data string in, only a ReturnCodes value back.
            object[] results = this.Invoke("UpdateSelf", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateSelfVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateSelfVersioned(string inputParams, out string outputParams)
        {
            // Versioned form of UpdateSelf, which also returns outputParams from slot 1.
            object[] results = this.Invoke("UpdateSelfVersioned", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateUser(string data)
        {
            // One data string in, only a ReturnCodes value back.
            object[] results = this.Invoke("UpdateUser", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateUserCacheOptions", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateUserCacheOptions(System.Guid userID, System.Guid machineID, string cacheOptions)
        {
            // Sends the cacheOptions string for the same userID and machineID pair that
            // GetUserCacheOptions reads.
            object[] results = this.Invoke("UpdateUserCacheOptions", new object[] {userID, machineID, cacheOptions});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateUserToClientRelation", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateUserToClientRelation(string data)
        {
            // One data string in, only a ReturnCodes value back.
            object[] results = this.Invoke("UpdateUserToClientRelation", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateUserVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateUserVersioned(string inputParams, out string outputParams)
        {
            // Versioned form of UpdateUser, which also returns outputParams from slot 1.
            object[] results = this.Invoke("UpdateUserVersioned", new object[] {inputParams});
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UpdateUsersToApps", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateUsersToApps(System.Guid userID, bool centerPoint, bool calnoVio, bool pkTools, bool createNewPK, bool emu, bool cacheManager)
        {
            // Seven values go out: userID, then six bool flags in a fixed order. All six are bool,
            // so an argument swapped at a call compiles and sets the wrong flag.
            object[] results = this.Invoke("UpdateUsersToApps", new object[] {userID, centerPoint, calnoVio, pkTools, createNewPK, emu, cacheManager});
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UserEmailAddressIsUnique", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UserEmailAddressIsUnique(System.Guid userId, string userEmail, out bool isUnique)
        {
            // userId is sent together with the address, and isUnique is unboxed from slot 1.
            object[] results = this.Invoke("UserEmailAddressIsUnique", new object[] {userId, userEmail});
            isUnique = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [SoapHeader("ZALDETIASoapHeaderValue", Direction = SoapHeaderDirection.InOut)]
        [SoapDocumentMethod("http://tempuri.org/UserIntegrationIdIsUnique", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ReturnCodes UserIntegrationIdIsUnique(System.Guid userId, string userIntegrationId, out bool isUnique)
        {
            // Same shape as UserEmailAddressIsUnique, but with the integration ID string in place
            // of the email address.
            object[] results = this.Invoke("UserIntegrationIdIsUnique", new object[] {userId, userIntegrationId});
            isUnique = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
    }
}
