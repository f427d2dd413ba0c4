/*
 * Adds logging around the Get… calls for PK, payment-term, preset, price-book, product-tree,
 * project, promotion, publish and quote data by forwarding each one to the wrapped
 * m_oRemoteDataAccessSQL instance. Every method opens a LogMethod scope first. The scope is built
 * from that instance's MachineID, UserID and ConnectionString plus a fixed method-name string. The
 * arguments are passed through unchanged, and the inner result or out values are handed back as
 * they come. Because the scope sits in a using statement, it is disposed after the inner call
 * returns or throws. No method here adds checks, caching or conversions of its own.
 * m_oRemoteDataAccessSQL must be set before any of these methods runs, since each one reads it
 * before anything else.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Brands;

using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
	internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
	{
		#region Public Methods


        /// <summary>
        /// Shows the shape every method below repeats. When a return sits inside a using block, the
        /// return value is computed first and Dispose runs afterwards. The LogMethod span therefore
        /// covers the whole inner call, including any exception it throws.
        /// </summary>
        public override PayTerms GetPayTermByCode(string payTermsCode)
        {
			// MachineID, UserID and ConnectionString are read from the wrapped instance on each
			// call rather than stored here, so a change to them on that instance appears in the
			// next logged call. A null or empty payTermsCode is passed on as is, and any handling
			// of it is up to the inner method.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPayTermByCode"))
				return m_oRemoteDataAccessSQL.GetPayTermByCode(payTermsCode);
        }
        /// <summary>
        /// A null ClientID is forwarded as null rather than replaced with a default, so the inner
        /// method alone decides what no client means.
        /// </summary>
        public override PayTermsList GetPayTerms(Guid? ClientID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPayTerms"))
				return m_oRemoteDataAccessSQL.GetPayTerms(ClientID);
        }
        public override PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPayTermsForClientShipAddress"))
				return m_oRemoteDataAccessSQL.GetPayTermsForClientShipAddress(ClientShipAddressID);
        }
        /// <summary>
        /// The FastSerializableDataSet comes back as the same reference the inner method returns.
        /// The wrapper neither inspects nor alters it.
        /// </summary>
        public override FastSerializableDataSet GetPKArchiveInfoForBrand(int BrandID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKArchiveInfoForBrand"))
				return m_oRemoteDataAccessSQL.GetPKArchiveInfoForBrand(BrandID);
        }
        /// <summary>
        /// Both filters, activeOnly and context, go through untouched. Changing which rules are
        /// returned means changing the inner method, not this wrapper.
        /// </summary>
        public override PKConformanceRuleList GetPKConformanceRules(bool activeOnly, AvailableRuleContexts context)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKConformanceRules"))
				return m_oRemoteDataAccessSQL.GetPKConformanceRules(activeOnly, context);
        }
        /// <summary>
        /// BrandsToCheck is handed over as the same list reference. A null or empty list reaches
        /// the inner method as it is, and any changes the inner method makes to it are visible to
        /// the caller.
        /// </summary>
        public override PKBrandDependenciesList GetPKDependencies(int ConfiguratorType, int PKVersion, List<int> BrandsToCheck)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKDependencies"))
				return m_oRemoteDataAccessSQL.GetPKDependencies(ConfiguratorType, PKVersion, BrandsToCheck);
        }
        /// <summary>
        /// Logs under the name "GetPKTest", the same string the name-and-group overload below uses.
        /// </summary>
        public override PKTest GetPKTest(int ID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTest"))
				return m_oRemoteDataAccessSQL.GetPKTest(ID);
        }
        /// <summary>
        /// Shares the "GetPKTest" log name with the ID overload, so a log entry alone does not show
        /// which overload ran. Only the parameter types separate them at the call site.
        /// </summary>
        public override PKTest GetPKTest(string Name, int GroupID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTest"))
				return m_oRemoteDataAccessSQL.GetPKTest(Name, GroupID);
        }
        /// <summary>
        /// Logs as "GetPKTestGroup", as does the name-and-client overload that follows.
        /// </summary>
        public override PKTestGroup GetPKTestGroup(int ID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTestGroup"))
				return m_oRemoteDataAccessSQL.GetPKTestGroup(ID);
        }
        /// <summary>
        /// Same log name as the int overload above. A distinct string would be needed if the two
        /// calls had to be told apart in the log.
        /// </summary>
        public override PKTestGroup GetPKTestGroup(string Name, Guid clientID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTestGroup"))
				return m_oRemoteDataAccessSQL.GetPKTestGroup(Name, clientID);
        }
        public override clsPreferencesList GetPKTestGroupAttributes(int groupID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTestGroupAttributes"))
				return m_oRemoteDataAccessSQL.GetPKTestGroupAttributes(groupID);
        }
        /// <summary>
        /// The byte array is returned as the inner method produced it. A null or empty array passes
        /// straight through to the caller.
        /// </summary>
        public override byte[] GetPKTestGroupAttributesComp(int groupID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTestGroupAttributesComp"))
				return m_oRemoteDataAccessSQL.GetPKTestGroupAttributesComp(groupID);
        }
        public override PKTestTemplate GetPKTestTemplate(int templateID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKTestTemplate"))
				return m_oRemoteDataAccessSQL.GetPKTestTemplate(templateID);
        }
        /// <summary>
        /// Logs as "GetPKType", as does the overload keyed by PKVersion and ConfiguratorID.
        /// </summary>
        public override PKTypes GetPKType(Guid VersionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKType"))
				return m_oRemoteDataAccessSQL.GetPKType(VersionID);
        }
        /// <summary>
        /// Shares the "GetPKType" log name with the VersionID overload. The two are distinguished
        /// only by their parameters.
        /// </summary>
        public override PKTypes GetPKType(int PKVersion, Guid ConfiguratorID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKType"))
				return m_oRemoteDataAccessSQL.GetPKType(PKVersion, ConfiguratorID);
        }
        public override Dictionary<int, Guid> GetPKVendorClientIDs(Guid clientID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVendorClientIDs"))
				return m_oRemoteDataAccessSQL.GetPKVendorClientIDs(clientID);
        }
        public override Dictionary<int, Guid> GetPKVendorClientShipIDs(Guid clientShipID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVendorClientShipIDs"))
				return m_oRemoteDataAccessSQL.GetPKVendorClientShipIDs(clientShipID);
        }
        /// <summary>
        /// Returns another IDataAccess for the given vendor. Calls made later on that object run
        /// outside this LogMethod scope, which ends as soon as this method returns. They are only
        /// logged if that object logs them itself.
        /// </summary>
        public override ZALDETIA.IDataAccess.IDataAccess GetPKVendorDataAccess(PKVendor vendor)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVendorDataAccess"))
				return m_oRemoteDataAccessSQL.GetPKVendorDataAccess(vendor);
        }
        public override string GetPKVersionComment(Guid VersionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVersionComment"))
				return m_oRemoteDataAccessSQL.GetPKVersionComment(VersionID);
        }
        /// <summary>
        /// A Guid result such as Guid.Empty is returned as is. The wrapper does not treat any value
        /// as a failure.
        /// </summary>
        public override Guid GetPKVersionID(int PKVersion, Guid ConfiguratorID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVersionID"))
				return m_oRemoteDataAccessSQL.GetPKVersionID(PKVersion, ConfiguratorID);
        }
        public override int GetPKVersionNumber(Guid VersionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVersionNumber"))
				return m_oRemoteDataAccessSQL.GetPKVersionNumber(VersionID);
        }
        /// <summary>
        /// versionsToCheck and brandSpecific are forwarded in the same order the signature declares
        /// them. The list is passed by reference without a copy.
        /// </summary>
        public override PKBrandDependenciesList GetPKVersionsForPurge(List<int> versionsToCheck, bool brandSpecific)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVersionsForPurge"))
				return m_oRemoteDataAccessSQL.GetPKVersionsForPurge(versionsToCheck, brandSpecific);
        }
        public override string GetPKVersionXML(int ConfiguratorType, int PKVersion)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPKVersionXML"))
				return m_oRemoteDataAccessSQL.GetPKVersionXML(ConfiguratorType, PKVersion);
        }
        public override POLineItemStatusCodeList GetPOHeaderStatusCodes()
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPOHeaderStatusCodes"))
				return m_oRemoteDataAccessSQL.GetPOHeaderStatusCodes();
        }
        public override POLineItemStatusCodeList GetPOLineItemStatusCodes()
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPOLineItemStatusCodes"))
				return m_oRemoteDataAccessSQL.GetPOLineItemStatusCodes();
        }
        public override DataSet GetPostalCodes(string PostalCode)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPostalCodes"))
				return m_oRemoteDataAccessSQL.GetPostalCodes(PostalCode);
        }
        /// <summary>
        /// Each of the seven out arrays is assigned by the inner call before this method ends,
        /// which meets the C# rule that out parameters be set on every normal return. If the inner
        /// call throws, the caller gets none of them, but the using still disposes the LogMethod.
        /// </summary>
        public override void GetPreferencesGlobalChanges(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated)
        {
			// There is no value to return here, so the using body is just this one call. The seven
			// outs line up with the signature in the same order.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPreferencesGlobalChanges"))
                m_oRemoteDataAccessSQL.GetPreferencesGlobalChanges(out Configurators, out PreferencesXML, out GlobalChangesXML, out GlobalSeriesChangesXML, out PreferencesLastUpdated, out GlobalChangesLastUpdated, out GlobalSeriesChangesLastUpdated);
        }
        /// <summary>
        /// Same pattern as GetPreferencesGlobalChanges, with two more out arrays for LCIDs, nine in
        /// all. Each one is filled only by the forwarded call.
        /// </summary>
        public override void GetPreferencesGlobalChangesTranslation(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated, out int[] PreferencesLCIDs, out int[] GlobalChangesLCIDs)
        {
			// The out arguments must stay in exactly this order. Swapping two of the same type
			// would still compile, but the caller would receive the wrong arrays.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPreferencesGlobalChangesTranslation"))
				m_oRemoteDataAccessSQL.GetPreferencesGlobalChangesTranslation(out Configurators, out PreferencesXML, out GlobalChangesXML, out GlobalSeriesChangesXML, out PreferencesLastUpdated, out GlobalChangesLastUpdated, out GlobalSeriesChangesLastUpdated, out PreferencesLCIDs, out GlobalChangesLCIDs);
        }
        public override bool GetPrepayStatus(Guid ClientID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPrepayStatus"))
				return m_oRemoteDataAccessSQL.GetPrepayStatus(ClientID);
        }
        public override PresetDiscountEffectiveDateList GetPresetDiscountEffectiveDates(Guid presetDiscountID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPresetDiscountEffectiveDates"))
				return m_oRemoteDataAccessSQL.GetPresetDiscountEffectiveDates(presetDiscountID);
        }
        public override string GetPresetName(Guid PresetID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPresetName"))
				return m_oRemoteDataAccessSQL.GetPresetName(PresetID);
        }
        /// <summary>
        /// The float comes straight from the inner method. No rounding or scaling is applied here.
        /// </summary>
        public override float GetPresetPercent(Guid PresetID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPresetPercent"))
				return m_oRemoteDataAccessSQL.GetPresetPercent(PresetID);
        }
        public override clsPriceBook GetPriceBookObject(int ID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPriceBookObject"))
				return m_oRemoteDataAccessSQL.GetPriceBookObject(ID);
        }
        /// <summary>
        /// ShowAll, ClientID and effectiveDate are forwarded as given. No date adjustment or
        /// defaulting happens in the wrapper.
        /// </summary>
        public override clsPriceBookList GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPriceBooks"))
				return m_oRemoteDataAccessSQL.GetPriceBooks(ShowAll, ClientID, effectiveDate);
        }
        public override PricingProfile GetPricingProfile(int ProfileID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPricingProfile"))
				return m_oRemoteDataAccessSQL.GetPricingProfile(ProfileID);
        }
        public override Dictionary<int, string> GetProductTreeImageLocation(List<int> brandIDs)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProductTreeImageLocation"))
				return m_oRemoteDataAccessSQL.GetProductTreeImageLocation(brandIDs);
        }
        /// <summary>
        /// The sequence is returned inside the using, so the scope is disposed as soon as the
        /// method returns. If the inner method yields a deferred sequence, its enumeration later
        /// runs outside the logged span.
        /// </summary>
        public override IEnumerable<ProdNodeImageOverlay> GetProductTreeImageOverlay(string queryFilter)
        {
			// queryFilter is passed through as the raw string. Any parsing or validation of it
			// happens in the inner method.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProductTreeImageOverlay"))
				return m_oRemoteDataAccessSQL.GetProductTreeImageOverlay(queryFilter);
        }
        public override ProductTreeOverlayImageToFilePathEntityList GetProductTreeOverlayImageFilePaths() 
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProductTreeOverlayImageFilePaths"))
				return m_oRemoteDataAccessSQL.GetProductTreeOverlayImageFilePaths();
        }
        public override ProductTreeOverlayImageRuleEntityList GetProductTreeOverlayImageRules() 
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProductTreeOverlayImageRules"))
				return m_oRemoteDataAccessSQL.GetProductTreeOverlayImageRules();
        }
        public override ProductTypeList GetProductTypes()
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProductTypes"))
				return m_oRemoteDataAccessSQL.GetProductTypes();
        }
        /// <summary>
        /// metaData is the same list object the caller supplied. The wrapper does not read it, so
        /// its shape only matters to the inner method.
        /// </summary>
        public override ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfo(DisplayFieldMetaDataList metaData, Guid quoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProjectGridDisplayQuoteInfo"))
				return m_oRemoteDataAccessSQL.GetProjectGridDisplayQuoteInfo(metaData, quoteID);
        }
        /// <summary>
        /// All three arguments, including the UseOpportunityIDForProjects switch, go through
        /// unchanged. How the switch chooses between projectName and opportunityID is up to the
        /// inner method.
        /// </summary>
        public override int GetProjectID(string projectName, string opportunityID, bool UseOpportunityIDForProjects)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProjectID"))
				return m_oRemoteDataAccessSQL.GetProjectID(projectName, opportunityID, UseOpportunityIDForProjects);
        }
        /// <summary>
        /// The bool result and both out values come from one inner call. Whatever relation the
        /// inner method keeps between them, such as which outs are meaningful when false is
        /// returned, reaches the caller intact.
        /// </summary>
        public override bool GetProjectLastServerUpdateAndHashcode(int projectID, out DateTime lastUpdated, out int hashCode)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProjectLastServerUpdateAndHashcode"))
				return m_oRemoteDataAccessSQL.GetProjectLastServerUpdateAndHashcode(projectID, out lastUpdated, out hashCode);
        }
        /// <summary>
        /// The userID argument is forwarded as given. The scope's UserID is read separately from
        /// the wrapped instance, so the value logged and the value used for the lock can differ.
        /// stealLock and the prevLock out come straight from the inner call.
        /// </summary>
        public override LockReason GetProjectLock(int projectID, Guid userID, bool stealLock, out LockReason prevLock)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProjectLock"))
				return m_oRemoteDataAccessSQL.GetProjectLock(projectID, userID, stealLock, out prevLock);
        }
        public override string GetProjectName(int projectID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetProjectName"))
				return m_oRemoteDataAccessSQL.GetProjectName(projectID);
        }
        /// <summary>
        /// The Promotion object is returned by reference. A null from the inner method reaches the
        /// caller unchanged.
        /// </summary>
        public override Promotion GetPromotion(int PromotionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotion"))
				return m_oRemoteDataAccessSQL.GetPromotion(PromotionID);
        }
        public override ClientDataLimitedList GetPromotionClientList(int PromotionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotionClientList"))
				return m_oRemoteDataAccessSQL.GetPromotionClientList(PromotionID);
        }
        public override PromotionClientList GetPromotionClients(int PromotionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotionClients"))
				return m_oRemoteDataAccessSQL.GetPromotionClients(PromotionID);
        }
        public override PromotionClientDiscountOverrideList GetPromotionDiscountOverrides(int PromotionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotionDiscountOverrides"))
				return m_oRemoteDataAccessSQL.GetPromotionDiscountOverrides(PromotionID);
        }
        public override PromotionDiscountList GetPromotionDiscounts(int PromotionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotionDiscounts"))
				return m_oRemoteDataAccessSQL.GetPromotionDiscounts(PromotionID);
        }
        public override string GetPromotionName(int PromotionID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotionName"))
				return m_oRemoteDataAccessSQL.GetPromotionName(PromotionID);
        }
        /// <summary>
        /// The three out values and the bool result are set by the inner method alone. If it
        /// throws, the caller receives no outs and the scope is still disposed.
        /// </summary>
        public override bool GetPublishInfoForBrandAndVersion(int brandID, int versionNumber, out DateTime downloadedDate, out DateTime publishDate, out int pkVersion)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPublishInfoForBrandAndVersion"))
				return m_oRemoteDataAccessSQL.GetPublishInfoForBrandAndVersion(brandID, versionNumber, out downloadedDate, out publishDate, out pkVersion);
        }
        public override int GetPublishVersion(int brandID, int pkVersion)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPublishVersion"))
				return m_oRemoteDataAccessSQL.GetPublishVersion(brandID, pkVersion);
        }
        /// <summary>
        /// The List&lt;int&gt; is the inner method's own instance. The wrapper neither copies nor
        /// sorts it.
        /// </summary>
        public override List<int> GetPublishVersionsForBrand(int brandID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPublishVersionsForBrand"))
				return m_oRemoteDataAccessSQL.GetPublishVersionsForBrand(brandID);
        }
        public override QBMSAccountList GetQBMSAccounts()
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQBMSAccounts"))
				return m_oRemoteDataAccessSQL.GetQBMSAccounts();
        }
        /// <summary>
        /// The string result is returned as the inner method gives it, and nothing about it is
        /// added to the LogMethod arguments here.
        /// </summary>
        public override string GetQBMSConnectionTicketForClient(Guid gClientID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQBMSConnectionTicketForClient"))
				return m_oRemoteDataAccessSQL.GetQBMSConnectionTicketForClient(gClientID);
        }
        /// <summary>
        /// A DateTime is a value type, so a default value from the inner method comes back as
        /// DateTime.MinValue rather than null. Callers must check for that value themselves.
        /// </summary>
        public override DateTime GetQuoteArchiveDate(Guid quoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteArchiveDate"))
				return m_oRemoteDataAccessSQL.GetQuoteArchiveDate(quoteID);
        }
        public override DateTime GetQuoteBookDate(Guid QuoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteBookDate"))
				return m_oRemoteDataAccessSQL.GetQuoteBookDate(QuoteID);
        }
        public override QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteChildren"))
				return m_oRemoteDataAccessSQL.GetQuoteChildren(QuoteID);
        }
        public override ClientsStruct GetQuoteClientInfo(Guid gQuoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteClientInfo"))
				return m_oRemoteDataAccessSQL.GetQuoteClientInfo(gQuoteID);
        }
        public override CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteCustomerPriceItems"))
				return m_oRemoteDataAccessSQL.GetQuoteCustomerPriceItems(clientID, quoteID);
        }
        /// <summary>
        /// The int comes back as is. No mapping to a bool or enum is done in this wrapper.
        /// </summary>
        public override int GetQuoteDirtyBit(Guid QuoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteDirtyBit"))
				return m_oRemoteDataAccessSQL.GetQuoteDirtyBit(QuoteID);
        }
        public override string GetQuoteDisclaimer(Guid QuoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteDisclaimer"))
				return m_oRemoteDataAccessSQL.GetQuoteDisclaimer(QuoteID);
        }
        /// <summary>
        /// This takes no arguments, so the only context available to the log is the three identity
        /// values read from the wrapped instance.
        /// </summary>
        public override int GetQuoteErrorCount()
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteErrorCount"))
				return m_oRemoteDataAccessSQL.GetQuoteErrorCount();
        }
        public override string GetQuoteErrorMessage(Guid QuoteID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteErrorMessage"))
				return m_oRemoteDataAccessSQL.GetQuoteErrorMessage(QuoteID);
        }
        public override QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteHeaderExpandableFields"))
				return m_oRemoteDataAccessSQL.GetQuoteHeaderExpandableFields(InternalUser, EditMode);
        }
        /// <summary>
        /// Both ID and includeTitle are forwarded in order. includeTitle only affects the inner
        /// method's output, not the logging.
        /// </summary>
        public override string GetQuoteHeaderExpandableFieldValueByID(int ID, bool includeTitle)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteHeaderExpandableFieldValueByID"))
				return m_oRemoteDataAccessSQL.GetQuoteHeaderExpandableFieldValueByID(ID, includeTitle);
        }
        /// <summary>
        /// Logs as "GetQuoteID", the same string the QuoteNumber overload uses.
        /// </summary>
        public override Guid GetQuoteID(Guid LineItemID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteID"))
				return m_oRemoteDataAccessSQL.GetQuoteID(LineItemID);
        }
        /// <summary>
        /// Shares the "GetQuoteID" log name with the LineItemID overload. Only the argument types
        /// tell the two apart.
        /// </summary>
        public override Guid GetQuoteID(string QuoteNumber)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteID"))
				return m_oRemoteDataAccessSQL.GetQuoteID(QuoteNumber);
        }
        /// <summary>
        /// IntegrationID is forwarded as the raw string. A Guid.Empty result passes through without
        /// being turned into an exception.
        /// </summary>
        public override Guid GetQuoteIDByIntegrationID(string IntegrationID)
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteIDByIntegrationID"))
				return m_oRemoteDataAccessSQL.GetQuoteIDByIntegrationID(IntegrationID);
        }
        /// <summary>
        /// This is the last forwarding method in this part of the class and follows the same
        /// scope-then-delegate order as the rest.
        /// </summary>
        public override QuoteInfoList GetQuoteIDs()
        {
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteIDs"))
				return m_oRemoteDataAccessSQL.GetQuoteIDs();
        }

		#endregion Public Methods
    }
}
