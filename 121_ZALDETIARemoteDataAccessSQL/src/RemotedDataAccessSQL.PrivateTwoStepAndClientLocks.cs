/*
 * Private helpers of the RemotedDataAccessSQL partial class that forward calls to the
 * m_oDataAccess data layer, or in two cases to m_oRemoteDataAccessSQL, and translate between typed
 * objects and byte buffers. Lists and tables going out are packed with T, AdoNetHelper or each
 * object's own GetBinarySerialization. Buffers coming back are rebuilt into lists, tables, data
 * sets or dictionaries. Most loaders start from an empty container and deserialize only when the
 * returned buffer is non-null and non-empty, so callers get an empty object rather than null. The
 * nested LoadLineItemMasters loads every line item master of a quote in parallel, then sorts the
 * results and stores their hash codes.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Threading;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Lifetime;
using System.Runtime.Serialization.Formatters;
using System.Threading.Tasks;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.SeparationMode;
using WeltaRia.WebCommon;
using System.Collections.Concurrent;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccessSQL.RemoteDataAccessSQLResources;
using MindFusion.Scheduling;
using T = ZALDETIA.CommonLibrary.BaseSerializationHelper;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.UserManagement;
using ZALDETIA.ApplicationConfiguration;
using System.Data.Common;

namespace ZALDETIA.RemoteDataAccessSQL;

public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
{
    /// <summary>
    /// Fetches the settings as one serialized buffer and rebuilds a new GlobalSettings from it;
    /// unlike the loaders below, the buffer goes to LoadBinarySerialization without a length check.
    /// </summary>
    private GlobalSettings GetGlobalSettingsP()
    {
        byte[] bytes;

        bytes = m_oDataAccess.GetGlobalSettings();

        GlobalSettings setList = new GlobalSettings();
        setList.LoadBinarySerialization(bytes);

        return setList;
    }

    private void AddClientsToBrandsP(Guid ClientID, List<int> lBrands)
    {
        byte[] buffer;

        // The brand ids are packed into one buffer by the integer serializer, with true passed as
        // its second argument, before the single remote call.
        buffer = T.GetIntBinarySerialization(lBrands,true);
        m_oDataAccess.AddClientsToBrands(ClientID, buffer);
    }

    private void AddUsersToBrandsP(Guid userId, List<int> brandIds)
    {
        byte[] buffer;

        buffer = T.GetIntBinarySerialization(brandIds, true);
        m_oDataAccess.AddUsersToBrands(userId, buffer);
    }

    private void UpdateSecuritySettingsP(string settingName, string newName, string newShortDescription, string newLongDescription)
    {
        m_oDataAccess.UpdateSecuritySettings(settingName, newName, newShortDescription, newLongDescription);
    }

    /// <summary>
    /// The destination client ids travel as one serialized buffer; when the data layer returns null
    /// or zero bytes, the caller receives an empty FastSerializableDataTable.
    /// </summary>
    private FastSerializableDataTable CopyBrandVersionRulesForClientP(Guid clientID, List<Guid> destinationClientIDs,
                                                                     VersionType RuleType, bool includeInactiveRules)
    {
        FastSerializableDataTable rules = new FastSerializableDataTable();

        byte[] IDsBytes = T.GetBinarySerialization(destinationClientIDs);
        byte[] data = m_oDataAccess.CopyBrandVersionRulesForClient(clientID, IDsBytes, RuleType, includeInactiveRules);

        if (data != null && data.Length > 0)
        {
            rules.LoadSerialization(data);
        }

        return rules;
    }

    private void UpdateBrandVersionRulesConditionDescriptionP(DataTable ruleDataTable, string userName)
    {
        byte[] bytes;
        // The whole DataTable, including all its rows, is serialized and sent in one call together
        // with the user name.
        bytes = AdoNetHelper.SerializeDataTable(ruleDataTable);
        m_oDataAccess.UpdateBrandVersionRulesConditionDescription(bytes, userName);
    }

    /// <summary>
    /// The FastSerializableDataTable is returned through a DataTable return type, so it is a
    /// DataTable subclass; an empty result still yields an empty table, never null.
    /// </summary>
    private DataTable CopyCentralizedProductFilterRulesForClientP(Guid clientID, List<Guid> destinationClientIDs)
    {
        FastSerializableDataTable rules = new FastSerializableDataTable();

        byte[] IDsBytes = T.GetBinarySerialization(destinationClientIDs);
        byte[] data = m_oDataAccess.CopyCentralizedProductFilterRulesForClient(clientID, IDsBytes);

        if (data != null && data.Length > 0)
        {
            rules.LoadSerialization(data);
        }

        return rules;
    }

    private void UpdateCentralizedProductFilterRulesConditionDescriptionP(DataTable ruleDataTable)
    {
        var bytes = AdoNetHelper.SerializeDataTable(ruleDataTable);
        m_oDataAccess.UpdateCentralizedProductFilterRulesConditionDescription(bytes);
    }

    public DataSet LoadTranslationDataP(String Table, List<String> KeyColumns,List<String> TranslationColumns, System.Globalization.CultureInfo CultureInfo)
    {
        byte[] data;
        // Key columns and translation columns are serialized as two separate buffers, and the
        // culture is reduced to its LCID integer (for example 1033 for en-US). The returned buffer
        // is rebuilt into a DataSet.
        data = m_oDataAccess.LoadTranslationData(Table,T.GetBinarySerialization(KeyColumns),T.GetBinarySerialization(TranslationColumns), CultureInfo.LCID);
        return(AdoNetHelper.DeserializeDataSet(data));
    }

    public bool SaveTranslationDataP(String Table,DataTable data,List<String> KeyColumns, List<String> TranslationColumns, System.Globalization.CultureInfo CultureInfo)
    {
        // Mirrors LoadTranslationDataP. The edited table is serialized whole, and the boolean
        // result of the data layer is returned unchanged.
        return(m_oDataAccess.SaveTranslationData(Table,AdoNetHelper.SerializeDataTable(data),T.GetBinarySerialization(KeyColumns),T.GetBinarySerialization(TranslationColumns), CultureInfo.LCID));
    }

    public bool IsTableNeedExportP(String Table)
    {
        return(m_oDataAccess.IsTableNeedExport(Table));
    }

    public DataTable GetDataTableFromSQLP(string Table, List<string> KeyColumns, List<string> TranslationColumns, System.Globalization.CultureInfo culture)
    {
        // Same arguments as LoadTranslationDataP, but the reply is deserialized as a single
        // DataTable instead of a DataSet.
        return(AdoNetHelper.DeserializeDataTable(m_oDataAccess.GetDataTableFromSQL(Table,T.GetBinarySerialization(KeyColumns),T.GetBinarySerialization(TranslationColumns), culture.LCID)));
    }

    public void SaveRowToDatabaseP(string Table, List<string> KeyColumns, List<string> TranslationColumns, DataRow row, System.Globalization.CultureInfo culture)
    {
        DataTable temp = new DataTable();
        // Clone copies only the schema of the row's table. ImportRow then copies this one row,
        // with its values and row state, so only that row is serialized and sent instead of the
        // whole source table.
        temp = row.Table.Clone();
        temp.ImportRow(row);
        m_oDataAccess.SaveRowToDatabase(Table,T.GetBinarySerialization(KeyColumns),T.GetBinarySerialization(TranslationColumns),
            AdoNetHelper.SerializeDataTable(temp), culture.LCID);
    }

    public void DeleteEmptyRowsP(string Table, List<string> TranslationColumns)
    {
        m_oDataAccess.DeleteEmptyRows(Table,T.GetBinarySerialization(TranslationColumns));
    }

    /// <summary>
    /// Returns an empty rule list when the data layer sends back nothing.
    /// </summary>
    private ProductTreeOverlayImageRuleEntityList GetProductTreeOverlayImageRulesP()
    {
        ProductTreeOverlayImageRuleEntityList rules = new ProductTreeOverlayImageRuleEntityList();
        byte[] data = m_oDataAccess.GetProductTreeOverlayImageRules();

        if (data != null && data.Length > 0)
        {
            rules.LoadBinarySerialization(data);
        }

        return rules;
    }

    private ProductTreeOverlayImageToFilePathEntityList GetProductTreeOverlayImagesP()
    {
        ProductTreeOverlayImageToFilePathEntityList images = new ProductTreeOverlayImageToFilePathEntityList();
        byte[] data = m_oDataAccess.GetProductTreeOverlayImages();

        if (data != null && data.Length > 0)
        {
            images.LoadBinarySerialization(data);
        }

        return images;
    }

    /// <summary>
    /// Passes the data layer's answer through without caching, so each call is a round trip.
    /// </summary>
    private bool IsCalnovioEnvironmentP()
    {
        return m_oDataAccess.IsCalnovioEnvironment();
    }

    private ABTestDefinitionCollection GetAllABTestsP()
    {
        var abTests = new ABTestDefinitionCollection();
        var data = m_oDataAccess.GetAllABTests();

        if (data != null && data.Length > 0)
        {
            abTests.LoadBinarySerialization(data);
        }

        return abTests;
    }

    /// <summary>
    /// The data layer returns two parallel arrays: entry i of data is the serialized date list for
    /// code outCodes[i]. For example, codes ["A","B"] with two buffers give two dictionary entries.
    /// A null code array yields an empty dictionary. A repeated code makes Dictionary.Add throw
    /// ArgumentException.
    /// </summary>
    private Dictionary<string, List<ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDatesP(Guid clientId)
    {
        string[] outCodes;
        byte[][] data = m_oDataAccess.GetClientDiscountEffectiveDates(clientId, out outCodes);

        if (outCodes == null)
        {
            return new Dictionary<string, List<ClientDiscountEffectiveDate>>(0);
        }

        Dictionary<string, List<ClientDiscountEffectiveDate>> returnDict = new Dictionary<string, List<ClientDiscountEffectiveDate>>(outCodes.Length);

        for (int i = 0; i < outCodes.Length; i++)
        {
            // A ClientDiscountEffectiveDateList is stored as the dictionary's
            // List<ClientDiscountEffectiveDate> value, so it derives from that list type.
            ClientDiscountEffectiveDateList list = new ClientDiscountEffectiveDateList();
            list.LoadBinarySerialization(data[i]);
            returnDict.Add(outCodes[i], list);
        }

        return returnDict;
    }

    /// <summary>
    /// Same parallel-array pairing as the overload above, but restricted to the given discount ids
    /// and keyed by discount Guid. Null outCodes again gives an empty dictionary.
    /// </summary>
    private Dictionary<Guid, ClientDiscountEffectiveDateList> GetClientDiscountEffectiveDatesP(Guid clientID, List<Guid> discountIDs)
    {
       
        Guid[] outCodes;
        byte[][] data = m_oDataAccess.GetClientDiscountEffectiveDates(clientID, discountIDs, out outCodes);

        if (outCodes == null)
        {
            return new Dictionary<Guid, ClientDiscountEffectiveDateList>(0);
        }

        Dictionary<Guid, ClientDiscountEffectiveDateList> returnDict = new Dictionary<Guid, ClientDiscountEffectiveDateList>(outCodes.Length);

        for (int i = 0; i < outCodes.Length; i++)
        {
            ClientDiscountEffectiveDateList list = new ClientDiscountEffectiveDateList();
            list.LoadBinarySerialization(data[i]);
            returnDict.Add(outCodes[i], list);
        }

        return returnDict;
    }

    private PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscountP(Guid presetID)
    {
        PresetDiscountEffectiveDateList list = new PresetDiscountEffectiveDateList();
        byte[] data = m_oDataAccess.GetEffectiveDatesForPresetDiscount(presetID);

        if (data != null && data.Length > 0)
        {
            list.LoadBinarySerialization(data);
        }

        return list;
    }

    private DateTime GetSynchronizationTableLastModifiedP(LocalSynchronizationTableType tableType)
    {
        // The enum is sent as its integer value, and the reply is a 64-bit value in
        // DateTime.ToBinary form. FromBinary turns it back into a DateTime with its Kind
        // preserved.
        return DateTime.FromBinary(m_oDataAccess.GetSynchronizationTableLastModified(Convert.ToInt32(tableType)));
    }

    private QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersionP(Guid quoteID)
    {
        // The integer from the data layer is cast straight to the enum with no range check, so an
        // unknown number becomes an undefined enum value rather than an error.
        return (QuoteHashCodeTypeVersion)m_oDataAccess.GetQuoteHashCodeTypeVersion(quoteID);
    }

    private bool SaveSKUFilteringInformationP(clsQuotation quote, string FilterOption1, string FilterOption2, string FilterOption3,
                                              string FilterOption4)
    {
        // This call and FindProductBuilderSKURecordsP go to m_oRemoteDataAccessSQL with typed
        // objects, skipping the byte-buffer translation used elsewhere in this class.
        return m_oRemoteDataAccessSQL.SaveSKUFilteringInformation(quote, FilterOption1, FilterOption2, FilterOption3, FilterOption4);
    }

    private ProductBuilderRecordList FindProductBuilderSKURecordsP(Guid ClientID, Guid CompanyID, string SKUIdentifier,
                                                                   string FilterOption1, string FilterOption2, string FilterOption3,
                                                                   string FilterOption4, string Description)
    {
        return m_oRemoteDataAccessSQL.FindProductBuilderSKURecords(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3,
                                                                   FilterOption4, Description);
    }

    private UserToTwoStepCompanyList GetUsersToTwoStepCompaniesP(Guid userId, ClientsList clientList)
    {
        UserToTwoStepCompanyList returnList = new UserToTwoStepCompanyList();
        // The whole client list is serialized and sent, so the data layer receives every client in
        // it in a single call.
        byte[] clientListData = clientList.GetBinarySerialization();
        byte[] data = m_oDataAccess.GetUsersToTwoStepCompanies(userId, clientListData);


        if (data != null && data.Length > 0)
        {
            returnList.LoadBinarySerialization(data);
        }

        return returnList;
    }

    private UserToTwoStepCompanyList GetTwoStepCompaniesForUserP(Guid userId, Guid? clientId = null)
    {
        UserToTwoStepCompanyList returnList = new UserToTwoStepCompanyList();
        // A null clientId is passed through as is; how the data layer treats a missing client is
        // decided there.
        byte[] data = m_oDataAccess.GetTwoStepCompaniesForUser(userId, clientId);


        if (data != null && data.Length > 0)
        {
            returnList.LoadBinarySerialization(data);
        }

        return returnList;
    }

    private Guid GetDefaultTwoStepCompanyIDP(Guid userId, bool forceDefault, Guid clientId)
    {
        // Returns whatever company id the data layer chooses, with forceDefault forwarded
        // unchanged.
        return m_oDataAccess.GetDefaultTwoStepCompanyID(userId, forceDefault, clientId);
    }

    private bool SaveUserTwoStepCompanyP(Guid userId, Guid twoStepCompanyId, bool setDefault)
    {
        return m_oDataAccess.SaveUserTwoStepCompany(userId, twoStepCompanyId, setDefault);
    }

    public bool UserIntegrationIdIsUniqueP(Guid userId, string userIntegrationId)
    {
        return m_oDataAccess.UserIntegrationIdIsUnique(userId, userIntegrationId);
    }

    public bool UserEmailAddressIsUniqueP(Guid userId, string userEmail)
    {
        return m_oDataAccess.UserEmailAddressIsUnique(userId, userEmail);
    }


    private bool RemoveTwoStepCompanyForUserP(Guid userId, Guid twoStepCompanyId)
    {
        return m_oDataAccess.RemoveTwoStepCompanyForUser(userId, twoStepCompanyId);
    }

    public bool RemoveTwoStepCompanyAssociationsForCompanyP(Guid twoStepCompanyId)
    {
        return m_oDataAccess.RemoveTwoStepCompanyAssociationsForCompany(twoStepCompanyId);
    }

    public void UpdateHasLinesThatHaveNotBeenOrderedP(Guid quotationID)
    {
        m_oDataAccess.UpdateHasLinesThatHaveNotBeenOrdered(quotationID);
    }

    public void ClearOrderHoldForOrderP(Guid QuoteID, Guid UserID, bool UseOrderHoldQueue)
    {
        m_oDataAccess.ClearOrderHoldForOrder(QuoteID, UserID, UseOrderHoldQueue);
    }

    public void ClearUpdatePKFlagP(Guid QuoteID)
    {
        m_oDataAccess.ClearUpdatePKFlag(QuoteID);
    }

    public void TransitionUserQuoteLockToServerProcessingLockP(Guid QuoteID)
    {
       m_oDataAccess.TransitionUserQuoteLockToServerProcessingLock(QuoteID);
    }

    /// <summary>
    /// The bool result and both out values come straight from the data layer. This exclusive
    /// variant and GetClientLockP differ only in which data-layer method they call.
    /// </summary>
    public bool GetClientLockExclusiveP(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
    {
        return m_oDataAccess.GetClientLockExclusive(clientID, userID, out lockedByUserName, out lockedTime);
    }
    
    public bool GetClientLockP(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
    {
        return m_oDataAccess.GetClientLock(clientID, userID, out lockedByUserName, out lockedTime);
    }

    /// <summary>
    /// Releasing takes the same client and user pair used when acquiring, and the bool result is
    /// forwarded.
    /// </summary>
    public bool ReleaseClientLockP(Guid ClientID, Guid UserID)
    {
        return m_oDataAccess.ReleaseClientLock(ClientID, UserID);
    }

    public bool CheckClientLockP(Guid ClientID, Guid UserID)
    {
        return m_oDataAccess.CheckClientLock(ClientID, UserID);
    }

    public void UpdateGroupSecurityAndSecurityPermissionsP(GroupSecuritys group, SecuritySettingsList newSettings, SecuritySettingsList checkedSettings)
    {
        // Group, new settings and checked settings are each serialized independently and sent
        // together in one call.
        m_oDataAccess.UpdateGroupSecurityAndSecurityPermissions(group.GetBinarySerialization(), newSettings.GetBinarySerialization(), checkedSettings.GetBinarySerialization());
    }

    /// <summary>
    /// Runs the parallel loading of a quote's line item masters against the data access object
    /// handed in at construction.
    /// </summary>
    private class LoadLineItemMasters
    {
        private ARemoteDataAccessSQL m_oDataAccess;
        private LineLoadingOptions m_oLoadingOptions;

        public LoadLineItemMasters(ARemoteDataAccessSQL dataAccess, clsApplicationConfiguration appConfig, LineLoadingOptions loadingOptions)
        {
            m_oDataAccess = dataAccess;
            // A null options argument is replaced by a default LineLoadingOptions, so the workers
            // can read LoadUnitConfigurations without a null check.
            m_oLoadingOptions = loadingOptions ?? new LineLoadingOptions();
        }

        /// <summary>
        /// Gets every master id for the quote, then loads the masters concurrently. If any load
        /// fails, an exception is thrown instead of returning a partial list.
        /// </summary>
        public LineItemMasterList GetLineItemMasters(Guid QuoteID)
        {
            Exception loadError = null;
            // A single lock object, local to this call, guards both the result list and loadError,
            // because the worker delegates run on several threads at once.
            object locker = new object();
            var lineItemMasters = new LineItemMasterList();
            var lineItemMasterIDs = m_oDataAccess.GetAllLineItemMasterIDs(QuoteID);

            // With no ids, the parallel loop, the sort and the hash storing are all skipped, and
            // an empty list is returned.
            if (lineItemMasterIDs.Count > 0)
            {
                // MaxDegreeOfParallelism caps the work at three loads at a time; ten ids, for
                // example, still run at most three concurrently.
                Parallel.ForEach(lineItemMasterIDs, new ParallelOptions { MaxDegreeOfParallelism = 3 }, lineItemMasterId =>
                {
                    // A ThreadAbortException in a worker is swallowed, so that master is neither
                    // added to the list nor recorded as an error.
                    try
                    {
                        var lineItemMaster = this.m_oDataAccess.LoadLineItemMaster(lineItemMasterId, this.m_oLoadingOptions);
                        // The flag is cleared first. Unit configuration then counts as loaded only
                        // if the options request it and EnsureUnitConfigurationLoaded runs here.
                        lineItemMaster.IsUnitConfigurationLoaded = false;
                        if (this.m_oLoadingOptions.LoadUnitConfigurations)
                        {
                            lineItemMaster.EnsureUnitConfigurationLoaded(true);
                        }
                        lock (locker)
                        {
                            lineItemMasters.Add(lineItemMaster);
                        }
                    }
                    catch (ThreadAbortException)
                    {
                        // Nothing to do.
                    }
                    catch (Exception exc)
                    {
                        // Only the first failure is kept, and later ones are dropped. Because the
                        // exception is caught, the loop keeps loading the remaining ids.
                        lock (locker)
                        {
                            loadError ??= exc;
                        }
                    }
                });

                if (loadError != null)
                {
                    // The first error is rethrown wrapped, keeping its message and the original as
                    // InnerException; any masters already loaded are discarded.
                    throw new Exception(loadError.Message, loadError);
                }

                // Workers finish in arbitrary order, so sorting gives a deterministic order. Hash
                // codes are stored only after the full set is loaded and sorted.
                lineItemMasters.Sort();
                lineItemMasters.StoreAllHashCodes();
            }

            return lineItemMasters;
        }
    }
}
