// The abstract members of ARemoteDataAccessSQL that no other piece of RemotedDataAccessSQL implements. Each
// runs its private P helper (RemotedDataAccessSQL.PrivatePromotionsAndScheduling, .PrivateTouchTimesAndWarranties and .PrivateContactsAndCatalogFiltering) through the class's reconnect-and-retry pattern (see
// DeleteSalesTerritory); a member with no helper and no remote call forwards to m_oRemoteDataAccessSQL as the
// one-line forwards of RemotedDataAccessSQL.DisclaimersAndSecurity do.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        /// <summary>
        /// SetContext, the call, and on an invalid token one reconnect and one retry; a second
        /// invalid token throws.
        /// </summary>
        private T Reconnecting<T>(Func<T> call)
        {
            // SetContext runs before every attempt, so the context is current before the first
            // call. The retry path does not call it again after InitializeRemoteComponent(true);
            // it relies on the reconnect alone.
            SetContext();
            // The lambda runs once here and may run a second time below. Any work it does before
            // the service rejects the token can therefore happen twice, so callers should pass
            // calls that can be repeated.
            T result = call();
            // The token is checked only after the call returns, never before it. An exception
            // thrown by the call passes straight out, with no reconnect and no retry, because
            // nothing here catches it.
            if (InvalidToken())
            {
                // After a rejected token, the first attempt's result is thrown away. Only the
                // value from the second call is returned.
                InitializeRemoteComponent(true);
                result = call();
                // The retry is limited to one. Two rejected tokens in a row surface as the
                // exception built by CommonFunctions.CreateInvalidTokenMessageException rather
                // than looping.
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// Lets void helpers share the same retry logic without a second copy of the SetContext and
        /// InvalidToken sequence.
        /// </summary>
        private void Reconnecting(Action call)
        {
            // The constant true only gives the lambda a value so that it matches Func<T> with T
            // inferred as bool; the caller discards it.
            Reconnecting(() => { call(); return true; });
        }

        /// <summary>
        /// Each wrapper passes a lambda that captures its own arguments, so the retry repeats the
        /// helper with the same inputs. A helper that returns a value binds to the generic
        /// overload, with T taken from the helper's return type. A void helper binds to the Action
        /// overload.
        /// </summary>
        public override void AddContact(ClientsStruct oCD, Guid userID) { Reconnecting(() => AddContactP(oCD, userID)); }
        public override bool AreParentChildClientRelationshipsUsed() { return Reconnecting(() => AreParentChildClientRelationshipsUsedP()); }
        public override bool ClientRelationshipExists(Guid clientID, bool checkForParent, bool checkForChildren) { return Reconnecting(() => ClientRelationshipExistsP(clientID, checkForParent, checkForChildren)); }
        public override void DeleteAttributeSignOffDisclaimer() { Reconnecting(() => DeleteAttributeSignOffDisclaimerP()); }
        public override void DeleteContact(Guid contactID) { Reconnecting(() => DeleteContactP(contactID)); }
        public override void DeleteProductType(int ProductTypeID) { Reconnecting(() => DeleteProductTypeP(ProductTypeID)); }
        /// <summary>
        /// CrewSize and RateType are handed on as nullable ints without checks. Null values reach
        /// DeleteTouchTimePricingP as they are.
        /// </summary>
        public override void DeleteTouchTimePricing(int? CrewSize, int? RateType, int licenseID) { Reconnecting(() => DeleteTouchTimePricingP(CrewSize, RateType, licenseID)); }
        public override void DeleteWarranty(int WarrantyID) { Reconnecting(() => DeleteWarrantyP(WarrantyID)); }
        public override void DeleteWarrantyLength(int WarrantyLengthID) { Reconnecting(() => DeleteWarrantyLengthP(WarrantyLengthID)); }
        public override bool DoesClientRequireRetention(Guid gClientID) { return Reconnecting(() => DoesClientRequireRetentionP(gClientID)); }
        public override bool DoesOrderTypeRequireRetention(int iOrderTypeID) { return Reconnecting(() => DoesOrderTypeRequireRetentionP(iOrderTypeID)); }
        /// <summary>
        /// The search strings and the RestrictByParentClient Guid go to the helper unchanged. Any
        /// filtering or empty-string handling is left to GetAllClientIDsNamesIIDsP.
        /// </summary>
        public override ClientSearchInformationList GetAllClientIDsNamesIIDs(string IntegrationIDSearchString, string NameSearchString, bool OnlyParentClients, Guid RestrictByParentClient) { return Reconnecting(() => GetAllClientIDsNamesIIDsP(IntegrationIDSearchString, NameSearchString, OnlyParentClients, RestrictByParentClient)); }
        public override QuoteWarrantyLineItemInfoList GetAllLinesForWarrantyInfo(Guid quoteID) { return Reconnecting(() => GetAllLinesForWarrantyInfoP(quoteID)); }
        public override WarrantyList GetAllWarranties() { return Reconnecting(() => GetAllWarrantiesP()); }
        public override WarrantyLengthList GetAllWarrantyLengths() { return Reconnecting(() => GetAllWarrantyLengthsP()); }
        public override string GetAttributeSignOffDisclaimer() { return Reconnecting(() => GetAttributeSignOffDisclaimerP()); }
        public override ClientSearchInformationList GetClientSearchResults(ClientSearchOptions oCSO) { return Reconnecting(() => GetClientSearchResultsP(oCSO)); }
        public override List<string> GetClientShippingExtraFields(Guid shippingID) { return Reconnecting(() => GetClientShippingExtraFieldsP(shippingID)); }
        public override List<int> GetClientsToWarranties(Guid ClientID) { return Reconnecting(() => GetClientsToWarrantiesP(ClientID)); }
        public override ClientsStruct GetContact(Guid contactID) { return Reconnecting(() => GetContactP(contactID)); }
        /// <summary>
        /// A DateTime is a value type, so the retry returns a fresh value from the second call. It
        /// never returns a partly updated copy of the first.
        /// </summary>
        public override DateTime GetContactLastUpdated(Guid contactID) { return Reconnecting(() => GetContactLastUpdatedP(contactID)); }
        public override float GetDefaultRetentionPct(Guid gClientID) { return Reconnecting(() => GetDefaultRetentionPctP(gClientID)); }
        public override HeldItemTypeList GetHeldItemTypes() { return Reconnecting(() => GetHeldItemTypesP()); }
        public override Guid GetLineItemMasterID(Guid lineItemID) { return Reconnecting(() => GetLineItemMasterIDP(lineItemID)); }
        public override FENMEROCultureList GetLocalizations() { return Reconnecting(() => GetLocalizationsP()); }
        public override string GetNextChildQuoteNumber(Guid gQuoteID) { return Reconnecting(() => GetNextChildQuoteNumberP(gQuoteID)); }
        public override PKConformanceRuleList GetPKConformanceRules(bool activeOnly, AvailableRuleContexts context) { return Reconnecting(() => GetPKConformanceRulesP(activeOnly, context)); }
        public override ProductTypeList GetProductTypes() { return Reconnecting(() => GetProductTypesP()); }
        public override QBMSAccountList GetQBMSAccounts() { return Reconnecting(() => GetQBMSAccountsP()); }
        public override string GetQBMSConnectionTicketForClient(Guid gClientID) { return Reconnecting(() => GetQBMSConnectionTicketForClientP(gClientID)); }
        public override DateTime GetQuoteArchiveDate(Guid quoteID) { return Reconnecting(() => GetQuoteArchiveDateP(quoteID)); }
        public override QuotePaymentList GetQuotePaymentsToRefundForClient(Guid clientID) { return Reconnecting(() => GetQuotePaymentsToRefundForClientP(clientID)); }
        public override string GetRestoreQuoteUser() { return Reconnecting(() => GetRestoreQuoteUserP()); }
        public override Guid GetSalesRepID(string SalesRepCode) { return Reconnecting(() => GetSalesRepIDP(SalesRepCode)); }
        public override string GetShippingMethodName(Guid shippingMethodID) { return Reconnecting(() => GetShippingMethodNameP(shippingMethodID)); }
        public override string GetShippingZoneName(Guid shippingZoneID) { return Reconnecting(() => GetShippingZoneNameP(shippingZoneID)); }
        public override CommonLibrary.TemplateInfo GetTemplateInfo(int templateID) { return Reconnecting(() => GetTemplateInfoP(templateID)); }
        public override TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID) { return Reconnecting(() => GetTwoStepCompanyDiscountsP(twoStepCompanyID)); }
        public override TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID) { return Reconnecting(() => GetTwoStepCompanyMarkupPriceTypeP(companyID)); }
        public override TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupType(Guid companyID) { return Reconnecting(() => GetTwoStepCompanyMarkupTypeP(companyID)); }
        public override string GetTwoStepCompanyName(Guid companyID) { return Reconnecting(() => GetTwoStepCompanyNameP(companyID)); }
        public override Warranty GetWarranty(int WarrantyID) { return Reconnecting(() => GetWarrantyP(WarrantyID)); }
        public override WarrantyLength GetWarrantyLength(int WarrantyLengthID) { return Reconnecting(() => GetWarrantyLengthP(WarrantyLengthID)); }
        /// <summary>
        /// This overload differs from the one above only by the DateTime parameter. Overload
        /// resolution picks it for (int, DateTime) calls, and it forwards both values to the
        /// matching helper overload.
        /// </summary>
        public override WarrantyLength GetWarrantyLength(int WarrantyID, DateTime WarrantyDate) { return Reconnecting(() => GetWarrantyLengthP(WarrantyID, WarrantyDate)); }
        public override WarrantyLengthList GetWarrantyLengthsForWarranty(int WarrantyID) { return Reconnecting(() => GetWarrantyLengthsForWarrantyP(WarrantyID)); }
        public override bool QuoteExistsInArchive(Guid quoteID) { return Reconnecting(() => QuoteExistsInArchiveP(quoteID)); }
        public override bool QuoteTaskHasAppointments(int taskID) { return Reconnecting(() => QuoteTaskHasAppointmentsP(taskID)); }
        public override void SaveAttributeSignOffDisclaimer(string signOffDisclaimer) { Reconnecting(() => SaveAttributeSignOffDisclaimerP(signOffDisclaimer)); }
        /// <summary>
        /// The bool from SaveHeldItemTypesP is passed back as is. On a retry, it is the second
        /// save's result that the caller sees.
        /// </summary>
        public override bool SaveHeldItemTypes(HeldItemTypeList lHeldItems) { return Reconnecting(() => SaveHeldItemTypesP(lHeldItems)); }
        public override void SaveProductType(ProductType ProductType) { Reconnecting(() => SaveProductTypeP(ProductType)); }
        public override void SaveQBMSAccount(QBMSAccount oAccount) { Reconnecting(() => SaveQBMSAccountP(oAccount)); }
        /// <summary>
        /// The int from SaveQuotePaymentP comes back through Reconnecting&lt;int&gt;. If the token
        /// is rejected, the payment helper runs a second time.
        /// </summary>
        public override int SaveQuotePayment(Guid gQuoteID, QuotePayment oPayment) { return Reconnecting(() => SaveQuotePaymentP(gQuoteID, oPayment)); }
        public override void ScanQuoteAsComplete(Guid quoteID, Guid machineID, Guid userID, ScheduledStatus manufacturingStatus) { Reconnecting(() => ScanQuoteAsCompleteP(quoteID, machineID, userID, manufacturingStatus)); }
        public override void UnlockRestoreQuote(int LockKey) { Reconnecting(() => UnlockRestoreQuoteP(LockKey)); }
        public override void UpdateTerminalServerLoginFlag(Guid userID, bool terminalLogin) { Reconnecting(() => UpdateTerminalServerLoginFlagP(userID, terminalLogin)); }
        public override void UpdateTouchTimePricing(TouchTimePricing TTPricing, int licenseID) { Reconnecting(() => UpdateTouchTimePricingP(TTPricing, licenseID)); }
        /// <summary>
        /// UpdateWarranty and UpdateWarrantyLength return the helper's int. Like the other saves,
        /// they are repeated in full when the first attempt's token is rejected.
        /// </summary>
        public override int UpdateWarranty(Warranty warranty) { return Reconnecting(() => UpdateWarrantyP(warranty)); }
        public override int UpdateWarrantyLength(WarrantyLength warrantyLength) { return Reconnecting(() => UpdateWarrantyLengthP(warrantyLength)); }

        // The connection and transaction are ignored, as in GetQuoteNumber: the lookup goes through the remote service.
        public override string GetShippingMethodName(Guid shippingMethodID, SqlConnection conn, SqlTransaction trans) { return GetShippingMethodName(shippingMethodID); }
        /// <summary>
        /// Forwards to the one-argument GetShippingZoneName above, so it inherits that method's
        /// reconnect-and-retry.
        /// </summary>
        public override string GetShippingZoneName(Guid shippingZoneID, SqlConnection conn, SqlTransaction trans) { return GetShippingZoneName(shippingZoneID); }
        public override string GetTwoStepCompanyName(Guid companyID, SqlConnection conn, SqlTransaction trans) { return GetTwoStepCompanyName(companyID); }

        /// <summary>
        /// Calls m_oDataAccess directly instead of a P helper. The binary round trip therefore sits
        /// inside the lambda that Reconnecting may run twice.
        /// </summary>
        public override ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList)
        {
            return Reconnecting(() =>
            {
                // The list is created inside the lambda, so each attempt starts with an empty
                // list. A retry cannot append to what the rejected first attempt loaded.
                ClientsStructSearchResultList result = new ClientsStructSearchResultList();
                // The search list is serialized again on each attempt. A null response from the
                // service is allowed and leaves the result empty.
                object value = m_oDataAccess.PerformContactSearch(searchList.GetBinarySerialization());
                if (value != null)
                    result.LoadBinarySerialization((byte[])value);
                return result;
            });
        }

        /// <summary>
        /// The reconnect pattern is written out by hand here because C# does not allow a ref
        /// parameter such as maxPage to be captured inside a lambda. That rules out Reconnecting.
        /// </summary>
        public override ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage)
        {
            SetContext();
            // PerformContactSearchP receives maxPage by reference and may update the caller's
            // variable directly during the first attempt.
            ClientsStructSearchResultList result = PerformContactSearchP(searchList, currentPage, contactsPerPage, orderBy, ascending, ref maxPage);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // maxPage is passed by ref again. The retry starts from whatever value the first
                // attempt left in it, not from the caller's original value.
                result = PerformContactSearchP(searchList, currentPage, contactsPerPage, orderBy, ascending, ref maxPage);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// The reconnect pattern is written out here for the same reason as the paged search: out
        /// parameters cannot be used inside a lambda.
        /// </summary>
        public override bool FindQuoteForWarrantyInfo(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber)
        {
            SetContext();
            // The out values quoteID and originalWarrantyInfoOrderNumber are assigned by the
            // helper, which C# requires before it returns.
            bool result = FindQuoteForWarrantyInfoP(poNumber, out quoteID, out originalWarrantyInfoOrderNumber);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // The retry assigns both out parameters again, so the caller sees only the second
                // attempt's values, together with the second result.
                result = FindQuoteForWarrantyInfoP(poNumber, out quoteID, out originalWarrantyInfoOrderNumber);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// There is no return value; both retention defaults come back through out parameters,
        /// which rules out the lambda-based helper.
        /// </summary>
        public override void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan, out HeldItemDeliveryMethods eDeliveryMethod)
        {
            SetContext();
            GetClientRetentionDefaultsP(gClientID, out iRetentionBillDateTimespan, out eDeliveryMethod);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // iRetentionBillDateTimespan and eDeliveryMethod are overwritten by the retry.
                // Values from the rejected first attempt do not reach the caller.
                GetClientRetentionDefaultsP(gClientID, out iRetentionBillDateTimespan, out eDeliveryMethod);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Written out by hand because LockKey is an out parameter, which a lambda cannot assign.
        /// </summary>
        public override bool LockRestoreQuote(string QuoteNumber, int serverProcessingLockID, out int LockKey)
        {
            SetContext();
            // The helper returns a bool and fills LockKey. UnlockRestoreQuote above takes the same
            // int key, passed back through the caller.
            bool result = LockRestoreQuoteP(QuoteNumber, serverProcessingLockID, out LockKey);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // A retry calls LockRestoreQuoteP a second time with the same QuoteNumber and
                // serverProcessingLockID. The key the caller gets is the one from this second
                // call.
                result = LockRestoreQuoteP(QuoteNumber, serverProcessingLockID, out LockKey);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// These members call neither SetContext nor InvalidToken. A rejected token is not retried
        /// at this level; the outcome depends on m_oRemoteDataAccessSQL alone.
        /// </summary>
        public override Guid FindQuoteByDesignName(string DesignName, bool SetReadOnly) { return m_oRemoteDataAccessSQL.FindQuoteByDesignName(DesignName, SetReadOnly); }
        public override ActiveReportList GetAllConformanceTestActiveReports() { return m_oRemoteDataAccessSQL.GetAllConformanceTestActiveReports(); }
        public override ActiveReportList GetAllPKTestActiveReports() { return m_oRemoteDataAccessSQL.GetAllPKTestActiveReports(); }
        public override ActiveReportList GetAllSubReports() { return m_oRemoteDataAccessSQL.GetAllSubReports(); }
        public override ActiveReportList GetAllUnitTestActiveReports() { return m_oRemoteDataAccessSQL.GetAllUnitTestActiveReports(); }
        /// <summary>
        /// The ContactInfo object is passed through unchanged. Any null handling belongs to
        /// m_oRemoteDataAccessSQL.GetClientListForContactInfo.
        /// </summary>
        public override ClientDataList GetClientListForContactInfo(ClientsStruct ContactInfo) { return m_oRemoteDataAccessSQL.GetClientListForContactInfo(ContactInfo); }
        public override List<string> GetIntegrationGroups() { return m_oRemoteDataAccessSQL.GetIntegrationGroups(); }
        /// <summary>
        /// The IEnumerable is returned as m_oRemoteDataAccessSQL gives it, with no copying or
        /// enumeration here.
        /// </summary>
        public override IEnumerable<ProdNodeImageOverlay> GetProductTreeImageOverlay(string queryFilter) { return m_oRemoteDataAccessSQL.GetProductTreeImageOverlay(queryFilter); }
        public override int GetQuoteErrorCount() { return m_oRemoteDataAccessSQL.GetQuoteErrorCount(); }
        public override ActiveReport GetReport(Guid reportID) { return m_oRemoteDataAccessSQL.GetReport(reportID); }
        /// <summary>
        /// Has no parameters and is passed straight through, like the other forwards in this group.
        /// </summary>
        public override TransformationPKInfoList GetTransformationPKInfo() { return m_oRemoteDataAccessSQL.GetTransformationPKInfo(); }
    }
}
