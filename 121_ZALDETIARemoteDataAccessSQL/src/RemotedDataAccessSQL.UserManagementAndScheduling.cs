/*
 * Provides this partial RemotedDataAccessSQL class's data-access entry points for training
 * content, discount codes, customer price items, update-PK results, business segments, order
 * types, e-mail queueing and resource scheduling. Each method either passes its call straight to
 * m_oRemoteDataAccessSQL or m_oDataAccess, or goes through a token-checked path. In that path it
 * calls SetContext, then the matching ...P method, then InvalidToken. If the token is reported
 * invalid, it calls InitializeRemoteComponent(true) and repeats the same ...P call once, throwing
 * CommonFunctions.CreateInvalidTokenMessageException if the token is still invalid. Update-PK
 * results are stored as byte arrays and converted to and from UpdatePKResult objects here.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Runtime.Remoting.Activation;
using System.Security;
using System.Web.UI;
using System.Resources;
using System.Windows;
using System.Security.Principal;
using System.Net.Sockets;
using WeltaRia.WebCommon;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ResourceSchedulingClassLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;
using MindFusion.Scheduling.WinForms;

namespace ZALDETIA.RemoteDataAccessSQL
{
   public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
   {
      #region DataAccess methods

      /// <summary>
      /// Returns whether integrationID is already used, with duplicateGroupNames as an out list; if
      /// the first attempt reports an invalid token, both the bool and the list come only from the
      /// second attempt, because the repeated call reassigns the out parameter.
      /// </summary>
      public override bool DuplicateGroupIntegrationID(Guid groupID, string integrationID, out List<string> duplicateGroupNames)
      {
         // SetContext runs once, before the first attempt; the repeat after a bad token relies on
         // InitializeRemoteComponent(true) and does not call SetContext again.
         SetContext();
         // The result is kept in a local so the invalid-token branch can overwrite it; the value
         // from a rejected first attempt is never returned.
         bool Duplicate = DuplicateGroupIntegrationIDP(groupID, integrationID, out duplicateGroupNames);
         // InvalidToken is checked only after the call, so each attempt is judged after it has
         // run.
         if (InvalidToken())
         {
            // Passing true to InitializeRemoteComponent comes before the single repeat; the repeat
            // is not attempted without it.
            InitializeRemoteComponent(true);
            Duplicate = DuplicateGroupIntegrationIDP(groupID, integrationID, out duplicateGroupNames);
            // A second invalid token ends the method with an exception rather than a third
            // attempt, so at most two calls are made.
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Duplicate;
      }

      /// <summary>
      /// Uses the same one-repeat token check to fetch the SalesTerritoryList for userID;
      /// isManufacturer is passed unchanged to both attempts.
      /// </summary>
      public override SalesTerritoryList GetSalesTerritoriesForUser(Guid userID, bool isManufacturer)
      {

         SetContext();
         SalesTerritoryList Territories = GetSalesTerritoriesForUserP(userID, isManufacturer);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Territories = GetSalesTerritoriesForUserP(userID, isManufacturer);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Territories;
      }

      /// <summary>
      /// Fetches the combined TrainingAreaList; as in every token-checked method here, a rejected
      /// first result is replaced, never merged, by the second.
      /// </summary>
      public override TrainingAreaList GetTrainingDataCombined()
      {
         SetContext();
         TrainingAreaList Areas = GetTrainingDataCombinedP();
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Areas = GetTrainingDataCombinedP();
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Areas;
      }

      /// <summary>
      /// Same token-checked pattern as GetTrainingDataCombined, calling GetTrainingAreasP instead.
      /// </summary>
      public override TrainingAreaList GetTrainingAreas()
      {
         SetContext();
         TrainingAreaList Areas = GetTrainingAreasP();
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Areas = GetTrainingAreasP();
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Areas;
      }

      /// <summary>
      /// Both AreaID and CustomAreaID are forwarded unchanged to each attempt; how the two
      /// identifiers are combined is left to GetTrainingGroupsP.
      /// </summary>
      public override TrainingGroupList GetTrainingGroups(int AreaID, int CustomAreaID)
      {
         SetContext();
         TrainingGroupList Groups = GetTrainingGroupsP(AreaID, CustomAreaID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Groups = GetTrainingGroupsP(AreaID, CustomAreaID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Groups;
      }

      /// <summary>
      /// Mirrors GetTrainingGroups one level down, passing GroupID and CustomGroupID to
      /// GetTrainingLinksP on each attempt.
      /// </summary>
      public override TrainingLinkList GetTrainingLinks(int GroupID, int CustomGroupID)
      {
         SetContext();
         TrainingLinkList Links = GetTrainingLinksP(GroupID, CustomGroupID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Links = GetTrainingLinksP(GroupID, CustomGroupID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Links;
      }

      /// <summary>
      /// Returns the int produced by UpdateCustomTrainingAreaP; when the first attempt reports an
      /// invalid token, the call is issued a second time with the same Area object and only the
      /// second int is returned.
      /// </summary>
      public override int UpdateCustomTrainingArea(TrainingArea Area)
      {
         SetContext();
         int AreaID = UpdateCustomTrainingAreaP(Area);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            AreaID = UpdateCustomTrainingAreaP(Area);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return AreaID;
      }

      /// <summary>
      /// The group is saved under the area given by AreaID and CustomAreaID; the returned int comes
      /// from the last attempt made.
      /// </summary>
      public override int UpdateCustomTrainingGroup(int AreaID, int CustomAreaID, TrainingGroup Group)
      {
         SetContext();
         int GroupID = UpdateCustomTrainingGroupP(AreaID, CustomAreaID, Group);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            GroupID = UpdateCustomTrainingGroupP(AreaID, CustomAreaID, Group);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return GroupID;
      }

      /// <summary>
      /// Same two-attempt shape as UpdateCustomTrainingGroup, with GroupID and CustomGroupID naming
      /// the parent and the int result taken from the final attempt.
      /// </summary>
      public override int UpdateCustomTrainingLink(int GroupID, int CustomGroupID, TrainingLink Link)
      {
         SetContext();
         int LinkID = UpdateCustomTrainingLinkP(GroupID, CustomGroupID, Link);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            LinkID = UpdateCustomTrainingLinkP(GroupID, CustomGroupID, Link);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return LinkID;
      }

      /// <summary>
      /// Returns seven parallel out arrays by forwarding directly to m_oRemoteDataAccessSQL with no
      /// token check; the call is not repeated and a failure propagates unchanged.
      /// </summary>
      public override void GetPreferencesGlobalChanges(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated)
      {
         // Each out parameter is set to null before the forwarded call, which then receives all
         // seven as out arguments and assigns them.
         Configurators = null;
         PreferencesXML = null;
         GlobalChangesXML = null;
         GlobalSeriesChangesXML = null;
         PreferencesLastUpdated = null;
         GlobalChangesLastUpdated = null;
         GlobalSeriesChangesLastUpdated = null;
         m_oRemoteDataAccessSQL.GetPreferencesGlobalChanges(out Configurators, out PreferencesXML, out GlobalChangesXML, out GlobalSeriesChangesXML, out PreferencesLastUpdated, out GlobalChangesLastUpdated, out GlobalSeriesChangesLastUpdated);
      }

      /// <summary>
      /// Extends GetPreferencesGlobalChanges with two LCID arrays; only PreferencesLCIDS and
      /// GlobalChangesLCIDS are pre-set here, and all nine outputs come from the single forwarded
      /// call.
      /// </summary>
      public override void GetPreferencesGlobalChangesTranslation(out Guid[] Configurators, out string[] PreferencesXML,
         out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated,
         out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated, out int[] PreferencesLCIDS, out int[] GlobalChangesLCIDS)
      {
         PreferencesLCIDS = null;
         GlobalChangesLCIDS = null;
         m_oRemoteDataAccessSQL.GetPreferencesGlobalChangesTranslation(out Configurators, out PreferencesXML,
            out GlobalChangesXML, out GlobalSeriesChangesXML, out PreferencesLastUpdated,
            out GlobalChangesLastUpdated, out GlobalSeriesChangesLastUpdated, out PreferencesLCIDS, out GlobalChangesLCIDS);
      }

      /// <summary>
      /// Direct pass-through with no token check; LCID, isGlobalChange and configuratorGuid go
      /// unchanged to m_oRemoteDataAccessSQL and its string is returned as is.
      /// </summary>
      public override string GetTranslatedPrefsGlobalChanges(int LCID, bool isGlobalChange, Guid configuratorGuid)
      {
         return m_oRemoteDataAccessSQL.GetTranslatedPrefsGlobalChanges(LCID, isGlobalChange, configuratorGuid);
      }

      /// <summary>
      /// Direct pass-through returning the string m_oRemoteDataAccessSQL produces for ClientID,
      /// with no context setup or token handling.
      /// </summary>
      public override string GetClientsToReports(Guid ClientID)
      {
         return m_oRemoteDataAccessSQL.GetClientsToReports(ClientID);
      }

      /// <summary>
      /// Parameterless pass-through for the association setting; like the other direct calls, it
      /// skips SetContext and InvalidToken.
      /// </summary>
      public override string GetClientsToReportsAssociationSetting()
      {
         return m_oRemoteDataAccessSQL.GetClientsToReportsAssociationSetting();
      }

      /// <summary>
      /// Forwards the three flags and PKVendorID in the same order to m_oRemoteDataAccessSQL and
      /// returns its LoginSynchronizationCategories directly.
      /// </summary>
      public override LoginSynchronizationCategories GetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, int PKVendorID)
      {
         return m_oRemoteDataAccessSQL.GetLoginSynchronizationCategories(IsExternalUser, IsClientSync, IsOnlyClientSync, PKVendorID);
      }

      /// <summary>
      /// Direct pass-through returning the NameGUIDList from m_oRemoteDataAccessSQL.
      /// </summary>
      public override NameGUIDList GetLicensedApplications()
      {
         return m_oRemoteDataAccessSQL.GetLicensedApplications();
      }

      /// <summary>
      /// Direct pass-through returning the accessory-management list from m_oRemoteDataAccessSQL.
      /// </summary>
      public override List<AccessoryManagementInformation> GetAccessoryManagement()
      {
         return m_oRemoteDataAccessSQL.GetAccessoryManagement();
      }

      /// <summary>
      /// The parameterless overload forwards straight to m_oRemoteDataAccessSQL, unlike the
      /// filtered overload below, which uses the token check.
      /// </summary>
      public override DiscountCodeList GetDiscountCodes()
      {
         return m_oRemoteDataAccessSQL.GetDiscountCodes();
      }

      public override DiscountCodeList GetDiscountCodes(int brandID, DiscountCode.AutoGeneratedTypes autoGeneratedType)
      {
         SetContext();
         DiscountCodeList DiscountCodes = GetDiscountCodesP(brandID, autoGeneratedType);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            DiscountCodes = GetDiscountCodesP(brandID, autoGeneratedType);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return DiscountCodes;
      }

      /// <summary>
      /// Direct pass-through for a single brand's codes; this path has no SetContext or token
      /// check.
      /// </summary>
      public override DiscountCodeList GetDiscountCodesForBrand(int BrandID)
      {
         return m_oRemoteDataAccessSQL.GetDiscountCodesForBrand(BrandID);
      }

      /// <summary>
      /// Returns the price items for the given client and quote straight from
      /// m_oRemoteDataAccessSQL.
      /// </summary>
      public override CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID)
      {
         return m_oRemoteDataAccessSQL.GetQuoteCustomerPriceItems(clientID, quoteID);
      }

      /// <summary>
      /// Fetches every customer price item through the token-checked path; the list returned is
      /// from the last attempt made.
      /// </summary>
      public override CustomerPriceItemList GetAllCustomerPriceItems()
      {
         SetContext();
         CustomerPriceItemList CustomerPriceItems = GetAllCustomerPriceItemsP();
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            CustomerPriceItems = GetAllCustomerPriceItemsP();
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return CustomerPriceItems;
      }

      /// <summary>
      /// Looks up one item by itemID through the token-checked path; despite the local's plural
      /// name, it holds a single CustomerPriceItem.
      /// </summary>
      public override CustomerPriceItem GetCustomerPriceItem(int itemID)
      {
         SetContext();
         CustomerPriceItem CustomerPriceItems = GetCustomerPriceItemP(itemID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            CustomerPriceItems = GetCustomerPriceItemP(itemID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return CustomerPriceItems;
      }

      /// <summary>
      /// Saving goes directly to m_oRemoteDataAccessSQL and returns its bool, without the token
      /// check used by the reads above.
      /// </summary>
      public override bool SaveCustomerPriceItem(CustomerPriceItem item)
      {
         return m_oRemoteDataAccessSQL.SaveCustomerPriceItem(item);
      }

      /// <summary>
      /// Deletion by id is a direct, single call to m_oRemoteDataAccessSQL with no token check.
      /// </summary>
      public override void DeleteCustomerPriceItem(int itemToDelete)
      {
         m_oRemoteDataAccessSQL.DeleteCustomerPriceItem(itemToDelete);
      }

      /// <summary>
      /// Both results come back as out parameters; if the first attempt reports an invalid token,
      /// the second call overwrites fulfillmentType and isEligibleForWarranty, so the caller sees
      /// only the second attempt's values.
      /// </summary>
      public override void GetClientInstallWarrantyInfo(Guid clientID, out Int32 fulfillmentType, out bool isEligibleForWarranty)
      {
         SetContext();
         GetClientInstallWarrantyInfoP(clientID, out fulfillmentType, out isEligibleForWarranty);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            GetClientInstallWarrantyInfoP(clientID, out fulfillmentType, out isEligibleForWarranty);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }

      /// <summary>
      /// Reads raw results from m_oDataAccess as a Guid-to-byte[] dictionary and turns each byte
      /// array into an UpdatePKResult under the same Guid key; for example, two stored entries give
      /// a dictionary of two deserialized results.
      /// </summary>
      public override UpdatePKBusinessLogic.UpdatePKResultDictionary GetUpdatePKResultsForQuote(Guid QuoteID)
      {
         // This read goes to m_oDataAccess rather than m_oRemoteDataAccessSQL and runs without
         // SetContext or the token check.
         Dictionary<Guid, byte[]> Results = m_oDataAccess.GetUpdatePKResultsForQuote(QuoteID);
         UpdatePKBusinessLogic.UpdatePKResultDictionary ConvertedResults = new UpdatePKBusinessLogic.UpdatePKResultDictionary();
         // An empty dictionary from the store yields an empty UpdatePKResultDictionary, since the
         // loop body never runs.
         foreach (KeyValuePair<Guid, byte[]> Pair in Results)
         {
            // A new UpdatePKResult is created for each entry, so no two keys share one result
            // object.
            UpdatePKBusinessLogic.UpdatePKResult Result = new UpdatePKBusinessLogic.UpdatePKResult();
            // LoadBinarySerialization reads the bytes written by GetBinarySerialization in
            // SaveLineItemMasterUpdatePKResult, so the two methods must stay in step on the binary
            // format.
            Result.LoadBinarySerialization(Pair.Value);
            // Keys are copied from a Dictionary, so each Guid appears once in the source and Add
            // is called once per key.
            ConvertedResults.Add(Pair.Key, Result);
         }
         return ConvertedResults;
      }

      /// <summary>
      /// Direct pass-through to m_oDataAccess that records the Viewed flag for one line item
      /// master.
      /// </summary>
      public override void MarkLineItemMasterUpdatePKResultAsViewed(Guid LineItemMasterID, bool Viewed)
      {
         m_oDataAccess.MarkLineItemMasterUpdatePKResultAsViewed(LineItemMasterID, Viewed);
      }

      /// <summary>
      /// Serializes updateResult to bytes before storing, pairing with the LoadBinarySerialization
      /// read in GetUpdatePKResultsForQuote.
      /// </summary>
      public override void SaveLineItemMasterUpdatePKResult(Guid lineItemMasterID, UpdatePKBusinessLogic.UpdatePKResult updateResult, DateTime? generationTime = default(DateTime?))
      {
         // GetBinarySerialization is called on updateResult, so the method needs a non-null result
         // object.
         byte[] ResultAsBytes = updateResult.GetBinarySerialization();
         // generationTime defaults to null and is forwarded unchanged, so omitting it passes a
         // null DateTime? to m_oDataAccess.
         m_oDataAccess.SaveLineItemMasterUpdatePKResult(lineItemMasterID, ResultAsBytes, generationTime);
      }

      /// <summary>
      /// Takes a list of line item master ids and returns the reorder lines through the
      /// token-checked path; the same list instance is passed to both attempts.
      /// </summary>
      public override Quotation.LineItemMasterReorderLineList GetAllOtherReorderLinesForLineItemMaster(List<Guid> lineItemMasterIDs)
      {
         SetContext();
         Quotation.LineItemMasterReorderLineList ReorderLineList = GetAllOtherReorderLinesForLineItemMasterP(lineItemMasterIDs);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            ReorderLineList = GetAllOtherReorderLinesForLineItemMasterP(lineItemMasterIDs);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return ReorderLineList;
      }

      /// <summary>
      /// Direct read of the external quote data string from m_oDataAccess for QuoteID.
      /// </summary>
      public override string GetExternalQuoteData(Guid QuoteID)
      {
         return m_oDataAccess.GetExternalQuoteData(QuoteID);
      }

      /// <summary>
      /// Forwards the client id, the three charge amounts and installerType in their declared order
      /// to m_oRemoteDataAccessSQL in a single call.
      /// </summary>
      public override void SaveClientRecordsToProcess(Guid clientID, double dNewManufacturerCharge, double dNewDealerCharge, double dNewCustomerCharge, InstallationLineType installerType)
      {
         m_oRemoteDataAccessSQL.SaveClientRecordsToProcess(clientID, dNewManufacturerCharge, dNewDealerCharge, dNewCustomerCharge, installerType);
      }

      /// <summary>
      /// Saving a business segment is a direct call with no token check, while deleting one below
      /// goes through the token-checked path.
      /// </summary>
      public override void SaveBusinessSegment(BusinessSegment businessSegment)
      {
         m_oRemoteDataAccessSQL.SaveBusinessSegment(businessSegment);
      }

      /// <summary>
      /// Deletes by id; if the first attempt reports an invalid token, DeleteBusinessSegmentP is
      /// issued a second time with the same id after InitializeRemoteComponent(true).
      /// </summary>
      public override void DeleteBusinessSegment(int businessSegmentID)
      {
         SetContext();
         DeleteBusinessSegmentP(businessSegmentID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            DeleteBusinessSegmentP(businessSegmentID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }

      /// <summary>
      /// Same split as business segments: the save is forwarded directly, and the delete below is
      /// token-checked.
      /// </summary>
      public override void SaveOrderType(OrderType orderType)
      {
         m_oRemoteDataAccessSQL.SaveOrderType(orderType);
      }

      /// <summary>
      /// Deletes an order type by id, issuing DeleteOrderTypeP a second time after
      /// InitializeRemoteComponent(true) if the first attempt reports an invalid token.
      /// </summary>
      public override void DeleteOrderType(int orderTypeID)
      {
         SetContext();
         DeleteOrderTypeP(orderTypeID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            DeleteOrderTypeP(orderTypeID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }
      #endregion

      #region IUserManagementDataAccess Members

      public ReturnCodes UpdateUserRemotingOptions(Guid UserID, int RemoteServerID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ClientDataList GetClientInfo(Guid ClientID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public UserDataMgtList GetUserInfo(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ZALDETIA.AutoloaderLib.Shared.clsMachineList GetMachinesCorrespondingTo(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void InsertNewUser(UserDataMgt user, UserClientDataList ClientList)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void UpdateUsersToApps(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void DeleteClient(Guid ClientID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void DeleteUser(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ReturnCodes UpdateClient(ClientData client)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ReturnCodes UpdateUser(UserDataMgt user, UserDataMgt oldInfoUser, UserClientDataList ClientList)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ReturnCodes UpdateUser(UserDataMgt user)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ReturnCodes UpdateUserCacheOptions(Guid UserID, Guid MachineID, DataCacheOptions CacheOptions)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public DataCacheOptions GetUserCacheOptions(Guid UserID, Guid MachineID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public UserClientDataList GetClientList(Guid userID, bool isManufacturer)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, string UserNamePattern, string FullNamePattern, string CompanyNamePattern, Guid groupID, bool ActiveOnly)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public TwoStepCompanyDataList GetCompanyCorrespondingTo(Guid ClientID, bool isManufacturer)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public SalesRepList GetSalesRepCorrespondingTo(List<Guid> clients, bool isManufacturer)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ClientDataList GetClientCorrespondingTo(Guid clientID, bool skipUserToClientsFiltering)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ReturnCodes UpdateSelf(UserDataMgt user)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ClientDataList GetClientCorrespondingTo(System.Guid UserID, bool skipUserToClientsFiltering, string ClientNamePattern, string ClientNumberPattern)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public GroupDataList GetPossibleGroupsOf(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public bool IsUserNameExist(string userName)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public bool IsUserManager(UserDataMgt user)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public bool IsUserClientManager(UserDataMgt user)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void UpdatePassword(UserDataMgt user, int iUpdateExpirationDays, out byte[] salt)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public int GetEULAAcceptedVersion(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void UpdateEULAVersion(Guid userID, int acceptedVersion)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public bool GetAccessLock(UserDataMgt user)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void ReleaseAccessLock(UserDataMgt user)
      {
         throw new Exception("The method or operation is not implemented.");
      }



      public ReportList GetAllReports()
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public ReportList GetReportsForClient(System.Guid ClientID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public void SetReportsForClient(System.Guid ClientID, ReportList reports)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public WindowStoreDataList GetWindowStoreOptions(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public BusinessSegmentDataList GetBusinessSegmentOptions(Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }

      public DiscountInfoList GetDiscountsForClientLimitedInfo(Guid clientID)
      {
         throw new Exception("The method is not implemented.");
      }

      public UserDataMgtList GetSupportedUsersForUser(Guid userID, bool manufacturer)
      {
         throw new Exception("The method or operation is not implemented.");
      }
      public void SaveSupportedUsersForUser(List<Guid> supportedUsers, Guid userID)
      {
         throw new Exception("The method or operation is not implemented.");
      }


      #endregion



      /// <summary>
      /// Queues one e-mail for lineItemID; when the first attempt reports an invalid token,
      /// AddToEmailQueueP is called a second time with identical arguments, so what is queued after
      /// that second call depends on AddToEmailQueueP.
      /// </summary>
      public override void AddToEmailQueue(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText)
      {
         SetContext();
         AddToEmailQueueP(lineItemID, fromAddress, toAddresses, body, subject, calendarText);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            AddToEmailQueueP(lineItemID, fromAddress, toAddresses, body, subject, calendarText);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }

      #region ResourceScheduling methods

      /// <summary>
      /// Returns client rows as a DataTable, passing UserID, manufacturer and userContext unchanged
      /// to each attempt.
      /// </summary>
      public override DataTable GetClientInformation(Guid UserID, bool manufacturer, Int32 userContext)
      {
         SetContext();
         DataTable Clients = GetClientInformationP(UserID, manufacturer, userContext);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Clients = GetClientInformationP(UserID, manufacturer, userContext);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Clients;
      }

      /// <summary>
      /// Fetches the historical service table for one quote; compare FillHistoricalServiceTable,
      /// which fills a caller-supplied table instead of returning a new one.
      /// </summary>
      public override DataTable GetHistoricalServiceTable(Guid QuoteID)
      {
         SetContext();
         DataTable HistoricalProjectQuotes = GetHistoricalServiceTableP(QuoteID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            HistoricalProjectQuotes = GetHistoricalServiceTableP(QuoteID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return HistoricalProjectQuotes;
      }

      /// <summary>
      /// Returns the access check result from the last attempt made; an invalid token on both
      /// attempts throws rather than returning false.
      /// </summary>
      public override bool CheckUserAccessToResourceSchedules(Guid UserID)
      {
         SetContext();
         bool bCheck = CheckUserAccessToResourceSchedulesP(UserID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            bCheck = CheckUserAccessToResourceSchedulesP(UserID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return bCheck;
      }

      /// <summary>
      /// dateTimes is passed as the same list instance to both attempts, and the returned list
      /// comes only from the final attempt.
      /// </summary>
      public override List<DateTime> CheckUserAvailability(Guid userID, List<DateTime> dateTimes)
      {
         SetContext();
         List<DateTime> returnAppts = CheckUserAvailabilityP(userID, dateTimes);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            returnAppts = CheckUserAvailabilityP(userID, dateTimes);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return returnAppts;
      }

      /// <summary>
      /// resourceGroupID, allowExternalUsers and licenseID are forwarded unchanged to GetAllUsersP
      /// on each attempt.
      /// </summary>
      public override DataTable GetAllUsers(Int32 resourceGroupID, bool allowExternalUsers, Int32 licenseID)
      {
         SetContext();
         DataTable users = GetAllUsersP(resourceGroupID, allowExternalUsers, licenseID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            users = GetAllUsersP(resourceGroupID, allowExternalUsers, licenseID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return users;
      }

      /// <summary>
      /// Returns the cancellation-reason table for licenseID through the token-checked path.
      /// </summary>
      public override DataTable GetAppointmentCancellationReasons(int licenseID)
      {
         SetContext();
         DataTable Reasons = GetAppointmentCancellationReasonsP(licenseID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            Reasons = GetAppointmentCancellationReasonsP(licenseID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return Reasons;
      }

      /// <summary>
      /// The date range dtStart to dtEnd and iResourceGroupID go unchanged to
      /// GetAvailableSchedulePercentagesP, which produces the DateStyle list.
      /// </summary>
      public override List<DateStyle> GetAvailableSchedulePercentages(DateTime dtStart, DateTime dtEnd, int iResourceGroupID)
      {
         SetContext();
         List<DateStyle> datesStyles = GetAvailableSchedulePercentagesP(dtStart, dtEnd, iResourceGroupID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            datesStyles = GetAvailableSchedulePercentagesP(dtStart, dtEnd, iResourceGroupID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return datesStyles;
      }

      /// <summary>
      /// Returns the ContactObject list for one resource group, refetched once after a rejected
      /// token.
      /// </summary>
      public override List<ContactObject> GetContactsForResourceGroup(int iResourceGroupID)
      {
         SetContext();
         List<ContactObject> contacts = GetContactsForResourceGroupP(iResourceGroupID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            contacts = GetContactsForResourceGroupP(iResourceGroupID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return contacts;
      }

      /// <summary>
      /// Appointments are identified by a string id here, not a Guid, and the same string is passed
      /// to both attempts.
      /// </summary>
      public override void DeleteAppointment(string AppointmentID)
      {
         SetContext();
         DeleteAppointmentP(AppointmentID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            DeleteAppointmentP(AppointmentID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }

      /// <summary>
      /// Calls DeleteResouceGroupP, spelled that way, with the whole ResourceGroup object; the same
      /// object is passed to the second attempt if there is one.
      /// </summary>
      public override void DeleteResourceGroup(ResourceGroup oGroup)
      {
         SetContext();
         DeleteResouceGroupP(oGroup);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            DeleteResouceGroupP(oGroup);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }

      /// <summary>
      /// HistoricalInfo is passed by ref, so the second attempt receives whatever table the first
      /// left in that variable, and the caller's variable holds the table as it stands after the
      /// last call.
      /// </summary>
      public override void FillHistoricalServiceTable(Guid QuoteID, ref DataTable HistoricalInfo)
      {
         SetContext();
         FillHistoricalServiceTableP(QuoteID, ref HistoricalInfo);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            FillHistoricalServiceTableP(QuoteID, ref HistoricalInfo);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
      }

      /// <summary>
      /// Returns line item information for QuoteID under UserContext; the list from a rejected
      /// first attempt is dropped.
      /// </summary>
      public override List<LineItemInformation> GetLineItemsForQuote(Guid QuoteID, Int32 UserContext)
      {
         SetContext();
         List<LineItemInformation> lineItemInfo = GetLineItemsForQuoteP(QuoteID, UserContext);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            lineItemInfo = GetLineItemsForQuoteP(QuoteID, UserContext);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return lineItemInfo;
      }

      /// <summary>
      /// Looks up service information from an AppointmentObject rather than an id;
      /// GetServiceInfoForQuote does the same from a quote id.
      /// </summary>
      public override ServiceInformation GetServiceInfoForAppointment(AppointmentObject Appointment, Int32 userContext)
      {
         SetContext();
         ServiceInformation srvInfo = GetServiceInfoForAppointmentP(Appointment, userContext);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            srvInfo = GetServiceInfoForAppointmentP(Appointment, userContext);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return srvInfo;
      }

      /// <summary>
      /// Quote-id counterpart of GetServiceInfoForAppointment, using the same token-checked path
      /// and userContext forwarding.
      /// </summary>
      public override ServiceInformation GetServiceInfoForQuote(Guid QuoteID, Int32 userContext)
      {
         SetContext();
         ServiceInformation srvInfo = GetServiceInfoForQuoteP(QuoteID, userContext);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            srvInfo = GetServiceInfoForQuoteP(QuoteID, userContext);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return srvInfo;
      }

      /// <summary>
      /// All search criteria travel in one AppointmentSearchFilter object, passed as the same
      /// instance to both attempts.
      /// </summary>
      public override DataTable GetServiceQuoteSearchResults(AppointmentSearchFilter SearchParameters)
      {
         SetContext();
         DataTable statusAndServiceQuote = GetServiceQuoteSearchResultsP(SearchParameters);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            statusAndServiceQuote = GetServiceQuoteSearchResultsP(SearchParameters);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return statusAndServiceQuote;
      }

      /// <summary>
      /// Returns contacts that can be scheduled under licenseID; GetContactsForResourceGroup is the
      /// per-group counterpart.
      /// </summary>
      public override List<ContactObject> GetSchedulableUsers(int licenseID)
      {
         SetContext();
         List<ContactObject> contacts = GetSchedulableUsersP(licenseID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            contacts = GetSchedulableUsersP(licenseID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return contacts;
      }

      /// <summary>
      /// Returns one group's schedule rows for dtDate, through the same one-repeat token check as
      /// the other scheduling reads.
      /// </summary>
      public override DataTable GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID)
      {
         SetContext();
         DataTable scheduleInfo = GetScheduleInfoForGroupByDateP(dtDate, iResourceGroupID);
         if (InvalidToken())
         {
            InitializeRemoteComponent(true);
            scheduleInfo = GetScheduleInfoForGroupByDateP(dtDate, iResourceGroupID);
            if (InvalidToken())
               throw CommonFunctions.CreateInvalidTokenMessageException();
         }
         return scheduleInfo;
      }

      #endregion
   }

}
