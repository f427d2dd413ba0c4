/*
 * Implements the Save overrides of the ARemoteDataAccessSQL base by passing each call, with its
 * arguments unchanged, to the inner instance held in m_oRemoteDataAccessSQL. Each override first
 * builds a LogMethod from that instance's MachineID, UserID and ConnectionString plus a literal
 * copy of its own method name. It then makes the inner call inside a using block, so the LogMethod
 * is disposed once the call returns or throws. Return values come straight back from the inner
 * call, and no exception is caught here. The methods read no state other than the inner instance's
 * properties, and the overrides do not depend on one another.
 */
using System;
using System.Data;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;
using ZALDETIA.UpdatePKBusinessLogic;
using ResourceSchedulingClassLibrary;

namespace ZALDETIA.RemoteDataAccessSQL
{
	internal partial class RemoteDataAccessSQLLogging : IDataAccess.ARemoteDataAccessSQL
	{
        /// <summary>
        /// DiscountID, PresetID and NewDiscountID are all Guids, so the compiler would accept them
        /// in any order. The forwarding call must keep the order shown, or the inner save would
        /// silently receive the wrong keys.
        /// </summary>
        public override void SaveClientDiscount(Guid ClientID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID)
        {
            // MachineID, UserID and ConnectionString are read from the inner instance on every
            // call, before LogMethod is constructed, so a change to them between calls shows up in
            // the next LogMethod. If the constructor throws, the inner save never runs, because
            // the using body is only entered after construction succeeds.
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientDiscount")){
                // The using block disposes log after this call finishes, whether it returns or
                // throws. There is no catch, so an exception from the inner save reaches the
                // caller unchanged.
                m_oRemoteDataAccessSQL.SaveClientDiscount(ClientID, DiscountID, PresetID, Discount, NewDiscountID);
            }
        }

