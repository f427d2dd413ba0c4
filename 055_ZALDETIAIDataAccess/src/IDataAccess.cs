/*
 * Declares the data-access contract that the rest of the program codes against for quotes,
 * clients, shipping, pricing, brands, configurator versions, favorites, preferences, disclaimers
 * and lookup lists. A caller holds an IDataAccess, can set its UserID and MachineID properties,
 * and then calls query and save members. Results come back as shared library types, as ADO.NET
 * DataSet or DataTable objects, as simple values, or through out and ref parameters.
 * GetPKVendorDataAccess returns another IDataAccess for a given vendor, so vendor-specific access
 * uses this same contract.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace ZALDETIA.IDataAccess
{	
	/// <summary>
	/// The interface inherits no other interface, so an implementer must supply every member
	/// declared here. GetPKVendorDataAccess is the one member that returns the interface type
	/// itself.
	/// </summary>
	public interface IDataAccess
	{	
        /// <summary>
        /// Saves the Quotation preferences
        /// </summary>
        /// <param name="marginAmt">Amt</param>
        /// <param name="marginPct">Pct</param>
        /// <param name="tax1">Tax1</param>
        /// <param name="tax2">Tax2</param>
        /// <param name="freightPct">Freight</param>
        /// <param name="freightAmt">FreightAmt</param>
        /// <param name="laborAmt">LaborAmt</param>
        /// <param name="laborPct">LaborPct</param>
        /// <param name="freightTaxable">FreightTaxable</param>
        /// <param name="laborTaxable">LaborTaxable</param>
        /// <param name="cpcMarginAmt">CpcMarginAmt</param>
        /// <param name="cpcMarginPct">CpcMarginPct</param>
        void SaveQuotePrefs (float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, ZALDETIA.CommonLibrary.Quotation.MarkupTypes pricingType, string disclaimer);
        /// <summary>
        /// This is an ordinary method, not an IDisposable implementation, so a using statement on a
        /// variable typed IDataAccess will not compile. Callers must call Dispose themselves, for
        /// example in a finally block.
        /// </summary>
        void Dispose();
        /// <summary>
        /// ClearCache and ClearPKCache are two separate reset calls. Neither takes arguments or
        /// returns a result, so the caller gets no report of what was cleared.
        /// </summary>
        void ClearCache();
        void ClearPKCache();
        /// <summary>
        /// Takes the int vendor key and returns only a name, while the two list methods below
        /// return full definition records.
        /// </summary>
        string GetDealerVendorName(int VendorID);
        /// <summary>
        /// GetVendorList and GetAllDealerVendors take no arguments and share a return type, so any
        /// difference between their results lies in the implementation, not the signature.
        /// </summary>
        ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetVendorList();
        ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetAllDealerVendors();
        ZALDETIA.CommonLibrary.CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID);
        /// <summary>
        /// Each PKVendor in the returned list can be passed to GetPKVendorDataAccess to get a
        /// data-access object for that vendor.
        /// </summary>
        WeltaRia.WebCommon.PKVendorList GetActivePKVendors(bool OnlyUsingClientDB);
        /// <summary>
        /// UserID and MachineID are settable state on the instance rather than per-call arguments.
        /// Every later call through the same instance sees the last value set. Several members
        /// still take a user Guid explicitly.
        /// </summary>
        Guid UserID { get; set; }
        Guid MachineID { get; set; }
        /// <summary>
        /// This is a read-only accessor, so a caller holding only an IDataAccess can also reach the
        /// stock-unit contract.
        /// </summary>
        ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess StockUnitDataAccess { get; }
        ZALDETIA.CommonLibrary.ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID);
        /// <summary>
        /// GetBrandLimitedInfo, GetBrandPKVersions, GetBrandName, GetPKVersionXML, GetBrandIDs and
        /// GetPublishVersion identify a configurator version by plain ints. GetConfiguratorType,
        /// GetVersionID and GetConfiguratorID convert between Guid and enum forms.
        /// </summary>
        ZALDETIA.CommonLibrary.Brands.CPBrandList GetBrandLimitedInfo(int ConfiguratorType, int PKVersion);
        Dictionary<int, int> GetBrandPKVersions(int ConfiguratorType, int PKVersion);
        /// <summary>
        /// GetAllBrands and GetCPBrands take the same ActiveBrandsOnly flag and return the same
        /// list type. Only the method chosen tells them apart.
        /// </summary>
        ZALDETIA.CommonLibrary.Brands.CPBrandList GetAllBrands(bool ActiveBrandsOnly);
        ZALDETIA.CommonLibrary.Brands.CPBrandList GetCPBrands(bool ActiveBrandsOnly);
        string GetBrandName(int ConfiguratorType, int PKVersion, int BrandID);
        ZALDETIA.CommonLibrary.DiscountInfoList GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate);
        /// <summary>
        /// The result has the same interface type, so code written against IDataAccess runs
        /// unchanged against a vendor's data. The vendor argument can come from GetActivePKVendors.
        /// </summary>
        IDataAccess GetPKVendorDataAccess(WeltaRia.WebCommon.PKVendor vendor);
        /// <summary>
        /// GetPKVendorClientIDs and GetPKVendorClientShipIDs each map one Guid to an int-keyed set
        /// of Guids. They differ only in whether a client ID or a client ship-address ID is
        /// translated.
        /// </summary>
        Dictionary<int, Guid> GetPKVendorClientIDs(Guid clientID);
        Dictionary<int, Guid> GetPKVendorClientShipIDs(Guid clientShipID);
        ZALDETIA.CommonLibrary.WorkflowStatusList LoadWorkflowStatus(int type);
        /// <summary>
        /// AddHistory and IsUndo are independent flags, so all four combinations can be requested.
        /// The bool result reports the outcome to the caller.
        /// </summary>
        bool UpdateQuoteWorkflowStatus(Guid QuoteID, int WorkflowStatus, bool AddHistory, bool IsUndo);
        void SaveUserVendorSettings(ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinition dealerVendor);
        /// <summary>
        /// The ref parameter lets the implementation both read the caller's Guid and overwrite it.
        /// The argument must be a definitely assigned variable, not a property or a literal.
        /// </summary>
        void LoadEnvironmentInfo(ref Guid ParadigmGuid);
        /// <summary>
        /// Returns raw bytes. The attachment ID, quote ID and hash-code string are all passed
        /// together to name the data wanted.
        /// </summary>
        byte[] FillQuoteAttachmentData(Guid AttachmentId, Guid QuoteId, string attachmentHashCode);
        string GetGroupName(Guid GroupID);
        string GetGroupNameForUser(Guid UserID);
        DataSet GetUserCompanyInfo(Guid UserID);
        bool SaveFavorite(ZALDETIA.CommonLibrary.Favorite favorite);
        /// <summary>
        /// GetUserFavorite and GetAllUserFavorites both take LoanUnitConfiguration. The list form
        /// adds LoadUnitDrawing, so a caller can fetch many favorites with or without drawing data.
        /// </summary>
        ZALDETIA.CommonLibrary.Favorite GetUserFavorite(int favoriteID, bool LoanUnitConfiguration);
        ZALDETIA.CommonLibrary.Favorites GetAllUserFavorites(Guid userID, bool LoanUnitConfiguration, bool LoadUnitDrawing);
        int GetUserFavoriteCount(Guid userID);
        bool DeleteFavorite(int favoriteID, Guid userID);
        /// <summary>
        /// IsFavoriteNameUnique and SaveFavorite are separate calls, so a caller checks the name
        /// first and then saves.
        /// </summary>
        bool IsFavoriteNameUnique(Guid userID, string favoriteName);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetUsersForClientLimitedInfo(Guid ClientID, bool Manufacturer);
        string GetQuoteNumber(Guid QuoteID);
        /// <summary>
        /// This GetQuoteLimitedInfo overload and the next differ by parameter types. Passing a
        /// string, an int and a list selects this list form, and passing a Guid and a bool selects
        /// the single-quote form.
        /// </summary>
        QuoteLimitedInfoList GetQuoteLimitedInfo(string projectName, int maxNum, List<Guid> quoteIDsToSkip);
        /// <summary>
        /// GetQuoteChildren and BuildQuoteTree are other routes to related quotes. BuildQuoteTree
        /// takes many IDs at once and its own loadChildren flag.
        /// </summary>
        QuoteLimitedInfo GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren);
        DataTable GetAllQuote(List<Guid> QuoteID);
        /// <summary>
        /// The GetAllClients overloads add parameters step by step: a filter, then search fields or
        /// a sub-account flag, then both, then ship-address searching. Two further overloads below
        /// take a parent client Guid, with or without ExcludeParent.
        /// </summary>
        DataSet GetAllClients(bool IsManufacturer);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filer);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filer, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter Filter, bool CheckForSubAccounts);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter Filter, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields, bool CheckForSubAccounts);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter Filter, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses);
        string GetClientName(Guid ClientID);
        bool DeleteQuote(Guid QuoteID);
        bool DeleteLineItemMaster(Guid oIMid, Guid QuoteID);
        /// <summary>
        /// LoadQuote and LoadQuoteWithoutLineInformation take the same Guid.
        /// LoadQuoteFromQuoteNumber starts from the quote number string instead.
        /// </summary>
        ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(Guid quoteId);
        ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteWithoutLineInformation(Guid quoteId);		
        ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteFromQuoteNumber(String QuoteNumber);
        ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList LoadChildQuotes(Guid QuoteID);
        ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList LoadParentQuotes(Guid QuoteID);
        /// <summary>
        /// The out parameter must be assigned by the implementation before any normal return, even
        /// when the result is false. The next overload is for callers that do not need the history
        /// ID.
        /// </summary>
        bool AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Guid gUserID, out Guid quoteHistoryID);
        bool AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Guid gUserID);
        void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount);
        bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines);
        ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, Guid QuoteID);
        string GetQuoteErrorMessage(Guid QuoteID);
        void ClearQuoteError(Guid QuoteID);
        void SetQuoteFlag(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteFlags Flag, string FlagMessage);
        /// <summary>
        /// Both values come back through ref parameters, so the caller must initialise a flag
        /// variable and a string variable before the call. Their values after return are whatever
        /// the implementation leaves. SetQuoteFlag writes the same pair and ClearQuoteFlag resets
        /// it.
        /// </summary>
        void ViewQuoteFlag(Guid QuoteID, ref ZALDETIA.CommonLibrary.Quotation.QuoteFlags Flag, ref string FlagMessage);
        void ClearQuoteFlag(Guid QuoteID);
        int GetQuoteErrorCount();
        QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID);
        /// <summary>
        /// The dirty bit is returned as int here, but UpdateQuoteDirtyBit takes the
        /// LocalQuoteDirtyBit enum. Comparing or storing between the two needs an explicit cast.
        /// </summary>
        int GetQuoteDirtyBit(Guid QuoteID);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer);
        /// <summary>
        /// Turns a pkVersion number and configurator type into the version Guid that GetVersionInfo
        /// and CheckForPKVersion take.
        /// </summary>
        Guid GetVersionID(int pkVersion, ZALDETIA.CommonLibrary.ConfiguratorTypes configuratorType);
        ZALDETIA.CommonLibrary.ConfiguratorStruct GetVersionInfo(Guid VersionID);
        /// <summary>
        /// ClassToLoad narrows what this overload of GetVersionInfo returns.
        /// </summary>
        ZALDETIA.CommonLibrary.ConfiguratorStruct GetVersionInfo(Guid VersionID, ZALDETIA.CommonLibrary.ConfiguratorClasses ClassToLoad);
        ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID);
        /// <summary>
        /// LCID is a nullable int, so null is a legal argument distinct from any locale number. The
        /// GetAllConfigurators overloads follow the same pattern.
        /// </summary>
        ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, int? LCID);
        /// <summary>
        /// The out flag is assigned on every normal return and separates the two outcomes the name
        /// describes. The shorter overload below omits it.
        /// </summary>
        bool LockQuoteOrContinueLock(Guid quoteID, Guid userID, out bool newLock);
        bool LockQuoteOrContinueLock(Guid quoteID, Guid userID);
        bool LockQuoteExclusive(Guid quoteID, Guid userID);
        /// <summary>
        /// UnlockQuote returns nothing, so the caller learns nothing from the call itself.
        /// QuoteLocked, GetLockUserName and GetLockTime report lock state separately.
        /// </summary>
        void UnlockQuote(Guid quoteID, Guid userID);
        LockReason QuoteLocked(Guid QuoteID);
        string GetLockUserName(Guid QuoteID);
        /// <summary>
        /// GetLockTime and GetLastUpdateTime return a non-nullable DateTime, so the contract gives
        /// no null value for a missing time.
        /// </summary>
        DateTime GetLockTime(Guid QuoteID);
        DateTime GetLastUpdateTime(Guid QuoteID);
        ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferencesAll();
        ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetQuotePreferences(Guid QuoteID, bool AllPrefs);
        ZALDETIA.CommonLibrary.DiscountsList GetAllDiscounts();
        ZALDETIA.CommonLibrary.ExcludedDatesList GetAllExcludedDates();
        void UpdateQuoteStatus(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus qs);
        void UpdateQuoteDirtyBit(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.LocalQuoteDirtyBit DirtyBit);
        /// <summary>
        /// GetQuoteID turns a quote number into its Guid. QuoteExists gives only a yes/no for the
        /// same kind of input.
        /// </summary>
        Guid GetQuoteID(string QuoteNumber);
        bool QuoteExists(string QuoteNumber);
        string GetIntegrationID(Guid ClientID);
        /// <summary>
        /// GetClientID is the reverse direction of GetIntegrationID: it maps an integration string
        /// back to a client Guid.
        /// </summary>
        Guid GetClientID(string IntegrationID);
        string GetClientIntegrationID(Guid ClientID);
        string GetClientIntegrationID2(Guid ClientID);
        string GetClientIntegrationID3(Guid ClientID);
        List<string> GetClientInitials(Guid ClientID);
        /// <summary>
        /// Both the field name and the result are plain strings, so the caller converts the result
        /// to any other type.
        /// </summary>
        string GetClientFieldAsString(Guid ClientID, string Field);
        ZALDETIA.CommonLibrary.NameValue.NameGUID GetLimitedClientInfo(Guid clientID);
        DataSet GetPostalCodes(string PostalCode);
        List<Guid> GetUserIDsForSalesPeople(List<Guid> SalesRepIDs);
        List<Guid> GetUsersToSalesRepIDs();
        List<string> GetUsersToSalesRepCodes();
        /// <summary>
        /// Selects the extra field by an int position rather than a name, unlike
        /// GetClientFieldAsString.
        /// </summary>
        string GetClientExtraField(Guid ClientID, int Field);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetChildClients(bool IsManufacturer);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetParentClients(bool IsManufacturer);
        List<Guid> GetChildClientIDs(Guid ParentClientID);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filter, Guid ParentClientID);
        DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filter, Guid ParentClientID, bool ExcludeParent);
        DataSet GetClientShipping(String IntegrationID);
        DataSet GetClientShipping(Guid ClientID);
        DataSet GetClientShipping(Guid ClientID, String IntegrationID);
        DataSet GetClientShipping2(Guid ID);	
        DataSet GetClientAddressList(Guid ClientID);
        DataSet GetClientBilling2(Guid ClientID);
        ZALDETIA.CommonLibrary.Clients GetClientBilling(Guid ClientID);
        ZALDETIA.CommonLibrary.ClientsStructSearchResultList PerformContactSearch(ZALDETIA.CommonLibrary.NameValue.SqlSearchList search);
        DataSet GetClientShippingForUser(Guid UserID);
        DataSet GetClientShippingForUser(Guid UserID, string SortField);
        DataSet GetClientShippingDefault(Guid ClientID);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID, ZALDETIA.CommonLibrary.ClientFilter filter);
        Guid GetClientForUser(Guid UserID);
        int GetClientsForUserCount(Guid UserID, bool Manufacturer);
        /// <summary>
        /// All five out parameters must be assigned by the implementation before a normal return. A
        /// caller gets a count, a name and three billing values from a single call.
        /// </summary>
        void GetClientInformationForUserInfoFile(Guid UserID, bool IsInternalUser, bool LoadClientsOnDemand, out int ClientCount, out string ClientName, out string BillCity, out string BillState, out string BillPhone);
        WeltaRia.WebCommon.UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer);
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsIntegrationIDForUser(Guid UserID, bool bManufacturer);
        DataSet GetShippingZones();
        ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList GetShippingZoneList();
        /// <summary>
        /// ClientShippingID is a nullable Guid, so null is accepted as an argument. GetPayTerms and
        /// GetSalesPeople take a nullable client ID the same way.
        /// </summary>
        ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer);
        ZALDETIA.CommonLibrary.PayTermsList GetPayTerms(Guid? ClientID);
        ZALDETIA.CommonLibrary.PayTerms GetPayTermByCode(string payTermsCode);
        ZALDETIA.CommonLibrary.PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID);
        ZALDETIA.CommonLibrary.SalesRepList GetSalesPeople(Guid? ClientID);
        ZALDETIA.CommonLibrary.ShippingBranchList GetShippingBranches();
        ZALDETIA.CommonLibrary.ShippingBranch GetShippingBranch(Guid ShippingBranchID);
        List<Guid> GetShippingBranchIdsForProductGroup(string productGroupName);
        /// <summary>
        /// Gathers header data in one call from six inputs: client, ship address, manufacturer
        /// flag, whether a quote exists, discount date and promotion ID.
        /// </summary>
        ZALDETIA.CommonLibrary.BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableData(Guid ClientID, Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, int QuotePromotionID);
        bool UserIsManufacturer(Guid userID);
        /// <summary>
        /// GetMarginAmtRange and GetMarginPctRange return a minimum and maximum through out
        /// parameters, scoped to a client and a two-step company.
        /// </summary>
        void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt);
        void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct);
        /// <summary>
        /// GetSystemMarginSettings returns four values in the order percent min, percent max,
        /// amount min, amount max. SaveSystemMarginSettings takes them in that same order, so
        /// values read here can be passed straight back.
        /// </summary>
        void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt);
        bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt);
        ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK);
        ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK, int? LCID);
        ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators();
        ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(int? LCID);
        /// <summary>
        /// Returns an untyped ArrayList, so callers must cast each element. GetDataSetFromQuery
        /// also takes command text as a string but returns a DataSet.
        /// </summary>
        ArrayList SearchForQuoteXMLReaders(string sqlCommandText);
        string GetDisclaimer();
        /// <summary>
        /// GetDisclaimer and SaveDisclaimer without a QuoteID act on a general disclaimer.
        /// GetQuoteDisclaimer and the two-argument SaveDisclaimer act on one quote.
        /// </summary>
        string GetQuoteDisclaimer(Guid QuoteID);
        void SaveDisclaimer(string Disclaimer);
        void SaveDisclaimer(string Disclaimer, Guid QuoteID);			
        string GetUserSecurity();
        string GetUserClientSecurity(Guid ClientID);
        bool CheckForPKVersion(Guid VersionID);
        QuoteLimitedInfoList BuildQuoteTree(List<Guid> QuoteIDs, bool loadChildren);
        ZALDETIA.CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList GetAllMessageOfTheDay();
        /// <summary>
        /// Takes a message-of-the-day list as its only input and returns nothing. Any result must
        /// show up through changes to that object or elsewhere.
        /// </summary>
        void GetMessageOfTheDayToApplications(ZALDETIA.CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList MOTDList);
        int MessageOfTheDayCount(Guid userID);
        DateTime GetShipDate(Guid QuoteID);
        DateTime GetDateRequested(Guid QuoteID);
        DateTime GetOrderDate(Guid QuoteID);
        ZALDETIA.CommonLibrary.ClientInfo GetConfiguratorClientInfo(Guid ClientID);
        ZALDETIA.CommonLibrary.ClientShippingInfo GetConfiguratorClientShippingInfo(Guid ShippingID);
        /// <summary>
        /// EffectiveDate, LoadWarranties and forcedPromotions are passed in so the returned client
        /// information can vary by date and by the promotions the caller forces.
        /// </summary>
        ZALDETIA.CommonLibrary.ClientInformationPassedToConfigurator GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo, DateTime EffectiveDate, bool LoadWarranties, List<int> forcedPromotions);
        List<string> GetClientShippingExtraFields(Guid shippingID);
        string GetUserName(Guid UserID);
        ZALDETIA.CommonLibrary.ClientOrderIntegrationData GetClientOrderIntegrationData(Guid clientID);
        ZALDETIA.CommonLibrary.Quotation.MarkupTypes GetClientMarkupType(Guid ClientID);
        Guid GetDefaultShippingMethod(Guid ShippingID);
        WeltaRia.WebCommon.TwoStepCompanyDataList GetCompanyList(Guid ClientID);
        WeltaRia.WebCommon.TwoStepCompanyData GetCompany(Guid CompanyID);
        WeltaRia.WebCommon.TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID);
        WeltaRia.WebCommon.TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupType(Guid companyID);
        WeltaRia.WebCommon.TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID);
        WeltaRia.WebCommon.LineItemMasterHashCodeList GetHashCodesForLineItemMasters(Guid QuoteID);
        DayOfWeek GetShipDay(Guid ShippingID);
        bool HasShippingDay(Guid ShippingID);
        bool HasDeferredConversionCompleted(ZALDETIA.CommonLibrary.DeferredConversion deferredConversion);
        ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetAllDiscountCodes();
        ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetDiscountCodes(int brandID, ZALDETIA.CommonLibrary.NameValue.DiscountCode.AutoGeneratedTypes autoGeneratedType);
        string GetDiscountCodeDescription(string Name, int BrandID);
        ZALDETIA.CommonLibrary.JobSiteList GetJobSitesForClient(Guid ClientID);
        ZALDETIA.CommonLibrary.JobSite GetJobSite(Guid JobSiteID);
        /// <summary>
        /// Returns a dictionary from a string key to a list of effective-date records. A key can
        /// therefore carry several dates.
        /// </summary>
        Dictionary<string, List<ZALDETIA.CommonLibrary.ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDates(Guid clientId);
        ZALDETIA.CommonLibrary.PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscount(Guid presetId);
        void SetQuoteChangedFlag(Guid QuoteID, bool Changed);
        Guid GetConfiguratorID(ZALDETIA.CommonLibrary.ConfiguratorTypes type);
        ZALDETIA.CommonLibrary.ClientTaxCodeList GetClientTaxCodes();
        ZALDETIA.CommonLibrary.ClientTaxCode GetClientTaxCode(int ID);
        bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID);
        ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOLineItemStatusCodes();
        ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOHeaderStatusCodes();
        ZALDETIA.CommonLibrary.DealerCustomerPaymentTermList GetDealerCustomerPaymentTerms(Guid ClientID);
        ZALDETIA.CommonLibrary.DealerCustomerPaymentTerm GetDealerCustomerPaymentTerm(int paymentTermID);
        ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegmentsForUser(Guid UserID);
        ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegments(string Code);
        ZALDETIA.CommonLibrary.OrderTypeList GetOrderTypes();
        ZALDETIA.CommonLibrary.TaxCodeBillingList GetTaxCodeBillingList(Guid ClientID);
        ZALDETIA.CommonLibrary.TaxCodeBilling GetTaxCodeBilling(int iTaxCodeID);
        DataSet GetTaxCodeSchedule(int iTaxCodeID);
        /// <summary>
        /// This overload of GetTaxCodeSchedule adds an EffectiveDate to the single-argument form
        /// above.
        /// </summary>
        DataSet GetTaxCodeSchedule(int iTaxCodeID, DateTime EffectiveDate);
        DataSet GetTaxCodeGroup(int iTaxCodeID);
        int GetSalesRepWindowStore(Guid SalesRepID);
        ZALDETIA.CommonLibrary.Quotation.ColorCodeList GetColorCodes(string ColorCodeType, string Field, string SearchString);
        ZALDETIA.CommonLibrary.ReasonCodeList GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry, bool OnService, bool AllowDeleted);
        ZALDETIA.CommonLibrary.ResponsibilityCodeList GetResponsibilityCodes();
        ZALDETIA.CommonLibrary.ClientNoteList GetClientNotes(Guid ClientID);
        ZALDETIA.CommonLibrary.ClientNoteList GetClientNotes(Guid ClientID, ZALDETIA.CommonLibrary.ClientNoteTypes NoteType);
        ZALDETIA.CommonLibrary.ClientInstallersList GetInstallerClientCharges(Guid gClientID);
        bool GetWhetherClientAssociatedWithInstaller(Guid gClientID);
        int GetClientInstallation(Guid gClientID);
        List<Guid> GetClientIDsByClientName(string ClientSearchText);
        List<Guid> GetClientIDsByClientName(string ClientSearchText, bool SubClients);
        string GetPKVersionXML(int ConfiguratorType, int PKVersion);
        List<Int32> GetBrandIDs(int ConfiguratorType, int PKVersion);
        bool GetClientPORequired(Guid ClientID);
        DataSet GetDataSetFromQuery(string SqlQuery);
        /// <summary>
        /// OutputErrors is read-only, so callers cannot replace the collection. ClearOutputErrors
        /// is the member this contract provides for resetting it.
        /// </summary>
        OutputErrorList OutputErrors { get;}
        void ClearOutputErrors();
        ZALDETIA.CommonLibrary.GlobalSettings GetGlobalSettings ();
        /// <summary>
        /// This is a read-only property rather than a method, so the caller passes no arguments and
        /// reads one bool.
        /// </summary>
        bool CatalogVersionFilteringRulesEnabled { get;}
        System.DateTime GetQuoteBookDate(Guid QuoteID);
        bool QuoteHasMissingData(Guid QuoteID);
        void QuoteHasNoManufacturerLines(Guid gQuoteID);
        Guid GetIDForDefaultShippingAddress(Guid clientID);
        /// <summary>
        /// This GetCustomSetupCharges overload takes only bIncludeDeleted. A later overload adds an
        /// inactive flag and a list of charge types to filter by.
        /// </summary>
        ZALDETIA.CommonLibrary.CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted);
        int GetDefaultClientTaxCodeID(Guid ClientID);
        float GetCustomUpchargeForClient(Guid ClientID);
        ZALDETIA.CommonLibrary.QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser,bool EditMode);
        string GetQuoteHeaderExpandableFieldValueByID(int ID, bool includeTitle);
        /// <summary>
        /// AddQuoteHeaderExpandableFields and AddTemplates take a whole list and return one bool,
        /// so the caller gets a single result for the batch.
        /// </summary>
        bool AddQuoteHeaderExpandableFields(ZALDETIA.CommonLibrary.QuoteHeaderExpandableFieldList oList);
        ZALDETIA.CommonLibrary.clsPriceBookList GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate);
        ZALDETIA.CommonLibrary.clsPriceBook GetPriceBookObject(int ID);
        bool SavePriceBook(ZALDETIA.CommonLibrary.clsPriceBook priceBook);
        ZALDETIA.CommonLibrary.clsTemplate GetTemplateByID(int ID);
        bool SaveTemplate(ZALDETIA.CommonLibrary.clsTemplate template);
        ZALDETIA.CommonLibrary.clsTemplateList GetAllTemplatesForClientID(Guid ClientID);
        string GetTemplateNameByID(int ID);
        ZALDETIA.CommonLibrary.clsTemplate GetTemplateByQuoteID(Guid quoteID);
        bool AddTemplates(ZALDETIA.CommonLibrary.clsTemplateList oList);
        ZALDETIA.CommonLibrary.CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted,bool bIncludeInactive,List<ZALDETIA.CommonLibrary.Quotation.CustomSetupChargeType> listCustomSetupChargeTypes);
        List<int> GetUsersToBrands(Guid UserID);
        List<int> GetClientsToBrands(Guid ClientID);
        /// <summary>
        /// ClientID is nullable here while UserID is not, so a caller can ask for allowed brands
        /// with a user alone.
        /// </summary>
        List<int> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter, Guid UserID, Guid? ClientID, bool ActiveBrandsOnly);
        bool UseCustomerListPriceCodesForUser(Guid UserID, bool Manufacturer);
        bool PromotionsOutOfDate(Guid ClientID, DateTime LastCheckedDate, DateTime CurrentDate);
        ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetClientPreferences(Guid ClientID);
        ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetClientDiscountCodes(Guid ClientID, ZALDETIA.CommonLibrary.DiscountCodesContext eDiscountType);
        string GetClientSecurityXML(Guid ParentClientID, Guid ClientID);
        ZALDETIA.CommonLibrary.WarrantyList GetAllWarranties();
        ZALDETIA.CommonLibrary.WarrantyLengthList GetAllWarrantyLengths();
        ZALDETIA.CommonLibrary.WarrantyLength GetWarrantyLength(int WarrantyLengthID);
        ZALDETIA.CommonLibrary.WarrantyLength GetWarrantyLength(int WarrantyID, DateTime WarrantyDate);
        List<int> GetClientsToWarranties(Guid ClientID);
        ZALDETIA.CommonLibrary.WorkflowGroupList GetAllWorkflowGroups();
        /// <summary>
        /// SaveWorkflowUnavailableDates and GetWorkflowUnavailableDates are keyed by the same
        /// licenseID. GetLicenseIDForClient yields such an ID from a client and application name.
        /// </summary>
        bool SaveWorkflowUnavailableDates(List<System.DateTime> alDates, int licenseID);
        List<System.DateTime> GetWorkflowUnavailableDates(int licenseID);
        int GetLicenseIDForClient(Guid clientID, string applicationName);
        ZALDETIA.CommonLibrary.TouchTime GetTouchTime(int ID);
        ZALDETIA.CommonLibrary.TouchTimeDataList GetAllTouchTimeData(ZALDETIA.CommonLibrary.TouchTimesContext eContext, int licenseID);
        /// <summary>
        /// Each of the three touch-time relationship getters takes two of the three IDs (service,
        /// problem, component) and returns int IDs of the third kind.
        /// </summary>
        List<int> GetTouchTimeServiceRelationships(int problemID, int componentID);
        List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID);
        List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID);
        ZALDETIA.CommonLibrary.TouchTimeRelationshipList GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);
        /// <summary>
        /// CrewSize and RateType are nullable ints, so either can be passed as null, while
        /// licenseID is required.
        /// </summary>
        ZALDETIA.CommonLibrary.TouchTimePricingList GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID);
        List<ZALDETIA.CommonLibrary.LineItemAdditionalCharge> GetLineItemAdditionalChargesByLineItemID(System.Guid gLineItemID);
        List<ZALDETIA.CommonLibrary.LineItemInstallLineModification> GetLineItemInstallLineModification(System.Guid gLineItemID);        
        List<ResourceSchedulingClassLibrary.AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID);
        ZALDETIA.CommonLibrary.ProductTypeList GetProductTypes();
        ZALDETIA.CommonLibrary.CenterpointViewDBList GetAllCenterpointViews(bool includeDefinitionXML);
        ZALDETIA.CommonLibrary.CenterpointViewDB GetCenterpointView(int id);
        ZALDETIA.CommonLibrary.CenterpointView GetDefaultCenterpointView(ZALDETIA.CommonLibrary.CenterpointViewTypes type, int userDefaultView);
        ZALDETIA.CommonLibrary.Quotation.ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfo(ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, Guid quoteID);
        string GetClientDisclaimer(int id);
        bool ValidClientDisclaimerForClient(int id, Guid clientID);
        ZALDETIA.CommonLibrary.NameValue.NameIDList GetDisclaimersForClientLimitedInfo(Guid clientID);
        int GetDefaultDisclaimerForClient(Guid clientID);		
        ZALDETIA.CommonLibrary.FaxNumberForFaxFormList GetClientFaxNumbers(Guid gClientID, Guid gClientShipAddressID, ZALDETIA.CommonLibrary.EmailAddressOptions DefaultFaxNumberOption);
        ZALDETIA.CommonLibrary.HeldItemTypeList GetHeldItemTypes();
        bool SaveHeldItemTypes(ZALDETIA.CommonLibrary.HeldItemTypeList lHeldItems);
        /// <summary>
        /// Both results come back through out parameters: an int timespan and a delivery-method
        /// enum. The implementation must assign both.
        /// </summary>
        void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan, out ZALDETIA.CommonLibrary.HeldItemDeliveryMethods eDeliveryMethod);
        float GetDefaultRetentionPct(Guid gClientID);
        bool DoesClientRequireRetention(Guid gClientID);
        bool IsQuoteVerificationRequiredForClient(Guid gClientID);
        bool DoesOrderTypeRequireRetention(int iOrderTypeID);
        WeltaRia.WebCommon.ClientShipCalenderData GetClientDefaultShipCalendarData(Guid ClientID);	
        ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetUsersToSalesRepIDsAndNames();
        Guid GetSalesRepID(string SalesRepCode);
        string GetPromotionName(int PromotionID);
        ZALDETIA.CommonLibrary.Promotion GetPromotion(int PromotionID);
        ZALDETIA.CommonLibrary.Brands.TransformationPKInfoList GetTransformationPKInfo();
        string GetAttributeSignOffDisclaimer();
        void SaveAttributeSignOffDisclaimer(string signOffDisclaimer);

        ZALDETIA.CommonLibrary.StatusTypes GetClientStatus(Guid ClientID);
        WeltaRia.WebCommon.ClientShipCalenderData GetClientShipCalendarData(Guid ClientID);	
        /// <summary>
        /// GetClientInstallWarrantyInfo returns an int fulfillment type and a warranty-eligibility
        /// bool through out parameters, both assigned before a normal return.
        /// </summary>
        void GetClientInstallWarrantyInfo(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty);
        Dictionary<int, int> GetCentralizedProductFilterRuleVersions(Guid UserID);
        ZALDETIA.CommonLibrary.VersionFilterRuleList GetBrandVersionFilteringRules(Guid ClientID, ZALDETIA.CommonLibrary.VersionType RuleType);

        bool PKBrandHasDLLListFile (Guid ConfiguratorID, int PKVersion, int BrandID);
        int GetPublishVersion(int brandID, int pkVersion);
        Dictionary<int, string> GetProductTreeImageLocation(List<int> brandIDs);
        /// <summary>
        /// numberOfBrands is passed alongside the brand ID list, so the result can cover fewer
        /// brands than the list holds.
        /// </summary>
        Dictionary<int, int> GetBrandByHighestPKVersion(List<int> brandIDs, int numberOfBrands);
        ZALDETIA.CommonLibrary.Preferences.PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly);
        ZALDETIA.CommonLibrary.Preferences.PricingProfile GetPricingProfile(int ProfileID);
        /// <summary>
        /// AddPricingProfile returns an int, while UpdatePricingProfile and DeletePricingProfile
        /// return bool. GetPricingProfile and DeletePricingProfile take that same int ProfileID.
        /// </summary>
        int AddPricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile);
        bool UpdatePricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile);
        bool DeletePricingProfile(int ProfileID);


        /// <summary>
        /// The result is typed only as IEnumerable, so the contract promises enumeration and
        /// nothing about counting or indexing.
        /// </summary>
        IEnumerable<ZALDETIA.CommonLibrary.ProdNodeImageOverlay> GetProductTreeImageOverlay(string queryFilter);

        string GetGlobalSetting(string globalSettingName);
        ZALDETIA.CommonLibrary.ABTesting.ABTestDefinitionCollection GetAllABTests();
        DateTime GetSynchronizationTableLastModified(WeltaRia.WebCommon.LocalSynchronizationTableType tableType);
        /// <summary>
        /// clientId is optional with a default of null. Default values are taken from the type the
        /// call is made through, so calls through IDataAccess that omit it pass null.
        /// </summary>
        ZALDETIA.CommonLibrary.UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null);
        /// <summary>
        /// Unlike GetTwoStepCompaniesForUser, clientId here is required and non-nullable, and
        /// forceDefault is an extra flag passed with it.
        /// </summary>
        Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId);
    }
}
