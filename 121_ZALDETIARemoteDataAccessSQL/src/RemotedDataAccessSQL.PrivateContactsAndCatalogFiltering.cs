/*
 * Wraps the m_oDataAccess member so that callers work with typed objects while the remote side
 * deals only in byte arrays, strings and primitive values. Most readers build an empty result
 * first, fetch a serialized reply, and load it only when the reply is non-null and non-empty.
 * Because of that, a missing reply gives an empty object or list instead of null. Writers
 * serialize their argument with GetBinarySerialization before forwarding it. The areas covered are
 * clients, quotes, warranty data, centerpoint views, training content, catalog version filtering
 * rules, print headers and publish information. The only state the methods share is m_oDataAccess,
 * and none of them depends on another having been called first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using WeltaRia.WebCommon;
using System.Web;
using System.Windows.Forms;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.UserManagement;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using System.Net.Http;
using System.Collections.Concurrent;
using Newtonsoft.Json;
using System.Linq;



namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// This class contains a proxy for data access through WebService calls
    /// </summary>
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        /// <summary>Get a client's details</summary>
        /// <param name="contactID">Unique identifier of the client to get</param>
        /// <returns>ClientsStruct containing the retrieved client's information</returns>
        private ClientsStruct GetContactP(Guid contactID)
        {
            // Starting from a new ClientsStruct means the caller gets an object back even when the
            // remote side returns null or zero bytes, never a null reference.
            ClientsStruct retVal = new ClientsStruct();
            byte[] serializedClient = m_oDataAccess.GetContact(contactID);

            if (serializedClient != null && serializedClient.Length > 0)
            {
                // Deserialization runs only when at least one byte arrived; nothing here catches
                // exceptions, so an error while parsing the payload reaches the caller.
                retVal.LoadBinarySerialization(serializedClient);
            }

            return retVal;
        }

        /// <summary>Adds a new client to the database</summary>
        /// <param name="oCD">The new client's data</param>
        /// <param name="userID">Unique identifier of the user performing the add</param>
        private void AddContactP(ClientsStruct oCD, Guid userID)
        {
            // The client travels as a serialized byte array, and userID is passed as a separate
            // argument rather than inside that payload.
            m_oDataAccess.AddContact(oCD.GetBinarySerialization(), userID);
        }
        /// <summary>Gets the last modified date of the client</summary>
        /// <param name="contactID">Unique identifier of the client</param>
        /// <returns>A datetime containing the value of the last modified date for the client</returns>
        private DateTime GetContactLastUpdatedP(Guid contactID)
        {
            // The timestamp is returned exactly as the remote call gives it, with no time zone or
            // format conversion here.
            return m_oDataAccess.GetContactLastUpdated(contactID);
        }

        /// <summary>Deletes a client from the database</summary>
        /// <param name="contactID">Unique identifier of the client to delete</param>
        private void DeleteContactP(Guid contactID)
        {
            m_oDataAccess.DeleteContact(contactID);
        }

        /// <summary>
        /// Each call goes to m_oDataAccess; no lookup result is cached in this class.
        /// </summary>
        private Guid GetLineItemMasterIDP(Guid lineItemID)
        {
            return m_oDataAccess.GetLineItemMasterID(lineItemID);
        }

        /// <summary>
        /// The sales rep code is forwarded unchanged, with no trimming or case change applied here.
        /// </summary>
        private Guid GetSalesRepIDP(string SalesRepCode)
        {
            return m_oDataAccess.GetSalesRepID(SalesRepCode);
        }

        /// <summary>
        /// The next child quote number is produced remotely and returned as-is; no numbering or
        /// formatting happens in this method.
        /// </summary>
        private string GetNextChildQuoteNumberP(Guid gQuoteID)
        {
            return m_oDataAccess.GetNextChildQuoteNumber(gQuoteID);
        }

        /// <summary>
        /// The bool result and both out values from the remote call are handed straight back to the
        /// caller.
        /// </summary>
        private bool FindQuoteForWarrantyInfoP(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber)
        {
            quoteID = Guid.Empty;
            originalWarrantyInfoOrderNumber = null;
            return m_oDataAccess.FindQuoteForWarrantyInfo(poNumber, out quoteID, out originalWarrantyInfoOrderNumber);
        }

        private ClientOrderIntegrationData GetClientOrderIntegrationDataP(Guid clientID)
        {
            // Same default-then-load pattern: an empty reply gives a new
            // ClientOrderIntegrationData rather than null.
            ClientOrderIntegrationData retVal = new ClientOrderIntegrationData();
            byte[] serializedClient = m_oDataAccess.GetClientOrderIntegrationData(clientID);

            if (serializedClient != null && serializedClient.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedClient);
            }

            return retVal;
        }
        private QuoteWarrantyLineItemInfoList GetAllLinesForWarrantyInfoP(Guid quoteID)
        {
            // Warranty line data for the whole quote arrives in one payload, and an empty reply
            // leaves the list empty.
            QuoteWarrantyLineItemInfoList retVal = new QuoteWarrantyLineItemInfoList();
            byte[] serializedClient = m_oDataAccess.GetAllLinesForWarrantyInfo(quoteID);

            if (serializedClient != null && serializedClient.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedClient);
            }

            return retVal;
        }

        private List<string> GetUsersInGroupP(Guid groupID)
        {

            List<string> retVal = new List<string>();
            // Group membership comes back as a generic serialized string list, not a typed list
            // with its own loader.
            byte[] res = m_oDataAccess.GetUsersInGroup(groupID);
            if (res != null && res.Length > 0)
            {
                // The string list is read through a SerializationReader with
                // BaseSerializationHelper, and the reader is closed once the list has been read.
                SerializationReader reader = new SerializationReader(res);
                // The helper returns a new list, which replaces the empty one created above.
                retVal = BaseSerializationHelper.LoadBinarySerialization(reader);
                reader.Close();
            }

            return retVal;
        }

        private void UpdateTerminalServerLoginFlagP(Guid userID, bool terminalLogin)
        {
            m_oDataAccess.UpdateTerminalServerLoginFlag(userID, terminalLogin);
        }

        private void ScanQuoteAsCompleteP(Guid quoteID, Guid machineID, Guid userID, ScheduledStatus manufacturingStatus)
        {
            // The scheduled status enum and the machine and user IDs are forwarded unchanged.
            m_oDataAccess.ScanQuoteAsComplete(quoteID, machineID, userID, manufacturingStatus);
        }

        private bool SendEmailMessageP(string emailTo, string emailFrom, string emailSubject, string emailMessage)
        {
            // The remote bool result is returned as-is; the addresses, subject and body are not
            // checked here.
            return m_oDataAccess.SendEmailMessage(emailTo, emailFrom, emailSubject, emailMessage);
        }

        private bool SendNonQuoteReportEmailP(string messageTo, string messageFrom, string subject, string message, EmailPriority priority, string reportName,
                                      string reportOptionsXML, EmailQueueNonQuoteReportTypes reportType, string dataSourceXML)
        {
            // All nine arguments pass through untouched. The report options and the data source
            // are XML strings, so the caller must build them before calling.
            return m_oDataAccess.SendNonQuoteReportEmail(messageTo, messageFrom, subject, message, priority, reportName, reportOptionsXML, reportType, dataSourceXML);
        }

        private ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfoP(DisplayFieldMetaDataList metaData, int numberOfQuotesLimit, List<Guid> QuoteIDs, bool loadRelatedQuotes)
        {
            // The result list is constructed with metaData before the reply is loaded into it, and
            // the same metaData is serialized into the request below.
            ProjectGridDisplayQuoteInfoList retVal = new ProjectGridDisplayQuoteInfoList(metaData);

            // metaData uses its own serializer while QuoteIDs goes through
            // BaseSerializationHelper; numberOfQuotesLimit and loadRelatedQuotes are passed as
            // plain values.
            byte[] serializedQuote = m_oDataAccess.LoadQuoteDisplayInfo(metaData.GetBinarySerialization(), numberOfQuotesLimit, BaseSerializationHelper.GetBinarySerialization(QuoteIDs), loadRelatedQuotes);

            if (serializedQuote != null && serializedQuote.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedQuote);
            }

            return retVal;
        }


        private CenterpointView GetDefaultCenterpointViewP(CenterpointViewTypes type, int userDefaultView)
        {
            CenterpointView retVal = new CenterpointView();
            // The view type enum is cast to its int value for the remote call.
            byte[] serializedObject = m_oDataAccess.GetDefaultCenterpointView((int)type, userDefaultView);

            if (serializedObject != null && serializedObject.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedObject);
                // Fields is parsed from DefinitionXML, which is filled only by the binary load
                // above, so these two steps must stay in this order. With no reply, neither step
                // runs and Fields stays as constructed.
                retVal.Fields.LoadSerialization(retVal.DefinitionXML);
            }

            return retVal;
        }

        private ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfoP(DisplayFieldMetaDataList metaData, Guid quoteID)
        {
            ProjectGridDisplayQuoteInfo retVal = new ProjectGridDisplayQuoteInfo();

            // Only the serialized metaData and a single quoteID are sent, and one
            // ProjectGridDisplayQuoteInfo is filled from the reply.
            byte[] serializedQuote = m_oDataAccess.GetProjectGridDisplayQuoteInfo(metaData.GetBinarySerialization(), quoteID);

            if (serializedQuote != null && serializedQuote.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedQuote);
            }

            return retVal;
        }

        private CenterpointViewDBList GetAllCenterpointViewsP(bool includeDefinitionXML)
        {
            CenterpointViewDBList retVal = new CenterpointViewDBList();
            // Unlike GetDefaultCenterpointViewP, no Fields are parsed from DefinitionXML here,
            // whatever includeDefinitionXML is.
            byte[] serializedObject = m_oDataAccess.GetAllCenterpointViews(includeDefinitionXML);

            if (serializedObject != null && serializedObject.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedObject);
            }

            return retVal;
        }


        private CenterpointViewDB GetCenterpointViewP(int id)
        {
            CenterpointViewDB retVal = new CenterpointViewDB();
            // A single view is looked up by its int id; as with the list reader, Fields is not
            // filled from DefinitionXML.
            byte[] serializedObject = m_oDataAccess.GetCenterpointView(id);

            if (serializedObject != null && serializedObject.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedObject);
            }

            return retVal;
        }

        private int SaveCenterpointViewP(CenterpointViewDB view)
        {
            // The view is serialized before the call, and the int returned by the remote save is
            // passed back unchanged.
            return m_oDataAccess.SaveCenterpointView(view.GetBinarySerialization());
        }

        private void SetCenterpointviewDefaultFlagP(int id, CenterpointViewTypes type, bool isDefault)
        {
            // Convert.ToInt32 yields the enum's numeric value, the same result the int cast gives
            // in GetDefaultCenterpointViewP.
            m_oDataAccess.SetCenterpointviewDefaultFlag(id, Convert.ToInt32(type), isDefault);
        }


        private void DeleteCenterpointviewP(int id)
        {
            m_oDataAccess.DeleteCenterpointview(id);
        }

        private string GetAttributeSignOffDisclaimerP()
        {
            // The get, save and delete calls for the sign-off disclaimer pass one string or
            // nothing at all, and keep no local copy.
            return m_oDataAccess.GetAttributeSignOffDisclaimer();
        }

        private void SaveAttributeSignOffDisclaimerP(string signOffDisclaimer)
        {
            m_oDataAccess.SaveAttributeSignOffDisclaimer(signOffDisclaimer);
        }

        private void DeleteAttributeSignOffDisclaimerP()
        {
            m_oDataAccess.DeleteAttributeSignOffDisclaimer();
        }

        private bool DuplicateGroupIntegrationIDP(Guid groupID, string integrationID, out List<string> duplicateGroupNames)
        {
            byte[] duplicateGroupNamesSerialized;
            // The remote call returns the bool result and the matching group names in one
            // serialized byte array.
            bool ret = m_oDataAccess.DuplicateGroupIntegrationID(groupID, integrationID, out duplicateGroupNamesSerialized);
            // Only null counts as "no names". The caller still gets a non-null empty list with the
            // same bool result, while a zero-length array goes on to the reader.
            if (duplicateGroupNamesSerialized == null)
            {
                duplicateGroupNames = new List<string>();
                return ret;
            }
            SerializationReader infoReader = new SerializationReader(duplicateGroupNamesSerialized);
            duplicateGroupNames = new List<string>();

            // The list from the helper replaces the empty one created on the line before.
            duplicateGroupNames = BaseSerializationHelper.LoadBinarySerialization(infoReader);
            infoReader.Close();
            return ret;
        }

        private void UpdateLineItemMasterSentToBackendSystemP(Guid lineItemMasterID, bool sentToBackendSystem)
        {
            m_oDataAccess.UpdateLineItemMasterSentToBackendSystem(lineItemMasterID, sentToBackendSystem);
        }

        private SalesTerritoryList GetSalesTerritoriesForUserP(Guid userID, bool isManufacturer)
        {
            SalesTerritoryList retVal = new SalesTerritoryList();
            byte[] res = m_oDataAccess.GetSalesTerritoriesForUser(userID, isManufacturer);
            // Only a null reply is skipped here, unlike the earlier readers, so a zero-length
            // array is still handed to SerializationReader.
            if (res != null)
            {
                // The using block disposes the reader even if LoadBinarySerialization throws.
                using (SerializationReader reader = new SerializationReader(res))
                {
                    retVal.LoadBinarySerialization(reader);
                }
            }
            return retVal;
        }

        private void UpdateLineItemMasterIntegrationHashCodeToNullForQuoteP(Guid quoteID)
        {
            // This is a quote-level update: only the quote ID is sent, with no list of line item
            // master IDs.
            m_oDataAccess.UpdateLineItemMasterIntegrationHashCodeToNullForQuote(quoteID);
        }

        private void UpdateLineItemMasterSentToBackendSystemForQuoteP(Guid quoteID, bool sentToBackendSystem)
        {
            // This is the quote-wide counterpart of UpdateLineItemMasterSentToBackendSystemP,
            // which takes a single line item master ID.
            m_oDataAccess.UpdateLineItemMasterSentToBackendSystemForQuote(quoteID, sentToBackendSystem);
        }

        private void GetClientInstallWarrantyInfoP(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty)
        {
            // Both out values are assigned by the remote call itself; no defaults are set here
            // first.
            m_oDataAccess.GetClientInstallWarrantyInfo(clientID, out fulfillmentType, out isEligibleForWarranty);
        }
        private LineItemMasterReorderLineList GetAllOtherReorderLinesForLineItemMasterP(List<Guid> lineItemMasterIDs)
        {
            LineItemMasterReorderLineList retVal = new LineItemMasterReorderLineList();
            // The ID list is serialized with BaseSerializationHelper before sending.
            byte[] serializedLineItemMasterIDs = BaseSerializationHelper.GetBinarySerialization(lineItemMasterIDs);
            byte[] res = m_oDataAccess.GetAllOtherReorderLinesForLineItemMaster(serializedLineItemMasterIDs);
            // As in GetSalesTerritoriesForUserP, only null is skipped, and the reader is disposed
            // by its using block.
            if (res != null)
            {
                using (SerializationReader reader = new SerializationReader(res))
                {
                    retVal.LoadBinarySerialization(reader);
                }
            }
            return retVal;
        }
        private void DeleteBusinessSegmentP(int businessSegmentID)
        {
            // The delete is forwarded by int ID and returns nothing, so the caller gets no
            // confirmation from this method.
            m_oDataAccess.DeleteBusinessSegment(businessSegmentID);
        }

        private void DeleteOrderTypeP(int orderTypeID)
        {
            m_oDataAccess.DeleteOrderType(orderTypeID);
        }

        private TrainingAreaList GetTrainingDataCombinedP()
        {
            TrainingAreaList  retVal = new TrainingAreaList();
            // The training readers follow the default-then-load pattern, so an empty reply gives
            // an empty TrainingAreaList.
            byte[] serializedClient = m_oDataAccess.GetTrainingDataCombined();
            if (serializedClient != null && serializedClient.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedClient);
            }
            return retVal;
        }

        private TrainingAreaList GetTrainingAreasP()
        {
            TrainingAreaList  retVal = new TrainingAreaList();
            byte[] serializedClient = m_oDataAccess.GetTrainingAreas();
            if (serializedClient != null && serializedClient.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedClient);
            }
            return retVal;
        }

        private TrainingGroupList GetTrainingGroupsP(int AreaID, int CustomAreaID)
        {
            TrainingGroupList retVal = new TrainingGroupList();
            // Both AreaID and CustomAreaID are sent; this code does not choose between them or
            // check their values.
            byte[] serializedClient = m_oDataAccess.GetTrainingGroups(AreaID, CustomAreaID);
            if (serializedClient != null && serializedClient.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedClient);
            }
            return retVal;
        }

        private TrainingLinkList GetTrainingLinksP(int GroupID, int CustomGroupID)
        {
            TrainingLinkList retVal = new TrainingLinkList();
            // Same as the group reader: both the standard and the custom group ID are forwarded
            // together.
            byte[] serializedClient = m_oDataAccess.GetTrainingLinks(GroupID, CustomGroupID);
            if (serializedClient != null && serializedClient.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedClient);
            }
            return retVal;
        }

        private int UpdateCustomTrainingAreaP(TrainingArea Area)
        {
            // A null area is sent as a null payload instead of calling GetBinarySerialization on
            // it, and the remote int result comes back unchanged.
            return m_oDataAccess.UpdateCustomTrainingArea(Area == null ? null : Area.GetBinarySerialization());
        }

        private int UpdateCustomTrainingGroupP(int AreaID, int CustomAreaID, TrainingGroup Group)
        {
            // The same null guard applies to the group, with both area IDs sent beside it.
            return m_oDataAccess.UpdateCustomTrainingGroup(AreaID, CustomAreaID, Group == null ? null : Group.GetBinarySerialization());
        }

        private int UpdateCustomTrainingLinkP(int GroupID, int CustomGroupID, TrainingLink Link)
        {
            // The same null guard applies to the link, with both group IDs sent beside it.
            return m_oDataAccess.UpdateCustomTrainingLink(GroupID, CustomGroupID, Link == null ? null : Link.GetBinarySerialization());
        }

        #region Catalog Versioning and Filtering

        /// <summary>
        /// Enables or disables the catalog version filtering rules.
        /// </summary>
        /// <param name="Enabled">
        /// True to enable the rules (turn filtering on), false 
        /// to disable the filtering rules.
        /// </param>
        /// <returns>
        /// True if the setting was changed.
        /// </returns>
        public bool SetCatalogVersionFilteringRulesEnabledP(bool Enabled)
        {
            // This member is public, and the remote bool is returned without any local record of
            // the setting.
            return m_oDataAccess.SetCatalogVersionFilteringRulesEnabled(Enabled);
        }

        /// <summary>
        /// Retrieves the version number for a given brand ID.
        /// </summary>
        /// <param name="BrandID">The brand ID.</param>
        /// <param name="RuleType">The type of rules to load (PK, PKLL).</param>
        /// <param name="IncludeArchivedAndPurged">
        /// True to get all brands, even the archived ones, false to get
        /// only the versions that are available to download.
        /// </param>
        /// <returns>A list of version numbers.</returns>
        public List<int> GetVersionsByBrandP(int BrandID, VersionType RuleType, bool IncludeArchivedAndPurged)
        {
            List<int> retVal = new List<int>();

            // Version numbers come back as a serialized int list, which is read with
            // LoadIntBinarySerialization.
            byte[] serializedRules = m_oDataAccess.GetVersionsByBrand(BrandID, RuleType, IncludeArchivedAndPurged);

            // A null or empty reply leaves the empty list, so the caller sees zero versions rather
            // than null.
            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal = BaseSerializationHelper.LoadIntBinarySerialization(serializedRules, true);
            }

            return retVal;
        }

        private List<int> GetBrandIDsHasPKDLLListFileP()
        {
            List<int> retVal = new List<int>();
            // This is the same int-list read as GetVersionsByBrandP, with no arguments sent.
            byte[] serializedRules = m_oDataAccess.GetBrandIDsHasPKDLLListFile();

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal = BaseSerializationHelper.LoadIntBinarySerialization(serializedRules, true);
            }
            return retVal;
        }

        private bool AllBandsHasPKDLLListFileP()
        {
            // This and PKBrandHasDLLListFileP pass the remote bool straight back.
            return m_oDataAccess.AllBandsHasPKDLLListFile();
        }

        private bool PKBrandHasDLLListFileP(Guid ConfiguratorID, int PKVersion, int BrandID)
        {
            return m_oDataAccess.PKBrandHasDLLListFile(ConfiguratorID, PKVersion, BrandID);
        }

        /// <summary>
        /// Retrieves the version filtering rules for a given client.
        /// </summary>
        /// <param name="ClientID">The ID of the client to retrieve rules for.</param>
        /// <param name="RuleType">The type of rules to load (PK, PKLL).</param>
        /// <returns>The list of filtering rules for the client.</returns>
        private VersionFilterRuleList GetBrandVersionFilteringRulesP(Guid ClientID, VersionType RuleType)
        {
            VersionFilterRuleList retVal = new VersionFilterRuleList();

            // The rule type enum is forwarded together with ClientID, and an empty reply gives an
            // empty VersionFilterRuleList.
            byte[] serializedRules = m_oDataAccess.GetBrandVersionFilteringRules(ClientID, RuleType);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedRules);
            }

            return retVal;
        }
 
        /// <summary> 
        /// Retrieves the version filtering rules for each client matched by an integration ID.
        /// </summary>
        /// <param name="IntegrationID">The integration ID of the clients to retrieve rules for.</param>
        /// <param name="RuleType">The type of rules to load (PK, PKLL).</param>
        /// <returns>The filtering rules, keyed by client ID.</returns>
        private Dictionary<Guid, List<VersionFilterRule>> GetBrandVersionFilteringRulesByClientIntegrationIDP(string IntegrationID, VersionType RuleType)
        {
            var retVal = new Dictionary<Guid, List<VersionFilterRule>>();
            // Each matched client costs one more remote call. For example, an integration ID that
            // matches 3 clients makes 1 lookup plus 3 rule loads, for 4 calls in total.
            foreach (var clientID in GetClientByClientIntegrationIDP(IntegrationID))
            {
                // Assigning through the indexer means a client ID listed twice overwrites its
                // entry instead of throwing. The VersionFilterRuleList is stored directly as the
                // value.
                retVal[clientID] = GetBrandVersionFilteringRulesP(clientID, RuleType);
            }
            return retVal;
        }
        /// <summary>
        /// Retrieves the ClientIDs matched by the IntegrationID filter
        /// </summary>
        /// <param name="IntegrationID">The integration ID to match</param>
        /// <returns>The list of matching client IDs.</returns>
        public List<Guid> GetClientByClientIntegrationIDP(string IntegrationID)
        {
            var retVal = new List<Guid>();

            // The integration ID string is forwarded unchanged; no matching is done here.
            var serializedRules = m_oDataAccess.GetClientByClientIntegrationID(IntegrationID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                // The helper's Guid list replaces the empty one; with no reply the caller gets an
                // empty list.
                retVal = BaseSerializationHelper.LoadBinarySerialization(serializedRules);
            }

            return retVal;
        }

        private VersionFilterRuleForAdminList LoadBrandVersionFilterRulesForBrandP(int BrandID, VersionType RuleType)
        {
            VersionFilterRuleForAdminList retVal = new VersionFilterRuleForAdminList();

            // The admin view of the rules is read for one brand and rule type, and an empty reply
            // gives an empty list.
            byte[] serializedList = m_oDataAccess.LoadBrandVersionFilterRulesForBrand(BrandID, RuleType);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }

        private VersionFilterRule LoadBrandVersionFilterRuleP(int RuleID, bool AllClients)
        {
            VersionFilterRule retVal = new VersionFilterRule();

            // A single rule is read, and a default VersionFilterRule is returned when no bytes
            // arrive.
            byte[] serializedList = m_oDataAccess.LoadBrandVersionFilterRule(RuleID, AllClients);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }

        private int SaveBrandVersionFilterRuleP(VersionFilterRule oRule, VersionFilterRuleForAdmin oAdminRule, int BrandID, string UserName)
        {
            // Neither argument is null-checked, so a null oRule or oAdminRule throws here before
            // anything is sent.
            byte[] serializedRule = oRule.GetBinarySerialization();
            byte[] serializedAdminRule = oAdminRule.GetBinarySerialization();

            // The rule and its admin record go out as two separate payloads beside BrandID and
            // UserName, and the remote int result is returned as-is.
            return m_oDataAccess.SaveBrandVersionFilterRule(serializedRule, serializedAdminRule, BrandID, UserName);
        }

        private void DeleteBrandVersionFilterRuleP(int RuleID, string UserName)
        {
            // UserName is forwarded with the delete, which returns nothing.
            m_oDataAccess.DeleteBrandVersionFilterRule(RuleID, UserName);
        }

        private VersionFilterRuleForStoreViewList LoadBrandVersionFilterRulesForClientP(CatalogVersionFilterRulesSearchType eType, Guid? ID, bool bIncludeInactiveRule)
        {
            VersionFilterRuleForStoreViewList retVal = new VersionFilterRuleForStoreViewList();

            // The search type enum is cast to int, and the nullable ID is forwarded as-is,
            // including null.
            byte[] serializedList = m_oDataAccess.LoadBrandVersionFilterRulesForClient((int)eType, ID, bIncludeInactiveRule);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }

        private List<Guid> GetBrandVersionFilterRuleClientsP(int RuleID)
        {
            List<Guid> retVal = new List<Guid>();

            // The rule's client IDs come back as a serialized Guid list read by
            // BaseSerializationHelper.
            byte[] serializedList = m_oDataAccess.GetBrandVersionFilterRuleClients(RuleID);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal = BaseSerializationHelper.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }

        private List<Guid> GetBrandVersionFilterRuleClientGroupingsP(int RuleID)
        {
            List<Guid> retVal = new List<Guid>();

            // This mirrors GetBrandVersionFilterRuleClientsP but returns the rule's client
            // grouping IDs.
            byte[] serializedList = m_oDataAccess.GetBrandVersionFilterRuleClientGroupings(RuleID);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal = BaseSerializationHelper.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }

        private VersionRuleHistoryList LoadBrandVersionRuleHistoryP(int RuleID, bool IncludeInactiveRules, VersionType RuleType)
        {
            VersionRuleHistoryList retVal = new VersionRuleHistoryList();

            // The rule ID, the inactive flag and the rule type are forwarded, and an empty reply
            // gives an empty history list.
            byte[] serializedList = m_oDataAccess.LoadBrandVersionRuleHistory(RuleID, IncludeInactiveRules, RuleType);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }

        private string LoadBrandVersionRuleDetailsP(int RuleID)
        {
            // The rule details come back as a plain string rather than a serialized object.
            return m_oDataAccess.LoadBrandVersionRuleDetails(RuleID);
        }

        /// <summary>
        /// Gets the list of available brand versions for a client 
        /// </summary>
        /// <param name="clientID">Client ID</param>
        private VersionFilterRuleList GetAvailableBrandVersionsByClientP(Guid clientID, int brandID, int PKVersion)
        {
            VersionFilterRuleList retVal = new VersionFilterRuleList();

            // The client, the brand and the PK version are sent together, and an empty reply gives
            // an empty VersionFilterRuleList.
            byte[] serializedList = m_oDataAccess.GetAvailableBrandVersionsByClient(clientID, brandID, PKVersion);

            if (serializedList != null && serializedList.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedList);
            }

            return retVal;
        }
        #endregion

        private QuotePrintHeaderList GetQuotePrintHeadersP(Guid UserID, bool IncludeAssignedHeader)
        {
            QuotePrintHeaderList retVal = new QuotePrintHeaderList();
            // The header list is read for one user, and an empty reply gives an empty
            // QuotePrintHeaderList.
            byte[] serializedList = m_oDataAccess.GetQuotePrintHeaders(UserID, IncludeAssignedHeader);
            if (serializedList != null && serializedList.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedList);
            }
            return retVal;
        }

        private QuotePrintHeader GetDefaultQuotePrintHeaderForUserP(Guid userID)
        {
            QuotePrintHeader retVal = new QuotePrintHeader();
            // When no default header comes back, the caller gets a new QuotePrintHeader rather
            // than null.
            byte[] serializedObject = m_oDataAccess.GetDefaultQuotePrintHeaderForUser(userID);

            if (serializedObject != null && serializedObject.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedObject);
            }

            return retVal;
        }

        private void SaveQuotePrintHeadersP(QuotePrintHeaderList QuotePrintHeaders)
        {
            // The whole list is serialized and sent in one call, not header by header.
            byte[] serializedList = QuotePrintHeaders.GetBinarySerialization();
            m_oDataAccess.SaveQuotePrintHeaders(serializedList);
        }

        private string LoadEDIStringP(Guid lineItemID)
        {
            return m_oDataAccess.LoadEDIString(lineItemID);
        }

        private bool IsQuotePrintHeaderExistP(string HeaderName)
        {
            // The header name is forwarded unchanged, and the remote bool is returned.
            return m_oDataAccess.IsQuotePrintHeaderExist(HeaderName);
        }

        private void SaveUserPricingPreferencesP(float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct,
            bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, MarkupTypes pricingType, string disclaimer)
        {
            // These fourteen values are positional and no user ID is sent with them. Margin and
            // labor come amount first while freight comes percent first, so reordering the floats
            // would swap values with no compile error.
            m_oDataAccess.SaveUserPricingPreferences(marginAmt, marginPct, tax1, tax2, freightPct, freightAmt, laborAmt, laborPct, freightTaxable, laborTaxable, cpcMarginAmt, cpcMarginPct, pricingType, disclaimer);
        }

        private List<int> GetPublishVersionsForBrandP(int brandID)
        {
            List<int> retVal = new List<int>();
            // Publish versions are read as an int list, the same way as GetVersionsByBrandP.
            byte[] serializedRules = m_oDataAccess.GetPublishVersionsForBrand(brandID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal = BaseSerializationHelper.LoadIntBinarySerialization(serializedRules, true);
            }
            return retVal;
        }

        private bool GetPublishInfoForBrandAndVersionP(int brandID, int versionNumber, out DateTime downloadedDate, out DateTime publishDate, out int pkVersion)
        {
            // The bool and all three out values come straight from the remote call.
            return m_oDataAccess.GetPublishInfoForBrandAndVersion(brandID, versionNumber, out downloadedDate, out publishDate, out pkVersion);
        }

        private DataSet GetClientsForPKVersionAndBrandP(int pkVersion, int brandID)
        {
            // The FastSerializableDataSet is returned as a DataSet, and an empty reply leaves it
            // with no loaded content.
            FastSerializableDataSet retVal = new FastSerializableDataSet();
            byte[] serializedRules = m_oDataAccess.GetClientsForPKVersionAndBrand(pkVersion, brandID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal.LoadSerialization(serializedRules);
            }
            return retVal;
        }

        private DataSet GetClientsForBrandP(int brandID)
        {
            FastSerializableDataSet retVal = new FastSerializableDataSet();
            // This is the same dataset read as GetClientsForPKVersionAndBrandP, filtered only by
            // brandID.
            byte[] serializedRules = m_oDataAccess.GetClientsForBrand(brandID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal.LoadSerialization(serializedRules);
            }
            return retVal;
        }

        private List<Guid> GetClientsForClientGroupingP(Guid clientGroupingID)
        {
            List<Guid> retVal = new List<Guid>();
            // The grouping's client IDs come back as a serialized Guid list.
            byte[] serializedRules = m_oDataAccess.GetClientsForClientGrouping(clientGroupingID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal = BaseSerializationHelper.LoadBinarySerialization(serializedRules);
            }
            return retVal;
        }

        private CPBrandList GetBrandsAndVersionsForClientP(Guid clientID)
        {
            CPBrandList retVal = new CPBrandList();

            // The brands and their versions for one client arrive in a single CPBrandList payload.
            byte[] serializedRules = m_oDataAccess.GetBrandsAndVersionsForClient(clientID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal.LoadBinarySerialization(serializedRules);
            }

            return retVal;
        }

        private Dictionary<Guid, MachineDownloadInformation> GetMachinePKDownloadInformationFromClientP(Guid clientID)
        {
            Guid[] machineIDs;
            byte[][] serData;
            // The machine IDs and their serialized download info come back as two parallel arrays,
            // where serData[i] belongs to machineIDs[i].
            m_oDataAccess.GetMachinePKDownloadInformationFromClient(clientID, out machineIDs, out serData);
            // Only machineIDs is checked: null gives an empty dictionary, and the loop expects
            // serData to have at least as many entries as machineIDs.
            if (machineIDs == null)
            {
                return new Dictionary<Guid, MachineDownloadInformation>(0);
            }
            // The dictionary is presized to the number of machines.
            Dictionary<Guid, MachineDownloadInformation> retVal = new Dictionary<Guid, MachineDownloadInformation>(machineIDs.Length);
            for (int i = 0; i < machineIDs.Length; i++)
            {
                MachineDownloadInformation info = new MachineDownloadInformation();
                info.LoadBinarySerialization(serData[i]);
                // Dictionary.Add throws ArgumentException if the same machine ID appears twice in
                // the reply.
                retVal.Add(machineIDs[i], info);
            }
            return retVal;
        }

        public FastSerializableDataSet GetPKArchiveInfoForBrandP(int BrandID)
        {
            // This public reader follows the dataset pattern, so an empty reply returns an empty
            // FastSerializableDataSet.
            FastSerializableDataSet retVal = new FastSerializableDataSet();
            byte[] serializedRules = m_oDataAccess.GetPKArchiveInfoForBrand(BrandID);

            if (serializedRules != null && serializedRules.Length > 0)
            {
                retVal.LoadSerialization(serializedRules);
            }
            return retVal;
        }

    }
}