        /// <summary>
        /// The list and the context enum are forwarded by reference and value respectively, with
        /// nothing checked or filtered in between.
        /// </summary>
        public override void SaveClientDiscountCodes(Guid ClientID, DiscountCodeList lCodes, DiscountCodesContext eDiscountType)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientDiscountCodes")){
                m_oRemoteDataAccessSQL.SaveClientDiscountCodes(ClientID, lCodes, eDiscountType);
            }
        }

        /// <summary>
        /// In the bool-returning overrides, the return inside the using block runs in a fixed
        /// order: it evaluates the inner result, disposes log, and then hands back that same value.
        /// The wrapper never alters the result or supplies a default.
        /// </summary>
        public override bool SaveClientDiscountEffectiveDates(Guid clientID, Guid discountID, ClientDiscountEffectiveDateList oClientDiscountEffectiveDates)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientDiscountEffectiveDates")){
                return m_oRemoteDataAccessSQL.SaveClientDiscountEffectiveDates(clientID, discountID, oClientDiscountEffectiveDates);
            }
        }

        /// <summary>
        /// The change log and the acting-party value go through in declared order, and the inner
        /// bool is returned as is.
        /// </summary>
        public override bool SaveClientGroupingChangeLog(ClientGroupingChangeLog oChangeLog, ChangeActionBy oChangeActionBy)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientGroupingChangeLog")){
                return m_oRemoteDataAccessSQL.SaveClientGroupingChangeLog(oChangeLog, oChangeActionBy);
            }
        }

        /// <summary>
        /// ClientID comes after the note here, unlike SaveClientDiscount or SaveClientPreferences,
        /// where it comes first. The forwarding call mirrors this order exactly.
        /// </summary>
        public override void SaveClientNote(ClientNote clientNote, Guid ClientID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientNote")){
                m_oRemoteDataAccessSQL.SaveClientNote(clientNote, ClientID);
            }
        }

        /// <summary>
        /// Same shape as SaveClientNote, but it takes a whole ClientNoteList. The LogMethod name
        /// string differs only by the trailing "s", so the two stay distinguishable by name.
        /// </summary>
        public override void SaveClientNotes(ClientNoteList alClientNotes, Guid ClientID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientNotes")){
                m_oRemoteDataAccessSQL.SaveClientNotes(alClientNotes, ClientID);
            }
        }

        /// <summary>
        /// The preferences object goes through by reference together with its client key, and
        /// nothing is returned.
        /// </summary>
        public override void SaveClientPreferences(Guid ClientID, QuotingPreferences oPreferences)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientPreferences")){
                m_oRemoteDataAccessSQL.SaveClientPreferences(ClientID, oPreferences);
            }
        }

        /// <summary>
        /// The three charge arguments are all doubles, so swapping the manufacturer, dealer and
        /// customer values would compile without warning. The call keeps them in declared order,
        /// followed by the installer type.
        /// </summary>
        public override void SaveClientRecordsToProcess(Guid clientID, double dNewManufacturerCharge, double dNewDealerCharge, double dNewCustomerCharge, InstallationLineType installerType)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientRecordsToProcess")){
                m_oRemoteDataAccessSQL.SaveClientRecordsToProcess(clientID, dNewManufacturerCharge, dNewDealerCharge, dNewCustomerCharge, installerType);
            }
        }

        /// <summary>
        /// This has the same argument shape as SaveClientDiscount, but it is keyed by ShipID
        /// instead of ClientID. The three Guid discount keys that follow carry the same ordering
        /// risk.
        /// </summary>
        public override void SaveClientShipAddrDiscount(Guid ShipID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientShipAddrDiscount")){
                m_oRemoteDataAccessSQL.SaveClientShipAddrDiscount(ShipID, DiscountID, PresetID, Discount, NewDiscountID);
            }
        }

        /// <summary>
        /// This mirrors SaveClientDiscountEffectiveDates for ship addresses. The inner bool is
        /// evaluated before log is disposed and is then returned.
        /// </summary>
        public override bool SaveClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID, ClientShipAddrDiscountEffectiveDateList oClientShipAddrDiscountEffectiveDates)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientShipAddrDiscountEffectiveDates")){
                return m_oRemoteDataAccessSQL.SaveClientShipAddrDiscountEffectiveDates(clientShipAddrID, discountID, oClientShipAddrDiscountEffectiveDates);
            }
        }

        /// <summary>
        /// ID and ClientID are both Guids and are passed by position, so their order in the call
        /// has to match the declaration.
        /// </summary>
        public override void SaveClientShipCalenderData(Guid ID, Guid ClientID, ClientShipCalenderData data)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientShipCalenderData")){
                m_oRemoteDataAccessSQL.SaveClientShipCalenderData(ID, ClientID, data);
            }
        }

        /// <summary>
        /// The single argument is forwarded as is.
        /// </summary>
        public override void SaveClientShipping(ClientShipData updateClients) 
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientShipping")){
// Although this line is indented differently from its neighbours, it still sits inside the using
// block, so log is disposed after it like everywhere else.
m_oRemoteDataAccessSQL.SaveClientShipping(updateClients);
            }
        }

        public override void SaveClientsLockup(ClientsLockup oCL)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientsLockup")){
                m_oRemoteDataAccessSQL.SaveClientsLockup(oCL);
            }
        }

        /// <summary>
        /// The same DataSet reference reaches the inner call. This wrapper neither reads nor
        /// changes its tables.
        /// </summary>
        public override void SaveClientsToInstallers(Guid InstallerID, DataSet dsSaveData)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientsToInstallers")){
                m_oRemoteDataAccessSQL.SaveClientsToInstallers(InstallerID, dsSaveData);
            }
        }

        public override void SaveClientTaxCode(ClientTaxCode taxCode) 
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientTaxCode")){
// As in SaveClientShipping, the unusual indentation does not change scope. This call runs inside
// the using block.
m_oRemoteDataAccessSQL.SaveClientTaxCode(taxCode);
            }
        }

        /// <summary>
        /// ClientID and the NameGUIDList are forwarded in declared order, the same shape
        /// SaveClientToSalesRep uses below.
        /// </summary>
        public override void SaveClientToPayTerms(Guid ClientID, NameGUIDList alData)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientToPayTerms")){
                m_oRemoteDataAccessSQL.SaveClientToPayTerms(ClientID, alData);
            }
        }

        public override void SaveClientToPKVendorClientDataList(ClientToPKVendorClientDataList list)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientToPKVendorClientDataList")){
                m_oRemoteDataAccessSQL.SaveClientToPKVendorClientDataList(list);
            }
        }

        /// <summary>
        /// The Dictionary&lt;int, int&gt; is forwarded by reference. This wrapper gives no meaning
        /// to its keys or values and does nothing when it is empty or null.
        /// </summary>
        public override void SaveClientToPriceBooks(Guid ClientID, System.Collections.Generic.Dictionary<int, int> PriceBooks)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientToPriceBooks")){
                m_oRemoteDataAccessSQL.SaveClientToPriceBooks(ClientID, PriceBooks);
            }
        }

        /// <summary>
        /// This has the same parameter shape as SaveClientToPayTerms, so only the method name tells
        /// the two apart, both in the call and in the LogMethod string.
        /// </summary>
        public override void SaveClientToSalesRep(Guid ClientID, NameGUIDList alData)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientToSalesRep")){
                m_oRemoteDataAccessSQL.SaveClientToSalesRep(ClientID, alData);
            }
        }

        /// <summary>
        /// The credit memo is passed through, and nothing is returned.
        /// </summary>
        public override void SaveCreditMemo(CreditMemo cm)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveCreditMemo")){
                m_oRemoteDataAccessSQL.SaveCreditMemo(cm);
            }
        }

        /// <summary>
        /// The inner bool is the only result, and it goes back to the caller unchanged after log is
        /// disposed.
        /// </summary>
        public override bool SaveCreditMemoType(CreditMemoType oCreditMemoType)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveCreditMemoType")){
                return m_oRemoteDataAccessSQL.SaveCreditMemoType(oCreditMemoType);
            }
        }

        public override bool SaveCustomerPriceItem(CustomerPriceItem item)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveCustomerPriceItem")){
                return m_oRemoteDataAccessSQL.SaveCustomerPriceItem(item);
            }
        }

        /// <summary>
        /// The Int32 produced by the inner save is returned untouched. Any meaning it carries comes
        /// from the inner implementation.
        /// </summary>
        public override Int32 SaveCustomSetupCharge(ZALDETIA.CommonLibrary.CustomSetupCharge customSetupCharge)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveCustomSetupCharge")){
                return m_oRemoteDataAccessSQL.SaveCustomSetupCharge(customSetupCharge);
            }
        }

        /// <summary>
        /// The dealer/vendor definition is forwarded by reference.
        /// </summary>
        public override void SaveDealerVendor(DealerVendorDefinition dv)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveDealerVendor")){
                m_oRemoteDataAccessSQL.SaveDealerVendor(dv);
            }
        }

        /// <summary>
        /// Both SaveDisclaimer overloads pass the same literal "SaveDisclaimer" to LogMethod.
        /// Anything keyed on that name therefore cannot tell the overloads apart.
        /// </summary>
        public override void SaveDisclaimer(string Disclaimer)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveDisclaimer")){
                m_oRemoteDataAccessSQL.SaveDisclaimer(Disclaimer);
            }
        }

        /// <summary>
        /// This overload adds a QuoteID. Overload resolution picks it whenever a Guid is supplied,
        /// and it forwards to the matching two-argument inner overload.
        /// </summary>
        public override void SaveDisclaimer(string Disclaimer, Guid QuoteID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveDisclaimer")){
                m_oRemoteDataAccessSQL.SaveDisclaimer(Disclaimer, QuoteID);
            }
        }

        /// <summary>
        /// Returns the inner bool after log is disposed.
        /// </summary>
        public override bool SaveFavorite(Favorite favorite)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveFavorite")){
                return m_oRemoteDataAccessSQL.SaveFavorite(favorite);
            }
        }

        /// <summary>
        /// This takes no arguments, but LogMethod is still built first. The inner instance's three
        /// context properties are therefore read even for this call.
        /// </summary>
        public override bool SaveFaxDataToDatabase()
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveFaxDataToDatabase")){
                return m_oRemoteDataAccessSQL.SaveFaxDataToDatabase();
            }
        }

        /// <summary>
        /// The queue data object is forwarded as is.
        /// </summary>
        public override void SaveFaxQueueData(FaxQueueData data)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveFaxQueueData")){
                m_oRemoteDataAccessSQL.SaveFaxQueueData(data);
            }
        }

        /// <summary>
        /// Six bool flags are forwarded in declared order. Because they share a type, any
        /// reordering in the call would compile and silently set the wrong flag.
        /// </summary>
        public override void SaveGroupsToApps(Guid GroupID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveGroupsToApps")){
                m_oRemoteDataAccessSQL.SaveGroupsToApps(GroupID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
            }
        }

        /// <summary>
        /// Returns the inner bool for the whole list. The wrapper does not look at the individual
        /// items.
        /// </summary>
        public override bool SaveHeldItemTypes(HeldItemTypeList lHeldItems)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveHeldItemTypes")){
                return m_oRemoteDataAccessSQL.SaveHeldItemTypes(lHeldItems);
            }
        }

        /// <summary>
        /// The category list is forwarded by reference.
        /// </summary>
        public override void SaveInstallationCategoryList(InstallationCategoryList installCategories)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveInstallationCategoryList")){
                m_oRemoteDataAccessSQL.SaveInstallationCategoryList(installCategories);
            }
        }

        /// <summary>
        /// The charge list goes through unchanged, under the fully qualified CommonLibrary type.
        /// </summary>
        public override void SaveInstallationCharges(ZALDETIA.CommonLibrary.InstallationChargeList installCharges)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveInstallationCharges")){
                m_oRemoteDataAccessSQL.SaveInstallationCharges(installCharges);
            }
        }

        /// <summary>
        /// The installer object is forwarded by reference.
        /// </summary>
        public override void SaveInstaller(ZALDETIA.CommonLibrary.Installer InstallerToSave)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveInstaller")){
                m_oRemoteDataAccessSQL.SaveInstaller(InstallerToSave);
            }
        }

        /// <summary>
        /// The DataTable reference reaches the inner call unchanged. Its columns are whatever the
        /// caller built.
        /// </summary>
        public override void SaveLineItemAdditionalCharges(DataTable dtCharges)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveLineItemAdditionalCharges")){
                m_oRemoteDataAccessSQL.SaveLineItemAdditionalCharges(dtCharges);
            }
        }

        /// <summary>
        /// The modification object is passed through, and nothing is returned.
        /// </summary>
        public override void SaveLineItemInstallLineModification(ZALDETIA.CommonLibrary.LineItemInstallLineModification oLineItemInstallLineModification)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveLineItemInstallLineModification")){
                m_oRemoteDataAccessSQL.SaveLineItemInstallLineModification(oLineItemInstallLineModification);
            }
        }

        /// <summary>
        /// This override declares a default of null, but C# takes optional-argument defaults from
        /// the static type at the call site. A caller that holds the base type gets the base's
        /// default instead. Whatever value arrives, null included, is forwarded as is.
        /// </summary>
        public override void SaveLineItemMasterUpdatePKResult(Guid lineItemMasterID, UpdatePKResult updateResult, DateTime? generationTime = null)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveLineItemMasterUpdatePKResult")){
                // generationTime is passed explicitly, so the inner method's own default is never
                // used from here.
                m_oRemoteDataAccessSQL.SaveLineItemMasterUpdatePKResult(lineItemMasterID, updateResult, generationTime);
            }
        }

        /// <summary>
        /// LineItemID, LineItemMasterID and QuoteID are all Guids, and UpdateLIMHashCode sits
        /// beside HashCode. The call repeats the declared order so each value reaches its matching
        /// inner parameter, since a Guid swap would compile.
        /// </summary>
        public override void SaveLineLevelInstallationCharges(Guid LineItemID, ChargeList InstallationCharges, bool UpdateLIMHashCode, Guid LineItemMasterID, string HashCode, Guid QuoteID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveLineLevelInstallationCharges")){
                m_oRemoteDataAccessSQL.SaveLineLevelInstallationCharges(LineItemID, InstallationCharges, UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID);
            }
        }

        /// <summary>
        /// The List&lt;Message&gt; is forwarded by reference, and the inner bool comes back
        /// unchanged.
        /// </summary>
        public override bool SaveMessages(List<Message> alMessages)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveMessages")){
                return m_oRemoteDataAccessSQL.SaveMessages(alMessages);
            }
        }

        /// <summary>
        /// The order type is forwarded as is.
        /// </summary>
        public override void SaveOrderType(OrderType orderType)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveOrderType")){
                m_oRemoteDataAccessSQL.SaveOrderType(orderType);
            }
        }

        /// <summary>
        /// The pay term object is forwarded as is.
        /// </summary>
        public override void SavePayTerm(PayTerms payTerm)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePayTerm")){
                m_oRemoteDataAccessSQL.SavePayTerm(payTerm);
            }
        }

        /// <summary>
        /// The test-case results list is passed through by reference.
        /// </summary>
        public override void SavePKTestResultInformation(PKTestCaseResultsList results)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestResultInformation")){
                m_oRemoteDataAccessSQL.SavePKTestResultInformation(results);
            }
        }

        /// <summary>
        /// The session client results list is passed through by reference.
        /// </summary>
        public override void SavePKTestSessionClientResults(PKTestSessionClientResultList results)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestSessionClientResults")){
                m_oRemoteDataAccessSQL.SavePKTestSessionClientResults(results);
            }
        }

        /// <summary>
        /// The int produced by the inner save is returned unchanged once log has been disposed.
        /// </summary>
        public override int SavePKTestSessionInformation(PKTestRunSessionInformation session)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestSessionInformation")){
                return m_oRemoteDataAccessSQL.SavePKTestSessionInformation(session);
            }
        }

        /// <summary>
        /// The two SavePKTestSessionTestCases overloads share the LogMethod name
        /// "SavePKTestSessionTestCases". This one takes a single parameter object.
        /// </summary>
        public override void SavePKTestSessionTestCases(SavePKTestSessionTestCaseInputParam inputParam)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestSessionTestCases")){
                m_oRemoteDataAccessSQL.SavePKTestSessionTestCases(inputParam);
            }
        }

        /// <summary>
        /// This overload takes the session id and a nullable-int array and forwards them to the
        /// matching inner overload. Null entries in the array, or a null array, are not checked
        /// here.
        /// </summary>
        public override void SavePKTestSessionTestCases(int PKTestSessionID, int?[] PKTestCaseID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestSessionTestCases")){
                m_oRemoteDataAccessSQL.SavePKTestSessionTestCases(PKTestSessionID, PKTestCaseID);
            }
        }

        /// <summary>
        /// The template is forwarded by reference.
        /// </summary>
        public override void SavePKTestTemplate(PKTestTemplate template)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestTemplate")){
                m_oRemoteDataAccessSQL.SavePKTestTemplate(template);
            }
        }

        /// <summary>
        /// The Dictionary&lt;int, bool&gt; goes through by reference, with no inspection of its
        /// entries.
        /// </summary>
        public override void SavePKTestTemplateActiveStatus(Dictionary<int, bool> templatesToUpdate)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePKTestTemplateActiveStatus")){
                m_oRemoteDataAccessSQL.SavePKTestTemplateActiveStatus(templatesToUpdate);
            }
        }

        /// <summary>
        /// The preferences list is forwarded as is.
        /// </summary>
        public override void SavePreferences(clsPreferencesList alPrefs)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePreferences")){
                m_oRemoteDataAccessSQL.SavePreferences(alPrefs);
            }
        }

        /// <summary>
        /// Returns the inner bool after log is disposed.
        /// </summary>
        public override bool SavePriceBook(clsPriceBook priceBook)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePriceBook")){
                return m_oRemoteDataAccessSQL.SavePriceBook(priceBook);
            }
        }

        /// <summary>
        /// The overlay node list and brandID are forwarded in declared order.
        /// </summary>
        public override void SaveProductTreeImageOverlayRules(List<ImageOverlayTreeNode> list, Int32 brandID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveProductTreeImageOverlayRules")){
                m_oRemoteDataAccessSQL.SaveProductTreeImageOverlayRules(list, brandID);
            }
        }

        /// <summary>
        /// The parameter shares the name of its type. Inside this method, ProductType therefore
        /// refers to the argument, which is what gets forwarded.
        /// </summary>
        public override void SaveProductType(ProductType ProductType)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveProductType")){
                m_oRemoteDataAccessSQL.SaveProductType(ProductType);
            }
        }

        /// <summary>
        /// CopyPromotionID is an int passed through beside the promotion. How it is used is left to
        /// the inner save.
        /// </summary>
        public override bool SavePromotion(Promotion Promotion, int CopyPromotionID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePromotion")){
                return m_oRemoteDataAccessSQL.SavePromotion(Promotion, CopyPromotionID);
            }
        }

        /// <summary>
        /// PromotionID and the client list go through in declared order, and the inner bool is
        /// returned.
        /// </summary>
        public override bool SavePromotionClients(Int32 PromotionID, PromotionClientList PromotionClients)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePromotionClients")){
                return m_oRemoteDataAccessSQL.SavePromotionClients(PromotionID, PromotionClients);
            }
        }

        /// <summary>
        /// This has the same shape as SavePromotionClients, but carries a discount list.
        /// </summary>
        public override bool SavePromotionDiscounts(Int32 PromotionID, PromotionDiscountList PromotionDiscounts)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePromotionDiscounts")){
                return m_oRemoteDataAccessSQL.SavePromotionDiscounts(PromotionID, PromotionDiscounts);
            }
        }

        /// <summary>
        /// This has the same shape again, carrying the client discount override list. The result is
        /// returned unchanged.
        /// </summary>
        public override bool SavePromotionOverrideDiscounts(Int32 PromotionID, PromotionClientDiscountOverrideList PromotionClientDiscountOverrides)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SavePromotionOverrideDiscounts")){
                return m_oRemoteDataAccessSQL.SavePromotionOverrideDiscounts(PromotionID, PromotionClientDiscountOverrides);
            }
        }

        /// <summary>
        /// The account object is forwarded by reference.
        /// </summary>
        public override void SaveQBMSAccount(QBMSAccount oAccount)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQBMSAccount")){
                m_oRemoteDataAccessSQL.SaveQBMSAccount(oAccount);
            }
        }

        /// <summary>
        /// Both SaveQuoteCertification overloads use the LogMethod name "SaveQuoteCertification".
        /// This one takes the whole quotation object.
        /// </summary>
        public override void SaveQuoteCertification(clsQuotation oQuote)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteCertification")){
                m_oRemoteDataAccessSQL.SaveQuoteCertification(oQuote);
            }
        }

        /// <summary>
        /// This overload takes the certification string and the quote Guid, in that order, and
        /// forwards them in the same order.
        /// </summary>
        public override void SaveQuoteCertification(string certification, Guid quoteID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteCertification")){
                m_oRemoteDataAccessSQL.SaveQuoteCertification(certification, quoteID);
            }
        }

        /// <summary>
        /// The LogMethod string repeats the method name with its exact spelling, so the two names
        /// stay matched.
        /// </summary>
        public override bool SaveQuoteHeaderExpandableFied(QuoteHeaderExpandableField QHEF)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteHeaderExpandableFied")){
                return m_oRemoteDataAccessSQL.SaveQuoteHeaderExpandableFied(QHEF);
            }
        }

        /// <summary>
        /// The history entry is forwarded, and nothing is returned.
        /// </summary>
        public override void SaveQuoteHistory(HistoryEntry he)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteHistory")){
                m_oRemoteDataAccessSQL.SaveQuoteHistory(he);
            }
        }

        /// <summary>
        /// The Guid comes first here, while SaveQuoteOrderAck below takes the string first. Each
        /// call keeps its own declared order.
        /// </summary>
        public override void SaveQuoteNotes(Guid quoteID, string quoteNotes)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteNotes")){
                m_oRemoteDataAccessSQL.SaveQuoteNotes(quoteID, quoteNotes);
            }
        }

        /// <summary>
        /// The string comes before quoteID, matching the declaration.
        /// </summary>
        public override void SaveQuoteOrderAck(string orderAck, Guid quoteID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteOrderAck")){
                m_oRemoteDataAccessSQL.SaveQuoteOrderAck(orderAck, quoteID);
            }
        }

        /// <summary>
        /// The int from the inner save is returned unchanged.
        /// </summary>
        public override int SaveQuotePayment(Guid gQuoteID, QuotePayment oPayment)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuotePayment")){
                return m_oRemoteDataAccessSQL.SaveQuotePayment(gQuoteID, oPayment);
            }
        }

        /// <summary>
        /// Fourteen values are forwarded by position. The eight margin, freight, labor and cpc
        /// values are all floats, tax1 and tax2 are doubles, and the two taxable flags are bools,
        /// so a swap within any of those groups would compile. Note that the freight pair runs Pct
        /// then Amt, while the margin, labor and cpc pairs run Amt then Pct.
        /// </summary>
        public override void SaveQuotePrefs(float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, MarkupTypes pricingType, string disclaimer)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuotePrefs")){
                // If the parameter list of the declaration changes, this argument list has to
                // change with it in the same order.
                m_oRemoteDataAccessSQL.SaveQuotePrefs(marginAmt, marginPct, tax1, tax2, freightPct, freightAmt, laborAmt, laborPct, freightTaxable, laborTaxable, cpcMarginAmt, cpcMarginPct, pricingType, disclaimer);
            }
        }

        /// <summary>
        /// The print header list is forwarded by reference.
        /// </summary>
        public override void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuotePrintHeaders")){
                m_oRemoteDataAccessSQL.SaveQuotePrintHeaders(QuotePrintHeaders);
            }
        }

        /// <summary>
        /// Returns the inner bool after log is disposed.
        /// </summary>
        public override bool SaveQuoteWFInfo(QuoteWFInfo oQuote)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveQuoteWFInfo")){
                return m_oRemoteDataAccessSQL.SaveQuoteWFInfo(oQuote);
            }
        }

        public override void SaveReasonCodes(ReasonCodeList oRCL)
        {
            
// This is formatted differently from its neighbours but behaves the same way: log is created
// first, and disposed after SaveReasonCodes returns or throws.
using (LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveReasonCodes"))                        
{                                                                                                                                                                     
    m_oRemoteDataAccessSQL.SaveReasonCodes(oRCL);                                    
}
        }

        /// <summary>
        /// licenseID is an Int32 forwarded after the group. This method follows the same construct,
        /// call, dispose order as every other override.
        /// </summary>
        public override void SaveResourceGroup(ResourceGroup oGroup, Int32 licenseID)
        {
            using(LogMethod log = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveResourceGroup")){
                m_oRemoteDataAccessSQL.SaveResourceGroup(oGroup, licenseID);
            }
        }

    }
}
