/*
 * Wraps another remote data access object and forwards each quote, client, configurator, discount,
 * log and audit lookup to it unchanged, inside a LogMethod scope. Every method builds that scope
 * from the wrapped object's MachineID, UserID and ConnectionString plus a fixed method-name
 * string. It then calls the same-named method on m_oRemoteDataAccessSQL with the same arguments in
 * the same order. Because the scope sits in a using block, it is disposed after the inner call
 * returns or throws, so exceptions reach the caller unchanged while the scope still closes. No
 * argument or result is inspected, filtered or altered on the way through.
 */
using System;
using System.Collections.Generic;
using System.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using ZALDETIA.IntegrationLog;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// The ref table is handed straight through, so if the inner call assigns a new DataTable
        /// to HistoricalInfo, the caller's variable ends up pointing at it; the scope is closed
        /// only after that assignment.
        /// </summary>
        public override void FillHistoricalServiceTable(Guid QuoteID, ref DataTable HistoricalInfo)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FillHistoricalServiceTable")) { m_oRemoteDataAccessSQL.FillHistoricalServiceTable(QuoteID, ref HistoricalInfo); } }
        /// <summary>
        /// The byte array comes from the inner call and is returned as is; the return expression is
        /// evaluated before Dispose runs, so the LogMethod scope spans the whole read.
        /// </summary>
        public override byte[] FillQuoteAttachmentData(Guid AttachmentId, Guid QuoteId, string attachmentHashCode)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FillQuoteAttachmentData")) { return m_oRemoteDataAccessSQL.FillQuoteAttachmentData(AttachmentId, QuoteId, attachmentHashCode); } }
        /// <summary>
        /// The Guid from the inner call is returned untouched; this layer adds no check on
        /// DesignName, so null or empty names reach the wrapped object as given.
        /// </summary>
        public override Guid FindQuoteByDesignName(string DesignName, bool SetReadOnly)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FindQuoteByDesignName")) { return m_oRemoteDataAccessSQL.FindQuoteByDesignName(DesignName, SetReadOnly); } }
        /// <summary>
        /// Both out parameters are forwarded as out arguments, so C# requires the inner call to
        /// assign them; they already hold their values when the scope is disposed and the Boolean
        /// is returned.
        /// </summary>
        public override Boolean FindQuoteForWarrantyInfo(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FindQuoteForWarrantyInfo")) { return m_oRemoteDataAccessSQL.FindQuoteForWarrantyInfo(poNumber, out quoteID, out originalWarrantyInfoOrderNumber); } }
        /// <summary>
        /// oQuote is not checked for null here; the inner call decides what a null quote means.
        /// </summary>
        public override Workflow FindWorkflow(QuoteWFInfo oQuote)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FindWorkflow")) { return m_oRemoteDataAccessSQL.FindWorkflow(oQuote); } }
        /// <summary>
        /// A void pass-through: the scope covers the unlock, and if the inner call throws, Dispose
        /// runs before the exception leaves this method.
        /// </summary>
        public override void ForceUnlockQuote(Guid quoteID, bool evenRemoveServerLocks)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ForceUnlockQuote")) { m_oRemoteDataAccessSQL.ForceUnlockQuote(quoteID, evenRemoveServerLocks); } }
        /// <summary>
        /// The same List&lt;Guid&gt; instance is passed on, not a copy made at this layer; an empty
        /// or null list goes to the inner call as it is.
        /// </summary>
        public override void GenerateClientsToBrandRecords(List<Guid> clientList)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GenerateClientsToBrandRecords")) { m_oRemoteDataAccessSQL.GenerateClientsToBrandRecords(clientList); } }
        /// <summary>
        /// Parameterless lookups like this one differ from their neighbours only in the name string
        /// given to the scope and the inner method called.
        /// </summary>
        public override List<AccessoryManagementInformation> GetAccessoryManagement()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAccessoryManagement")) { return m_oRemoteDataAccessSQL.GetAccessoryManagement(); } }
        /// <summary>
        /// OnlyUsingClientDB is a plain flag forwarded unchanged; this layer does not choose which
        /// database is read.
        /// </summary>
        public override PKVendorList GetActivePKVendors(bool OnlyUsingClientDB)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetActivePKVendors")) { return m_oRemoteDataAccessSQL.GetActivePKVendors(OnlyUsingClientDB); } }
        public override ABTestDefinitionCollection GetAllABTests()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllABTests")) { return m_oRemoteDataAccessSQL.GetAllABTests(); } }
        /// <summary>
        /// ActiveBrandsOnly passes straight through; any filtering by active state happens in the
        /// wrapped object.
        /// </summary>
        public override CPBrandList GetAllBrands(bool ActiveBrandsOnly)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllBrands")) { return m_oRemoteDataAccessSQL.GetAllBrands(ActiveBrandsOnly); } }
        /// <summary>
        /// includeDefinitionXML is forwarded as given, so how much comes back is decided by the
        /// inner call, not by this wrapper.
        /// </summary>
        public override CenterpointViewDBList GetAllCenterpointViews(bool includeDefinitionXML)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllCenterpointViews")) { return m_oRemoteDataAccessSQL.GetAllCenterpointViews(includeDefinitionXML); } }
        public override ClientGroupingHierarchyList GetAllClientGroupingHierarchies()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientGroupingHierarchies")) { return m_oRemoteDataAccessSQL.GetAllClientGroupingHierarchies(); } }
        /// <summary>
        /// Both GetAllClientGroupings overloads pass the same name string to LogMethod, so the
        /// scope receives nothing that tells the two overloads apart.
        /// </summary>
        public override ClientGroupingForAdminList GetAllClientGroupings()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientGroupings")) { return m_oRemoteDataAccessSQL.GetAllClientGroupings(); } }
        /// <summary>
        /// The four arguments keep their order; swapping the three bool flags would still compile,
        /// so their positions must match the inner method's declaration.
        /// </summary>
        public override ClientGroupingForAdminList GetAllClientGroupings(bool forVendorExport, bool loadChildGroupIDs, bool loadClientIDs, int hierarchyID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientGroupings")) { return m_oRemoteDataAccessSQL.GetAllClientGroupings(forVendorExport, loadChildGroupIDs, loadClientIDs, hierarchyID); } }
        /// <summary>
        /// RestrictByParentClient is a Guid and can't be null; both search strings pass through
        /// unchanged, null or empty included.
        /// </summary>
        public override ClientSearchInformationList GetAllClientIDsNamesIIDs(string IntegrationIDSearchString, string NameSearchString, bool OnlyParentClients, Guid RestrictByParentClient)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientIDsNamesIIDs")) { return m_oRemoteDataAccessSQL.GetAllClientIDsNamesIIDs(IntegrationIDSearchString, NameSearchString, OnlyParentClients, RestrictByParentClient); } }
        public override List<Guid> GetAllClientInstallersClientIDs()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientInstallersClientIDs")) { return m_oRemoteDataAccessSQL.GetAllClientInstallersClientIDs(); } }
        /// <summary>
        /// First of nine GetAllClients overloads; each hands "GetAllClients" to the scope and
        /// forwards to the inner overload with the matching parameter list.
        /// </summary>
        public override DataSet GetAllClients(Boolean IsManufacturer)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer); } }
        public override DataSet GetAllClients(Boolean IsManufacturer, ClientFilter filer)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, filer); } }
        /// <summary>
        /// The third parameter's type picks the overload: a Guid lands here, a bool in the
        /// CheckForSubAccounts version and a SqlSearchList in the searchFields version, each with
        /// its own counterpart on the wrapped object.
        /// </summary>
        public override DataSet GetAllClients(Boolean IsManufacturer, ClientFilter filter, Guid ParentClientID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, filter, ParentClientID); } }
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, bool CheckForSubAccounts)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, Filter, CheckForSubAccounts); } }
        public override DataSet GetAllClients(Boolean IsManufacturer, ClientFilter filer, SqlSearchList searchFields)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, filer, searchFields); } }
        /// <summary>
        /// ParentClientID and ExcludeParent pass through untouched; no combination of them is
        /// checked at this layer.
        /// </summary>
        public override DataSet GetAllClients(Boolean IsManufacturer, ClientFilter filter, Guid ParentClientID, Boolean ExcludeParent)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, filter, ParentClientID, ExcludeParent); } }
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, Filter, searchFields, CheckForSubAccounts); } }
        /// <summary>
        /// This overload and the one taking CheckForSubAccounts and SearchShipAddresses both start
        /// with IsManufacturer, a filter and search fields; the Guid in fourth place is what sends
        /// a call here.
        /// </summary>
        public override DataSet GetAllClients(Boolean IsManufacturer, ClientFilter filter, SqlSearchList searchFields, Guid ParentClientID, Boolean ExcludeParent)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, filter, searchFields, ParentClientID, ExcludeParent); } }
        /// <summary>
        /// The two trailing bools are positional, so a caller that swaps CheckForSubAccounts and
        /// SearchShipAddresses gets no compile error; this wrapper passes them on in the order
        /// received.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClients")) { return m_oRemoteDataAccessSQL.GetAllClients(IsManufacturer, Filter, searchFields, CheckForSubAccounts, SearchShipAddresses); } }
        /// <summary>
        /// bManufacturer is forwarded as given; the two GetAllClientsForUser overloads share one
        /// scope name, while GetAllClientsForUser2 reports its own.
        /// </summary>
        public override NameGUIDList GetAllClientsForUser(Guid userID, Boolean bManufacturer)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientsForUser")) { return m_oRemoteDataAccessSQL.GetAllClientsForUser(userID, bManufacturer);  } }
        /// <summary>
        /// iSortBy is an int passed on unchecked; the meaning of each value, and what happens for
        /// one out of range, rests with the wrapped implementation.
        /// </summary>
        public override NameGUIDList GetAllClientsForUser(Guid userID, Boolean bManufacturer, int iSortBy)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientsForUser")) { return m_oRemoteDataAccessSQL.GetAllClientsForUser(userID, bManufacturer, iSortBy); } }
        public override NameGUIDList GetAllClientsForUser2(Guid userID, Boolean bManufacturer)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientsForUser2")) { return m_oRemoteDataAccessSQL.GetAllClientsForUser2(userID, bManufacturer); } }
        /// <summary>
        /// groupID passes through as received; a Guid.Empty argument is not rejected here.
        /// </summary>
        public override ClientGroupingVersionList GetAllClientVersions(Guid groupID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllClientVersions")) { return m_oRemoteDataAccessSQL.GetAllClientVersions(groupID); } }
        public override ConfiguratorStructList GetAllConfigurators()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllConfigurators")) { return m_oRemoteDataAccessSQL.GetAllConfigurators(); } }
        /// <summary>
        /// A null LCID reaches the inner call as null; a bare int argument binds here rather than
        /// to the bool overload, since int converts implicitly to Nullable&lt;int&gt; but not to
        /// bool.
        /// </summary>
        public override ConfiguratorStructList GetAllConfigurators(Nullable<int> LCID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllConfigurators")) { return m_oRemoteDataAccessSQL.GetAllConfigurators(LCID); } }
        /// <summary>
        /// A call with true or false binds here; the IncludeTestPK flag reaches the inner call
        /// unchanged.
        /// </summary>
        public override ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllConfigurators")) { return m_oRemoteDataAccessSQL.GetAllConfigurators(IncludeTestPK); } }
        /// <summary>
        /// Combines both switches; all four GetAllConfigurators overloads report the same name to
        /// LogMethod.
        /// </summary>
        public override ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK, Nullable<int> LCID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllConfigurators")) { return m_oRemoteDataAccessSQL.GetAllConfigurators(IncludeTestPK, LCID); } }
        public override ActiveReportList GetAllConformanceTestActiveReports()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllConformanceTestActiveReports")) { return m_oRemoteDataAccessSQL.GetAllConformanceTestActiveReports(); } }
        /// <summary>
        /// With and without IncludeNew, both overloads forward to the matching inner overload and
        /// return its DataTable reference, with no copy made here.
        /// </summary>
        public override DataTable GetAllCreditMemoType()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllCreditMemoType")) { return m_oRemoteDataAccessSQL.GetAllCreditMemoType(); } }
        /// <summary>
        /// IncludeNew is forwarded as given; this wrapper does not add or remove rows.
        /// </summary>
        public override DataTable GetAllCreditMemoType(bool IncludeNew)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllCreditMemoType")) { return m_oRemoteDataAccessSQL.GetAllCreditMemoType(IncludeNew); } }
        public override CustomerPriceItemList GetAllCustomerPriceItems()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllCustomerPriceItems")) { return m_oRemoteDataAccessSQL.GetAllCustomerPriceItems(); } }
        /// <summary>
        /// The list comes back from the inner call as the same object; nothing is appended or
        /// sorted at this layer.
        /// </summary>
        public override DealerVendorDefinitionList GetAllDealerVendors()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllDealerVendors")) { return m_oRemoteDataAccessSQL.GetAllDealerVendors(); } }
        public override DiscountCodeList GetAllDiscountCodes()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllDiscountCodes")) { return m_oRemoteDataAccessSQL.GetAllDiscountCodes(); } }
        /// <summary>
        /// Returns the inner DataSet reference itself; no copy is made at this layer.
        /// </summary>
        public override DataSet GetAllDiscountPresets()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllDiscountPresets")) { return m_oRemoteDataAccessSQL.GetAllDiscountPresets(); } }
        public override DiscountsList GetAllDiscounts()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllDiscounts")) { return m_oRemoteDataAccessSQL.GetAllDiscounts(); } }
        /// <summary>
        /// Another parameterless pass-through; only the scope name and the inner method change.
        /// </summary>
        public override ExcludedDatesList GetAllExcludedDates()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllExcludedDates")) { return m_oRemoteDataAccessSQL.GetAllExcludedDates(); } }
        public override GroupList GetAllGroups()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllGroups")) { return m_oRemoteDataAccessSQL.GetAllGroups(); } }
        public override InstallerList GetAllInstallers()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllInstallers")) { return m_oRemoteDataAccessSQL.GetAllInstallers(); } }
        /// <summary>
        /// The parameterless overload and the search overload below both report
        /// "GetAllIntegrationLogEntries" to the scope.
        /// </summary>
        public override IntegrationLogList GetAllIntegrationLogEntries()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllIntegrationLogEntries")) { return m_oRemoteDataAccessSQL.GetAllIntegrationLogEntries(); } }
        /// <summary>
        /// A null search still binds here, as the only one-argument overload, and goes to the inner
        /// call unchecked.
        /// </summary>
        public override IntegrationLogList GetAllIntegrationLogEntries(IntegrationLogSearch search)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllIntegrationLogEntries")) { return m_oRemoteDataAccessSQL.GetAllIntegrationLogEntries(search); } }
        /// <summary>
        /// sAssociatedSecurity is forwarded unchanged; no check is made here on the security
        /// string.
        /// </summary>
        public override LimitedActionsList GetAllLimitedActionInformation(string sAssociatedSecurity)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllLimitedActionInformation")) { return m_oRemoteDataAccessSQL.GetAllLimitedActionInformation(sAssociatedSecurity); } }
        /// <summary>
        /// QuoteID is not checked against Guid.Empty before forwarding; the inner call decides what
        /// an unknown quote yields.
        /// </summary>
        public override List<Guid> GetAllLineItemMasterIDs(Guid QuoteID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllLineItemMasterIDs")) { return m_oRemoteDataAccessSQL.GetAllLineItemMasterIDs(QuoteID); } }
        public override LineItemMasterList GetAllLineItemMasters(Guid QuoteID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllLineItemMasters")) { return m_oRemoteDataAccessSQL.GetAllLineItemMasters(QuoteID); } }
        /// <summary>
        /// loadingOptions is handed on as received; which parts of each line get loaded is decided
        /// by the inner call.
        /// </summary>
        public override LineItemMasterList GetAllLineItemMasters(Guid quoteID, LineLoadingOptions loadingOptions)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllLineItemMasters")) { return m_oRemoteDataAccessSQL.GetAllLineItemMasters(quoteID, loadingOptions); } }
        /// <summary>
        /// quoteID is forwarded as received; the returned list is the inner call's own object.
        /// </summary>
        public override QuoteWarrantyLineItemInfoList GetAllLinesForWarrantyInfo(Guid quoteID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllLinesForWarrantyInfo")) { return m_oRemoteDataAccessSQL.GetAllLinesForWarrantyInfo(quoteID); } }
        public override clsMessageOfTheDayList GetAllMessageOfTheDay()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllMessageOfTheDay")) { return m_oRemoteDataAccessSQL.GetAllMessageOfTheDay(); } }
        /// <summary>
        /// LimitByUser is forwarded as given; the scope is built from the wrapped object's UserID
        /// in the same way as for every other method here.
        /// </summary>
        public override DataSet GetAllMessages(Boolean LimitByUser)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllMessages")) { return m_oRemoteDataAccessSQL.GetAllMessages(LimitByUser); } }

#pragma warning disable 618
        public override Dictionary<int, string> GetAllMPShippingCompletionReports()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllMPShippingCompletionReports")) { return m_oRemoteDataAccessSQL.GetAllMPShippingCompletionReports(); } }
#pragma warning restore 618

        /// <summary>
        /// The whole ID list goes to the inner call in one step; this layer makes no per-ID calls
        /// and opens no per-ID scopes.
        /// </summary>
        public override LineItemMasterReorderLineList GetAllOtherReorderLinesForLineItemMaster(List<Guid> lineItemMasterIDs)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllOtherReorderLinesForLineItemMaster")) { return m_oRemoteDataAccessSQL.GetAllOtherReorderLinesForLineItemMaster(lineItemMasterIDs); } }
        public override ActiveReportList GetAllPKTestActiveReports()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPKTestActiveReports")) { return m_oRemoteDataAccessSQL.GetAllPKTestActiveReports(); } }
        /// <summary>
        /// marketSegID is a string and busSegID an int, both forwarded without range or null
        /// checks.
        /// </summary>
        public override PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPKTestGroups")) { return m_oRemoteDataAccessSQL.GetAllPKTestGroups(clientID, busSegID, marketSegID); } }
        /// <summary>
        /// Adds userID to the previous overload's arguments; both overloads share one scope name.
        /// </summary>
        public override PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPKTestGroups")) { return m_oRemoteDataAccessSQL.GetAllPKTestGroups(clientID, busSegID, marketSegID, userID); } }
        /// <summary>
        /// ID is an int forwarded unchecked; zero or negative values go to the inner call as given.
        /// </summary>
        public override PKTestList GetAllPKTests(int ID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPKTests")) { return m_oRemoteDataAccessSQL.GetAllPKTests(ID); } }
        /// <summary>
        /// includePriceMods is forwarded as given; how much detail is loaded is left to the wrapped
        /// object.
        /// </summary>
        public override PKTestList GetAllPKTestsLimitedInfo(int PKTestGroupID, Boolean includePriceMods)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPKTestsLimitedInfo")) { return m_oRemoteDataAccessSQL.GetAllPKTestsLimitedInfo(PKTestGroupID, includePriceMods); } }
        /// <summary>
        /// The enum value is forwarded as is, including values outside the declared members, since
        /// C# enums accept any value of their underlying type.
        /// </summary>
        public override PKTestTemplateList GetAllPKTestTemplates(PKAutomationTemplateTypeEnum type, bool limitedInfo)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPKTestTemplates")) { return m_oRemoteDataAccessSQL.GetAllPKTestTemplates(type, limitedInfo); } }
        public override PromotionList GetAllPromotions()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllPromotions")) { return m_oRemoteDataAccessSQL.GetAllPromotions(); } }
        /// <summary>
        /// The list goes through as the same instance; an empty list is forwarded rather than
        /// short-circuited here.
        /// </summary>
        public override DataTable GetAllQuote(List<Guid> QuoteID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllQuote")) { return m_oRemoteDataAccessSQL.GetAllQuote(QuoteID); } }
        /// <summary>
        /// ClientID is not checked against Guid.Empty before forwarding.
        /// </summary>
        public override NameGUIDList GetAllQuotesForClient(Guid ClientID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllQuotesForClient")) { return m_oRemoteDataAccessSQL.GetAllQuotesForClient(ClientID); } }
        public override QuoteWFInfoList GetAllQuoteWFInfos()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllQuoteWFInfos")) { return m_oRemoteDataAccessSQL.GetAllQuoteWFInfos(); } }
        /// <summary>
        /// ParentID is forwarded unchanged; detail entries are fetched from the inner object in a
        /// single call.
        /// </summary>
        public override ServerProcessingAuditDetailList GetAllServerProcessingAuditDetailEntries(Guid ParentID)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllServerProcessingAuditDetailEntries")) { return m_oRemoteDataAccessSQL.GetAllServerProcessingAuditDetailEntries(ParentID); } }
        /// <summary>
        /// The parameterless and search-based overloads both hand
        /// "GetAllServerProcessingAuditEntries" to the scope.
        /// </summary>
        public override ServerProcessingAuditList GetAllServerProcessingAuditEntries()
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllServerProcessingAuditEntries")) { return m_oRemoteDataAccessSQL.GetAllServerProcessingAuditEntries(); } }
        /// <summary>
        /// A null search binds here, as the only one-argument overload, and goes to the inner call
        /// unchecked.
        /// </summary>
        public override ServerProcessingAuditList GetAllServerProcessingAuditEntries(ServerProcessingAuditSearch search)
        { using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetAllServerProcessingAuditEntries")) { return m_oRemoteDataAccessSQL.GetAllServerProcessingAuditEntries(search); } }
    }
}
