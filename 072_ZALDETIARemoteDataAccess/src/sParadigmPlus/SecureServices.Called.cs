// Web methods of the SecureServices service that the data access calls and the proxy lacks: written from their calls
// (parameters in the order and with the types the calls pass, return value at 0, then the ref/out values).
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    public partial class SecureServices {
        /// <summary>
        /// Client-side SOAP calls to the SecureServices web service. Each method packs its input
        /// arguments into an object array and passes that array, with the web method's name, to
        /// Invoke. It then unpacks the returned array by casting its slots back to the return type
        /// and to the ref or out parameters. No method keeps state of its own. The one shared value
        /// is the member named ZALDETIASoapHeaderValue: each method's SoapHeader attribute sends it
        /// with the request and overwrites it from the response, so the header the server returns
        /// is what the next call sends.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/AuthenticateUserApp", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AuthenticateUserApp(ref ZALDETIA.RemoteDataAccess.sParadigmPlus.UserData u, string AuthenticationKey, WeltaRia.WebCommon.AuthApplications Appl)
        {
            object[] results = this.Invoke("AuthenticateUserApp", new object[] {u, AuthenticationKey, Appl});
            u = ((ZALDETIA.RemoteDataAccess.sParadigmPlus.UserData)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// With literal use and wrapped style, the request body is one element named after the
        /// method in the tempuri.org namespace, with one child per argument. A method with no
        /// arguments still sends that wrapper element, just empty.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DeleteAttributeSignOffDisclaimer", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteAttributeSignOffDisclaimer()
        {
            // The array is empty, so the request carries no parameters. Only the status is read
            // back because this method has no ref or out parameter.
            object[] results = this.Invoke("DeleteAttributeSignOffDisclaimer", new object[] {});
            // The cast unboxes the status slot. A slot holding another type would throw
            // InvalidCastException, and a null slot would throw NullReferenceException, so a
            // malformed reply surfaces as an exception rather than as a ReturnCodes value.
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllCustomerPriceItems", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllCustomerPriceItems(out string strCustomerPriceItems)
        {
            // Out parameters are never part of the request, so the array stays empty.
            // strCustomerPriceItems is filled only from the response.
            object[] results = this.Invoke("GetAllCustomerPriceItems", new object[] {});
            // The string cast is a reference conversion, so a missing or null value arrives as
            // null instead of throwing. Callers that parse the result need to handle null.
            strCustomerPriceItems = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllLocalizations", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllLocalizations(out string serializedData)
        {
            // This differs from GetLocalizations only in the web method named. Both send nothing
            // and take one string back, and nothing here inspects that string.
            object[] results = this.Invoke("GetAllLocalizations", new object[] {});
            // serializedData is assigned from results[1] exactly as received.
            serializedData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAttributeSignOffDisclaimer", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAttributeSignOffDisclaimer(out string data)
        {
            // GetAttributeSignOffDisclaimer, SaveAttributeSignOffDisclaimer and
            // DeleteAttributeSignOffDisclaimer take no identifying argument, so nothing in the
            // request distinguishes one disclaimer from another apart from the shared header.
            object[] results = this.Invoke("GetAttributeSignOffDisclaimer", new object[] {});
            // The out string comes from the first slot after the status.
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetCenterpointDBPassword", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCenterpointDBPassword(out string password)
        {
            // No input is sent; the password comes back only in the response.
            object[] results = this.Invoke("GetCenterpointDBPassword", new object[] {});
            // A null slot yields a null password rather than an exception, so a caller that uses
            // it must check for null.
            password = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetClientListForContactInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientListForContactInfo(string strContactInfo, ref string SoldToClients)
        {
            // SoldToClients is ref, so its current value travels as the second request element
            // after strContactInfo. C# requires the caller to assign it before the call.
            object[] results = this.Invoke("GetClientListForContactInfo", new object[] {strContactInfo, SoldToClients});
            // The server's value replaces the caller's string. SoldToClients is the second
            // argument, but as the only ref value it returns at results[1].
            SoldToClients = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetClientName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientName(System.Guid clientID, out string ScheduleValue)
        {
            // Only clientID is sent, boxed from the Guid. ScheduleValue is out and has no element
            // in the request.
            object[] results = this.Invoke("GetClientName", new object[] {clientID});
            // The one out value is read from results[1].
            ScheduleValue = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetClientsForScheduledQuoteTasks", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsForScheduledQuoteTasks(ref string serializedData)
        {
            // serializedData is both sent and received: the caller's string goes out as the only
            // argument, and the same variable is then overwritten with the reply.
            object[] results = this.Invoke("GetClientsForScheduledQuoteTasks", new object[] {serializedData});
            // After this line the caller's original string is no longer reachable through this
            // variable.
            serializedData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// Like every method here, this call sends and refreshes ZALDETIASoapHeaderValue,
        /// independent of the UserID and Password also passed as arguments.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetClientsForUser2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsForUser2(System.Guid UserID, string Password, ref string serializedClients, System.Guid ClientID, int vendorID)
        {
            // The array must follow the declared order UserID, Password, serializedClients,
            // ClientID, vendorID, because the wrapped request writes the elements in that
            // sequence. UserID and ClientID are both Guid, so swapping them would still compile.
            object[] results = this.Invoke("GetClientsForUser2", new object[] {UserID, Password, serializedClients, ClientID, vendorID});
            // Worked case: serializedClients sits at index 2 of the request array, but as the only
            // ref value it comes back at results[1]. Reading results[2] would read the wrong slot.
            serializedClients = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetClientsForUserVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsForUserVersioned(string data, out string outputParams)
        {
            // data is the single argument. The service's reply is taken as one opaque string.
            object[] results = this.Invoke("GetClientsForUserVersioned", new object[] {data});
            // outputParams is read from results[1]; nothing here checks or splits it.
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetDiscounts2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDiscounts2(ref string Discounts, System.Guid UserID, string Password, System.Guid ClientID, int vendorID)
        {
            // Here the ref value is the first argument, so it leads the request array. UserID,
            // Password, ClientID and vendorID follow in declared order.
            object[] results = this.Invoke("GetDiscounts2", new object[] {Discounts, UserID, Password, ClientID, vendorID});
            // Discounts is overwritten with the reply. It returns at results[1] because it is the
            // only ref or out value, not because it was sent first.
            Discounts = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetDiscountsVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDiscountsVersioned(string data, out string zippedDiscounts)
        {
            // data is the only element sent; zippedDiscounts is out and absent from the request.
            object[] results = this.Invoke("GetDiscountsVersioned", new object[] {data});
            // The string is stored exactly as the service sent it. Nothing in this method decodes
            // or unpacks it.
            zippedDiscounts = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetLocalizations", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLocalizations(out string serializedData)
        {
            // The name given to Invoke is the same as this method's name and as the last segment
            // of its action URI, so renaming the method means changing this string and the
            // attribute with it.
            object[] results = this.Invoke("GetLocalizations", new object[] {});
            // results[1] carries the one returned string.
            serializedData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetMachineName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetMachineName(System.Guid machineID, out string settlementValue)
        {
            // machineID is boxed into the single request element. settlementValue is out and not
            // sent.
            object[] results = this.Invoke("GetMachineName", new object[] {machineID});
            // settlementValue takes the first slot after the status.
            settlementValue = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetMiscData", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetMiscData(ref string output)
        {
            // output is ref, so whatever the caller holds is sent as the only argument before
            // being replaced.
            object[] results = this.Invoke("GetMiscData", new object[] {output});
            // The reply overwrites output in place.
            output = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetPromotionsDiscountOverridesForClients2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotionsDiscountOverridesForClients2(System.Guid[] oClientIDs, ref string sReturn, int number)
        {
            // oClientIDs goes into one array slot and is written as a single element holding the
            // list of Guids. sReturn follows as the ref value, and the int number comes last.
            object[] results = this.Invoke("GetPromotionsDiscountOverridesForClients2", new object[] {oClientIDs, sReturn, number});
            // sReturn is the second argument but the first ref value, so it is read from
            // results[1].
            sReturn = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetQuoteTaskSearchResults", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetQuoteTaskSearchResults(string data, ref string serializedData)
        {
            // data is sent first and serializedData second. Only serializedData comes back,
            // because data is a plain input.
            object[] results = this.Invoke("GetQuoteTaskSearchResults", new object[] {data, serializedData});
            // serializedData receives the reply at results[1].
            serializedData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetSalesTerritoriesForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSalesTerritoriesForUser(System.Guid userID, bool isManufacturer, out string data)
        {
            // userID and the bool isManufacturer are boxed into the request in that order. data is
            // out and has no request element.
            object[] results = this.Invoke("GetSalesTerritoriesForUser", new object[] {userID, isManufacturer});
            // The single out string is read from results[1].
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetScheduledTaskQuoteDetails", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext, ref string serializedData)
        {
            // quoteWFTaskID and userContext are both int, so swapping them would compile yet send
            // each value under the other's element. serializedData follows them as the ref value.
            object[] results = this.Invoke("GetScheduledTaskQuoteDetails", new object[] {quoteWFTaskID, userContext, serializedData});
            // serializedData is overwritten with the reply from results[1].
            serializedData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetShippingMethodName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetShippingMethodName(System.Guid shippingMethodID, out string ScheduleValue)
        {
            // The Guid is the only argument; ScheduleValue is out.
            object[] results = this.Invoke("GetShippingMethodName", new object[] {shippingMethodID});
            // ScheduleValue is read from results[1].
            ScheduleValue = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetShippingZoneName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetShippingZoneName(System.Guid shippingZoneID, out string ScheduleValue)
        {
            // The call has the same shape as GetShippingMethodName: one boxed Guid sent, one
            // string received.
            object[] results = this.Invoke("GetShippingZoneName", new object[] {shippingZoneID});
            // The out string comes from the first slot after the status.
            ScheduleValue = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetSystemMarginSettings", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
        {
            // With four out values and no input, results has five slots: 0 is the status, and 1 to
            // 4 follow the declared order of the out parameters.
            object[] results = this.Invoke("GetSystemMarginSettings", new object[] {});
            // Each of these four lines unboxes a double, so a null slot would throw
            // NullReferenceException, unlike the string casts elsewhere. Slot order alone ties
            // each value to its variable: swapping results[1] and results[2] would compile and
            // silently exchange dMinPct and dMaxPct.
            dMinPct = ((double)(results[1]));
            dMaxPct = ((double)(results[2]));
            dMinAmt = ((double)(results[3]));
            dMaxAmt = ((double)(results[4]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetTrainingData", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTrainingData(ref string output)
        {
            // output is ref, so its current value is sent and then replaced. The shape matches
            // GetMiscData but names a different web method.
            object[] results = this.Invoke("GetTrainingData", new object[] {output});
            // The reply overwrites output from results[1].
            output = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetTranslatedPrefsGlobalChanges", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTranslatedPrefsGlobalChanges(string lSerializationIn, out string lSerializationOut)
        {
            // lSerializationIn goes out as the only element. lSerializationOut is out and comes
            // back alone.
            object[] results = this.Invoke("GetTranslatedPrefsGlobalChanges", new object[] {lSerializationIn});
            // lSerializationOut is read from results[1].
            lSerializationOut = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetTwoStepCompanyName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTwoStepCompanyName(System.Guid companyID, out string ScheduleValue)
        {
            // companyID is the only argument; ScheduleValue is out and not sent.
            object[] results = this.Invoke("GetTwoStepCompanyName", new object[] {companyID});
            // ScheduleValue takes results[1].
            ScheduleValue = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUserDiscounts2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserDiscounts2(ref string sReturn, System.Guid UserID, string Password, System.Guid ClientID, int number)
        {
            // The layout follows GetDiscounts2: the ref sReturn leads, then UserID, Password,
            // ClientID and the int number. UserID and ClientID share a type, so order is not
            // checked by the compiler.
            object[] results = this.Invoke("GetUserDiscounts2", new object[] {sReturn, UserID, Password, ClientID, number});
            // sReturn returns at results[1], though it was sent at index 0.
            sReturn = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeVersioning", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeVersioning(string inputParams, out string outputParams)
        {
            // inputParams is the single element sent; outputParams is out.
            object[] results = this.Invoke("InitializeVersioning", new object[] {inputParams});
            // outputParams is read from results[1] as one string.
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        /// <summary>
        /// This check also carries the InOut header, so even a liveness call sends and refreshes
        /// ZALDETIASoapHeaderValue.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/IsAlive", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsAlive()
        {
            // Nothing is sent.
            object[] results = this.Invoke("IsAlive", new object[] {});
            // The return slot holds a bool rather than ReturnCodes, so the cast unboxes results[0]
            // directly as bool.
            return ((bool)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/QuoteTaskHasAppointments", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool QuoteTaskHasAppointments(int taskID)
        {
            // taskID is boxed as the only argument. The reply carries no ref or out values.
            object[] results = this.Invoke("QuoteTaskHasAppointments", new object[] {taskID});
            // The answer is the unboxed bool in results[0].
            return ((bool)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/ResetPassword", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ResetPassword(string sUser, string sEmail)
        {
            // sUser is sent before sEmail. Both are strings, so swapping them would compile, and
            // the only result is the status code.
            object[] results = this.Invoke("ResetPassword", new object[] {sUser, sEmail});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SaveAttributeSignOffDisclaimer", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveAttributeSignOffDisclaimer(string data)
        {
            // data is input only, so the outcome reaches the caller solely as the status.
            object[] results = this.Invoke("SaveAttributeSignOffDisclaimer", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SaveClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveClient(string strClientsData, System.Guid UserID)
        {
            // strClientsData goes first and UserID second. The service returns no data beyond the
            // status.
            object[] results = this.Invoke("SaveClient", new object[] {strClientsData, UserID});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SaveClientToSalesRep", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveClientToSalesRep(System.Guid ClientID, string sPeopleList)
        {
            // ClientID is sent before sPeopleList. As with the other save calls, results[0] is the
            // only value read.
            object[] results = this.Invoke("SaveClientToSalesRep", new object[] {ClientID, sPeopleList});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SumOfLineItems", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SumOfLineItems(System.Guid gQuoteID, ref string outputSerializationString)
        {
            // gQuoteID is sent first. outputSerializationString is ref, so its current value
            // follows it in the request.
            object[] results = this.Invoke("SumOfLineItems", new object[] {gQuoteID, outputSerializationString});
            // The reply replaces outputSerializationString from results[1].
            outputSerializationString = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
    }
}
