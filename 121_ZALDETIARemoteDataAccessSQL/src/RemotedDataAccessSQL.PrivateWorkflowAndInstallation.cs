/*
 * Adapts typed business objects to the byte-array interface of the shared m_oDataAccess object.
 * Outgoing objects and integer ID lists are turned into binary serializations, and returned bytes
 * are loaded into newly created objects. For most reads, a null or zero-length reply leaves the
 * new object or list empty, so callers get an empty result rather than null. The installer-charge,
 * pay-term and attachment lookups return null instead. Saves and deletes send a whole serialized
 * object or collection in one call, and SaveQuoteWFInfoP copies the saved tasks and task links
 * back into the caller's object. None of the methods depends on another having been called first.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System.Data.SqlClient;
using System.Data.Sql;
using WeltaRia;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Runtime.InteropServices;
using WeltaRia.WebCommon;
using ZALDETIA.UserManagement;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemotedDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL, ZALDETIA.UserManagement.IUserManagementDataAccess
	{
        #region Installation Charge related methods
        /// <summary>
        /// The license, filtering flag, client and name arguments are forwarded unchanged. When the
        /// reply carries no bytes, the new InstallationChargeList is returned unloaded, so callers
        /// can iterate it without a null check.
        /// </summary>
        private InstallationChargeList GetInstallationChargesAllP(int licenseID, bool useLicenseFiltering, Guid? clientID, string chargeName)
        {
            InstallationChargeList oInstallationChargeList = new InstallationChargeList();
            byte[] oData = m_oDataAccess.GetInstallationChargesAll(licenseID, useLicenseFiltering, clientID, chargeName);
            // Both checks are needed: LoadBinarySerialization is only reached with at least one
            // byte, so a null reply and a zero-length reply both leave the list empty.
            if (oData != null && oData.Length > 0)
            {
                oInstallationChargeList.LoadBinarySerialization(oData);
            }

            return oInstallationChargeList;
        }

        /// <summary>
        /// loadCharges is forwarded as it is. The list is filled from whatever bytes come back, and
        /// a reply with no bytes gives an empty InstallationCategoryList.
        /// </summary>
        private InstallationCategoryList GetInstallationCategoriesP(bool loadCharges, int licenseID, bool useLicenseFiltering, Guid? clientID, string categoryName)
        {
            InstallationCategoryList oInstallationCategoryList = new InstallationCategoryList();
            byte[] oData = m_oDataAccess.GetInstallationCategories(loadCharges, licenseID, useLicenseFiltering, clientID, categoryName);
            if (oData != null && oData.Length > 0)
            {
                oInstallationCategoryList.LoadBinarySerialization(oData);
            }
            return oInstallationCategoryList;
        }

        /// <summary>
        /// Serializes the full list of categories to delete and sends it in one call. Nothing is
        /// returned, so the caller gets no count of removed rows.
        /// </summary>
        private void InstallationCategoriesDeleteP(InstallationCategoryList deletedCategories)
        {
            byte[] oData = deletedCategories.GetBinarySerialization();
            m_oDataAccess.InstallationCategoriesDelete(oData);
        }

        /// <summary>
        /// The whole category list goes out as one binary payload. The reply is not read, so values
        /// the data-access side assigns are not copied back into installCategories.
        /// </summary>
        private void SaveInstallationCategoryListP(InstallationCategoryList installCategories)
        {
            byte[] oData = installCategories.GetBinarySerialization();
            m_oDataAccess.SaveInstallationCategoryList(oData);
        }

        /// <summary>
        /// Unlike most members in this part, this method and SaveInstallationChargesP are public,
        /// so code outside the class can call them. Each one serializes the entire list and sends
        /// it in one call.
        /// </summary>
        public void DeleteInstallationChargesP(InstallationChargeList deletedCharges)
        {
            byte[] oData = deletedCharges.GetBinarySerialization();
            m_oDataAccess.DeleteInstallationCharges(oData);
        }

        public void SaveInstallationChargesP(InstallationChargeList installCharges)
        {
            // No reply is read, so the charges in installCharges keep the values they had before
            // the save.
            byte[] oData = installCharges.GetBinarySerialization();
            m_oDataAccess.SaveInstallationCharges(oData);
        }
        #endregion

        //check if the pricing has been adjusted during quote update
        private bool WorkOrderPricingAdjustedP(Guid LineItemID, double Price)
        {
            // Returns the data-access result for this line item and price directly, with no
            // caching or further checks.
            return m_oDataAccess.WorkOrderPricingAdjusted(LineItemID, Price);
        }

        //get all sales territories
        private SalesTerritoryList GetSalesTerritoriesP()
        {
            // An empty reply leaves the new SalesTerritoryList empty rather than null.
            SalesTerritoryList oSalesTerritories = new SalesTerritoryList();
            byte[] oData = m_oDataAccess.GetSalesTerritories();
            if (oData != null && oData.Length > 0)
            {
                oSalesTerritories.LoadBinarySerialization(oData);
            }

            return oSalesTerritories;
        }

        /// <summary>
        /// GeneratePOs and QuoteID are forwarded unchanged. The returned bytes fill a
        /// DealerVendorPOList, which stays empty when the reply has no bytes.
        /// </summary>
        private DealerVendorPOList GetDealerVendorPODataP(bool GeneratePOs, Guid QuoteID, List<int> ids)
        {
            DealerVendorPOList list = new DealerVendorPOList();
            // The true flag is passed to every GetIntBinarySerialization call in this part.
            // GetLicenseIDsForUserP decodes integer replies with LoadIntBinarySerialization using
            // the same flag.
            byte[] idBinarySerialization = BaseSerializationHelper.GetIntBinarySerialization(ids, true);

            byte[] response = m_oDataAccess.GetDealerVendorPOData(GeneratePOs, QuoteID, idBinarySerialization);

            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private WorkflowStatusList LoadWorkflowStatusP()
        {
            // Returns an empty WorkflowStatusList when the reply has no bytes.
            WorkflowStatusList list = new WorkflowStatusList();
            byte[] response = m_oDataAccess.LoadWorkflowStatus();
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        /// <summary>
        /// Produces a WorkflowGrpList, which is a different type from the WorkflowGroupList
        /// returned by GetAllWorkflowGroupsP. Callers must not treat the two results as
        /// interchangeable.
        /// </summary>
        private WorkflowGrpList LoadWorkflowGroupP()
        {
            WorkflowGrpList list = new WorkflowGrpList();
            byte[] response = m_oDataAccess.LoadWorkflowGroup();
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private Guid LoadEnvironmentInfoP()
        {
            // The Guid.Empty initializer is overwritten by the call's result on the next step, so
            // the returned value is exactly what LoadEnvironmentInfo gives back.
            Guid environmentID = Guid.Empty;

            environmentID = m_oDataAccess.LoadEnvironmentInfo();

            return environmentID;
        }

        /// <summary>
        /// Serializes the attachment and sends it. On a non-empty reply, the reply is loaded into
        /// the same Attachment instance, so the caller's object changes in place.
        /// </summary>
        private byte[] FillQuoteAttachmentDataP(ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase Attachment)
        {
            byte[] response = m_oDataAccess.FillQuoteAttachmentData(Attachment.GetBinarySerialization());
            if (response != null && response.Length > 0)
            {
                Attachment.LoadBinarySerialization(response);
                // The value returned is the AttachmentData property after the reply has been
                // loaded into Attachment.
                return Attachment.AttachmentData;
            }
            // A null or empty reply returns null and leaves Attachment untouched, so a null result
            // means no data came back.
            return null;
        }

        #region WorkFlow
        private WorkflowList GetAllWorkflowsP(bool bCustomProcess)
        {
            // bCustomProcess is passed through. An empty reply yields an empty WorkflowList.
            WorkflowList list = new WorkflowList();
            byte[] response = m_oDataAccess.GetAllWorkflows(bCustomProcess);
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private Workflow GetWorkflowP(int workflowID)
        {
            // When the reply has no bytes, the result is a default-constructed Workflow, not null.
            // Callers that need to detect a missing workflow must inspect its fields.
            Workflow oWorkflow = new Workflow();
            byte[] response = m_oDataAccess.GetWorkflow(workflowID);
            if (response != null && response.Length > 0)
                oWorkflow.LoadBinarySerialization(response);
            return oWorkflow;
        }

        private int SaveWorkflowP(Workflow oWorkflow)
        {
            // The int comes straight from SaveWorkflow. oWorkflow is not updated with it here, so
            // a caller that needs the returned value must copy it over itself.
            return m_oDataAccess.SaveWorkflow(oWorkflow.GetBinarySerialization());
        }

        private bool DeleteWorkflowP(int iWorkflowID)
        {
            // Returns the data-access result unchanged.
            return m_oDataAccess.DeleteWorkflow(iWorkflowID);
        }

        private TaskList GetAllTasksP(bool customProcess)
        {
            TaskList list = new TaskList();
            // An empty reply gives an empty TaskList.
            byte[] response = m_oDataAccess.GetAllTasks(customProcess);
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private int SaveTaskP(Task OTask)
        {
            // Returns SaveTask's int as it is. OTask is not refreshed from the save.
            return m_oDataAccess.SaveTask(OTask.GetBinarySerialization());
        }

        private WorkflowGroupList GetAllWorkflowGroupsP()
        {
            // An empty reply gives an empty WorkflowGroupList.
            WorkflowGroupList list = new WorkflowGroupList();
            byte[] response = m_oDataAccess.GetAllWorkflowGroups();
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private WorkflowGroup GetWorkflowGroupP(int groupID)
        {
            // A reply with no bytes yields a default WorkflowGroup rather than null.
            WorkflowGroup oGroup = new WorkflowGroup();
            byte[] response = m_oDataAccess.GetWorkflowGroup(groupID);
            if (response != null && response.Length > 0)
                oGroup.LoadBinarySerialization(response);
            return oGroup;
        }

        private int SaveWorkflowGroupP(WorkflowGroup oGroup)
        {
            // Returns SaveWorkflowGroup's int. oGroup itself is left unchanged.
            return m_oDataAccess.SaveWorkflowGroup(oGroup.GetBinarySerialization());
        }

        private int GetCountTasksWithWorkflowGroupP(int groupID)
        {
            // The count comes from its own call. Nothing here links it to DeleteWorkflowGroupP, so
            // checking the count and then deleting takes two independent calls.
            return m_oDataAccess.GetCountTasksWithWorkflowGroup(groupID);
        }

        private int GetCountTasksWithTaskIDP(int taskID)
        {
            // Like the group count above, this is a separate call from DeleteTaskP.
            return m_oDataAccess.GetCountTasksWithTaskID(taskID);
        }

        private bool DeleteWorkflowGroupP(int groupID)
        {
            // Returns the data-access result unchanged.
            return m_oDataAccess.DeleteWorkflowGroup(groupID);
        }

        private bool DeleteTaskP(int taskID)
        {
            return m_oDataAccess.DeleteTask(taskID);
        }

        private Workflow FindWorkflowP(QuoteWFInfo oQuote)
        {
            // Sends the serialized quote workflow info and loads the reply into a new Workflow. An
            // empty reply returns that default Workflow, not null.
            Workflow oWorkflow = new Workflow();
            byte[] response = m_oDataAccess.FindWorkflow(oQuote.GetBinarySerialization());
            if (response != null && response.Length > 0)
                oWorkflow.LoadBinarySerialization(response);
            return oWorkflow;
        }

        private bool SaveQuoteWFInfoP(QuoteWFInfo oQuote)
        {
            // oQuoteData is passed by ref, so SaveQuoteWFInfo can replace it with a new
            // serialization, which is read below.
            byte[] oQuoteData = oQuote.GetBinarySerialization();
            bool response = m_oDataAccess.SaveQuoteWFInfo(ref oQuoteData);
            // The reply is deserialized only when the result is true. On false, oQuote is left
            // exactly as the caller passed it.
            if (response)
            {
                QuoteWFInfo oTempQuote = new QuoteWFInfo();
                oTempQuote.LoadBinarySerialization(oQuoteData);
                // Tasks and TaskLinks are cleared and then refilled from the reply, so they match
                // the saved state. Every other field of oQuote keeps its value from before the
                // save. Example: three local tasks and a reply holding four leave oQuote with the
                // reply's four.
                oQuote.Tasks.Clear();
                oQuote.TaskLinks.Clear();
                oQuote.Tasks.AddRange(oTempQuote.Tasks);
                oQuote.TaskLinks.AddRange(oTempQuote.TaskLinks);
            }
            return response;
        }

        private bool DeleteQuoteWFInfoP(Guid quoteID)
        {
            // Returns the data-access result unchanged.
            return m_oDataAccess.DeleteQuoteWFInfo(quoteID);
        }

        private QuoteWFInfoList GetAllQuoteWFInfosP()
        {
            // An empty reply gives an empty QuoteWFInfoList.
            QuoteWFInfoList list = new QuoteWFInfoList();
            byte[] response = m_oDataAccess.GetAllQuoteWFInfos();
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private QuoteWFInfoList GetQuoteWFInfosForUserP(Guid userID, bool manufacturer, int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption)
        {
            QuoteWFInfoList list = new QuoteWFInfoList();
            // The paging and sort arguments are forwarded untouched. iStartIndex and iPageLength
            // are not checked or adjusted here.
            byte[] response = m_oDataAccess.GetQuoteWFInfosForUser(userID, manufacturer, iStartIndex, iPageLength, eOption);
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private QuoteTaskList GetQuoteTasksForUserP(Guid userID, bool manufacturer, List<int> groupIDs, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption)
        {
            QuoteTaskList list = new QuoteTaskList();
            // groupIDBytes is reused. It first holds the serialized group IDs and is then
            // overwritten with the reply, and that reply is what gets loaded into the list.
            byte[] groupIDBytes = BaseSerializationHelper.GetIntBinarySerialization(groupIDs, true);
            groupIDBytes = m_oDataAccess.GetQuoteTasksForUser(userID, manufacturer, groupIDBytes, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption);
            if (groupIDBytes != null && groupIDBytes.Length > 0)
                list.LoadBinarySerialization(groupIDBytes);
            return list;
        }

        private QuoteTaskList GetCustomProcessQuoteTasksForUserP(Guid userID, bool manufacturer, List<int> groupIDs, List<int> brandIDs, List<int> salesTerritories)
        {
            QuoteTaskList list = new QuoteTaskList();
            // The three ID lists are serialized separately and sent as three payloads, each with
            // the same flag. The reply again replaces groupIDBytes before loading.
            byte[] groupIDBytes = BaseSerializationHelper.GetIntBinarySerialization(groupIDs, true);
            byte[] brandIDBytes = BaseSerializationHelper.GetIntBinarySerialization(brandIDs, true);
            byte[] salesTerritoryBytes = BaseSerializationHelper.GetIntBinarySerialization(salesTerritories, true);
            groupIDBytes = m_oDataAccess.GetCustomProcessQuoteTasksForUser(userID, manufacturer, groupIDBytes, brandIDBytes, salesTerritoryBytes);
            if (groupIDBytes != null && groupIDBytes.Length > 0)
                list.LoadBinarySerialization(groupIDBytes);
            return list;
        }

        private WorkflowTaskList GetCustomProcessTasksForUserP(Guid userID, bool manufacturer, List<int> groupIDs)
        {
            WorkflowTaskList list = new WorkflowTaskList();
            // Same reuse of groupIDBytes as above. The reply fills a WorkflowTaskList, which stays
            // empty when the reply has no bytes.
            byte[] groupIDBytes = BaseSerializationHelper.GetIntBinarySerialization(groupIDs, true);
            groupIDBytes = m_oDataAccess.GetCustomProcessTasksForUser(userID, manufacturer, groupIDBytes);
            if (groupIDBytes != null && groupIDBytes.Length > 0)
                list.LoadBinarySerialization(groupIDBytes);
            return list;
        }

        private NotificationList GetNotificationsForUserP(Guid userID, bool manufacturer)
        {
            // An empty reply gives an empty NotificationList.
            NotificationList list = new NotificationList();
            byte[] response = m_oDataAccess.GetNotificationsForUser(userID, manufacturer);
            if (response != null && response.Length > 0)
                list.LoadBinarySerialization(response);
            return list;
        }

        private int GetNotificationsCountForUserP(Guid userID, bool manufacturer)
        {
            // A separate call that returns only the count, so no notification list is
            // deserialized.
            return m_oDataAccess.GetNotificationsCountForUser(userID, manufacturer);
        }

        private QuoteWFInfo GetQuoteWFInfoP(Guid quoteID)
        {
            // A reply with no bytes returns a default QuoteWFInfo rather than null.
            QuoteWFInfo wfinfo = new QuoteWFInfo();
            byte[] response = m_oDataAccess.GetQuoteWFInfo(quoteID);
            if (response != null && response.Length > 0)
                wfinfo.LoadBinarySerialization(response);
            return wfinfo;
        }


        private bool SaveWorkflowUnavailableDatesP(List<DateTime> alDates, int licenseID)
        {
            // The dates are written as one generic list with SerializationWriter. The bytes from
            // ReturnData with false are then sent along with licenseID, and the bool result is
            // passed back.
            SerializationWriter writer = new SerializationWriter();
            writer.Write<DateTime>(alDates);
            return m_oDataAccess.SaveWorkflowUnavailableDates(SerializationWriter.ReturnData(writer, false), licenseID);
        }

        private List<DateTime> GetWorkflowUnavailableDatesP(int licenseID)
        {
            // Starts with an empty list, so a reply with no bytes returns an empty list instead of
            // null.
            List<DateTime> alResponse = new List<DateTime>();
            byte[] response = m_oDataAccess.GetWorkflowUnavailableDates(licenseID);
            if (response != null && response.Length > 0)
            {
                // SerializationReader.ReadList<DateTime> reads back the list written by the writer
                // in SaveWorkflowUnavailableDatesP, and its result replaces the empty starting
                // list.
                SerializationReader reader = new SerializationReader(response);
                alResponse = reader.ReadList<DateTime>();
            }
            return alResponse;
        }
        #endregion WorkFlow

        //get all the license IDs for the user
        private List<int> GetLicenseIDsForUserP(Guid userID, string applicationName)
        {
            // The reply is decoded with LoadIntBinarySerialization using the true flag. An empty
            // reply keeps the new empty list.
            List<int> Licenses = new List<int>();

            byte[] response = m_oDataAccess.GetLicenseIDsForUser(userID, applicationName);
            if (response != null && response.Length > 0)
            {
                Licenses = BaseSerializationHelper.LoadIntBinarySerialization(response, true);
            }

            return Licenses;
        }

        private int GetLicenseIDForClientP(Guid clientID, string applicationName)
        {
            // Returns the data-access int unchanged.
            return m_oDataAccess.GetLicenseIDForClient(clientID, applicationName);
        }

        //get PO line item status codes
        private ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOLineItemStatusCodesP()
        {
            // An empty reply gives an empty POLineItemStatusCodeList.
            ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList POStatusCodes = new ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList();
            byte[] response = m_oDataAccess.GetPOLineItemStatusCodes();
            if (response != null && response.Length > 0)
            {
                POStatusCodes.LoadBinarySerialization(response);
            }

            return POStatusCodes;
        }

        //get PO Header status codes
        private ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOHeaderStatusCodesP()
        {
            // Header status codes are loaded into the same POLineItemStatusCodeList type used for
            // line-item codes, so both calls produce the same list shape.
            ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList POStatusCodes = new ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList();
            byte[] response = m_oDataAccess.GetPOHeaderStatusCodes();
            if (response != null && response.Length > 0)
            {
                POStatusCodes.LoadBinarySerialization(response);
            }

            return POStatusCodes;
        }

        private string GetDealerVendorNameP(int VendorID)
        {
            // Returns the data-access string as it is. No default is substituted here.
            return m_oDataAccess.GetDealerVendorName(VendorID);
        }

        private string GetGroupNameForUserP(Guid UserID)
        {
            // Returns the data-access string unchanged.
            return m_oDataAccess.GetGroupNameForUser(UserID);
        }

        private string GetGroupNameP(Guid GroupID)
        {
            // Returns the data-access string unchanged.
            return m_oDataAccess.GetGroupName(GroupID);
        }

        //save dealer vendor settings
        private void SaveUserVendorSettingsP(DealerVendorDefinition dealerVendor)
        {
            // Serializes the whole DealerVendorDefinition in one call. No reply is read back into
            // dealerVendor.
            m_oDataAccess.SaveUserVendorSettings(dealerVendor.GetBinarySerialization());
        }

        #region Installer Methods
        private bool GetWhetherClientAssociatedWithInstallerP(Guid gClientID)
        {
            // Returns the data-access bool unchanged.
            return m_oDataAccess.GetWhetherClientAssociatedWithInstaller(gClientID);
        }

        private ClientInstallersList GetInstallerClientChargesP(Guid gClientID)
        {
            // Starts as null and is created only when bytes arrive. Unlike most list getters here,
            // a caller gets null rather than an empty list when there is no data.
            ClientInstallersList clientInstallers = null;
            byte[] oData = m_oDataAccess.GetInstallerClientCharges(gClientID);
            if (oData != null && oData.Length > 0)
            {
                clientInstallers = new ClientInstallersList();
                clientInstallers.LoadBinarySerialization(oData);
            }

            return clientInstallers;
        }
        #endregion

        #region Client Methods
        private int GetClientInstallationP(Guid gClientID)
        {
            // Returns the data-access int unchanged.
            return m_oDataAccess.GetClientInstallation(gClientID);
        }

        //get list of shipping methods
        private ShippingMethodList GetShippingMethodsP(Guid? ClientShippingID, bool OnlyVisibleToConsumer)
        {
            // The nullable ClientShippingID and the visibility flag are forwarded as they are. An
            // empty reply gives an empty list.
            ShippingMethodList ShippingMethods = new ShippingMethodList();
            byte[] response = m_oDataAccess.GetShippingMethods(ClientShippingID, OnlyVisibleToConsumer);
            if (response != null && response.Length > 0)
            {
                ShippingMethods.LoadBinarySerialization(response);
            }
            return ShippingMethods;
        }

        //get the default shipping method
        private Guid GetDefaultShippingMethodP(Guid ShippingID)
        {
            // Returns the Guid from the data-access call unchanged.
            return m_oDataAccess.GetDefaultShippingMethod(ShippingID);
        }

        //get list of shipping branches
        private ShippingBranchList GetShippingBranchesP()
        {
            // An empty reply gives an empty ShippingBranchList.
            ShippingBranchList ShippingBranches = new ShippingBranchList();
            byte[] response = m_oDataAccess.GetShippingBranches();
            if (response != null && response.Length > 0)
            {
                ShippingBranches.LoadBinarySerialization(response);
            }
            return ShippingBranches;
        }

        //get list of sales people
        private SalesRepList GetSalesPeopleP(Guid? ClientID)
        {
            SalesRepList SalesPeople = new SalesRepList();
            // ClientID is nullable but is compared only with Guid.Empty. Guid.Empty skips the call
            // and returns the empty list. A null ClientID is not equal to Guid.Empty, so it is
            // passed on to GetSalesPeople.
            if (ClientID != Guid.Empty)
            {
                byte[] response = m_oDataAccess.GetSalesPeople(ClientID);
                if (response != null && response.Length > 0)
                {
                    SalesPeople.LoadBinarySerialization(response);
                }
            }

            return SalesPeople;
        }

        //get shipping zone list
        private ShippingZoneList GetShippingZoneListP()
        {
            // An empty reply gives an empty ShippingZoneList.
            ShippingZoneList SZones = new ShippingZoneList();
            byte[] response = m_oDataAccess.GetShippingZoneList();
            if (response != null && response.Length > 0)
            {
                SZones.LoadBinarySerialization(response);
            }
            return SZones;
        }

        private QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFieldsP(bool InternalUser, bool EditMode)
        {
            // Both flags are forwarded unchanged. An empty reply gives an empty
            // QuoteHeaderExpandableFieldList.
            QuoteHeaderExpandableFieldList list = new QuoteHeaderExpandableFieldList();
            byte[] data = m_oDataAccess.GetQuoteHeaderExpandableFields(InternalUser, EditMode);
            if (data != null && data.Length > 0)
            {
                list.LoadBinarySerialization(data);
            }
            return list;
        }

        //get pay terms
        private PayTerms GetPayTermP(Guid PayTermsID)
        {
            // Returns null when the reply is empty. A PayTerms object is created only once there
            // are bytes to load.
            PayTerms terms = null;
            byte[] response = m_oDataAccess.GetPayTerm(PayTermsID);

            if (response != null && response.Length > 0)
            {
                terms = new PayTerms();
                terms.LoadBinarySerialization(response);
            }
            return terms;
        }

        private PayTerms GetPayTermByCodeP(string payTermsCode)
        {
            // Follows the same null-on-empty rule as GetPayTermP, but is keyed by code instead of
            // ID.
            PayTerms terms = null;
            byte[] response = m_oDataAccess.GetPayTermByCode(payTermsCode);

            if (response != null && response.Length > 0)
            {
                terms = new PayTerms();
                terms.LoadBinarySerialization(response);
            }
            return terms;
        }
        //get paymenttermlist
        private PayTermsList GetPayTermsP(Guid? ClientID)
        {
            // This list form returns an empty PayTermsList rather than null, unlike the
            // single-term lookups around it.
            PayTermsList terms = new PayTermsList();
            byte[] response = m_oDataAccess.GetPayTerms(ClientID);

            if (response != null && response.Length > 0)
            {
                terms.LoadBinarySerialization(response);
            }
            return terms;
        }

        //get payment terms that are unique to the client shipping address
        private PayTerms GetPayTermsForClientShipAddressP(Guid ClientShipAddressID)
        {
            PayTerms Terms = null;
            // Guid.Empty skips the data-access call and returns null, which is the same result a
            // caller gets for an empty reply.
            if (ClientShipAddressID != Guid.Empty)
            {
                byte[] response = m_oDataAccess.GetPayTermsForClientShipAddress(ClientShipAddressID);
                if (response != null && response.Length > 0)
                {
                    Terms = new PayTerms();
                    Terms.LoadBinarySerialization(response);
                }
            }
            return Terms;
        }

        private BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableDataP(Guid ClientID, Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, int QuotePromotionID)
        {
            BaseQuoteHeaderAvailableData AvailableData = new BaseQuoteHeaderAvailableData();
            // All six arguments, including discountDate and QuotePromotionID, are forwarded
            // unchanged.
            byte[] response = m_oDataAccess.GetBaseQuoteHeaderAvailableData(ClientID, ClientShippingAddressID, IsManufacturer, HaveQuote, discountDate, QuotePromotionID);
            if (response != null && response.Length > 0)
            {
                AvailableData.LoadBinarySerialization(response);
            }
            else
            {
                // This is the only method here with an else branch for an empty reply. Callers get
                // an object prepared by CreateEmptyLists even when no bytes came back.
                AvailableData.CreateEmptyLists();
            }
            return AvailableData;
        }

        private string GetPromotionNameP(int PromotionID)
        {
            // Returns the data-access string unchanged.
            return m_oDataAccess.GetPromotionName(PromotionID);
        }

        private ClientDataLimitedList GetPromotionClientListP(int PromotionID)
        {
            // An empty reply gives an empty ClientDataLimitedList.
            ClientDataLimitedList response = new ClientDataLimitedList();
            byte[] clientlist = m_oDataAccess.GetPromotionClientList(PromotionID);
            if (clientlist != null && clientlist.Length > 0)
            {
                response.LoadBinarySerialization(clientlist);
            }
            return response;
        }

        private int GetClientsForUserCountP(Guid UserID, bool Manufacturer)
        {
            // Returns the data-access count unchanged.
            return m_oDataAccess.GetClientsForUserCount(UserID, Manufacturer);
        }

        private void GetClientInformationForUserInfoFileP(Guid UserID, bool IsInternalUser, bool LoadClientsOnDemand, out int ClientCount, out string ClientName, out string BillCity, out string BillState, out string BillPhone)
        {
            // A pure pass-through: each out value is whatever GetClientInformationForUserInfoFile
            // assigns, and nothing is defaulted here.
            m_oDataAccess.GetClientInformationForUserInfoFile(UserID, IsInternalUser,
                LoadClientsOnDemand, out ClientCount, out ClientName, out BillCity,
                out BillState, out BillPhone);
        }

        private NameGUID GetLimitedClientInfoP(Guid clientID)
        {
            // A reply with no bytes returns a default NameGUID rather than null.
            NameGUID clientInfo = new NameGUID();
            byte[] response = m_oDataAccess.GetLimitedClientInfo(clientID);
            if (response != null && response.Length > 0)
            {
                clientInfo.LoadBinarySerialization(response);
            }
            return clientInfo;
        }

        private string GetClientNameP(Guid ClientID)
        {
            // Returns the data-access string unchanged.
            return m_oDataAccess.GetClientName(ClientID);
        }

        //gets the business segments for the client's licensed applications for the user
        private ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegmentsForUserP(Guid UserID)
        {
            // An empty reply gives an empty BusinessSegmentList.
            ZALDETIA.CommonLibrary.BusinessSegmentList list = new ZALDETIA.CommonLibrary.BusinessSegmentList();
            byte[] response = m_oDataAccess.GetBusinessSegmentsForUser(UserID);
            if (response != null && response.Length > 0)
            {
                list.LoadBinarySerialization(response);
            }
            return list;
        }

        private ZALDETIA.CommonLibrary.DealerCustomerPaymentTermList GetDealerCustomerPaymentTermsP(Guid ClientID)
        {
            // An empty reply gives an empty DealerCustomerPaymentTermList.
            ZALDETIA.CommonLibrary.DealerCustomerPaymentTermList list = new ZALDETIA.CommonLibrary.DealerCustomerPaymentTermList();
            byte[] response = m_oDataAccess.GetDealerCustomerPaymentTerms(ClientID);
            if (response != null && response.Length > 0)
            {
                list.LoadBinarySerialization(response);
            }
            return list;
        }

        //gets the business segments for the given code
        private ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegmentsP(string code)
        {
            // code is forwarded unchanged. An empty reply gives an empty list.
            ZALDETIA.CommonLibrary.BusinessSegmentList list = new ZALDETIA.CommonLibrary.BusinessSegmentList();
            byte[] response = m_oDataAccess.GetBusinessSegments(code);
            if (response != null && response.Length > 0)
            {
                list.LoadBinarySerialization(response);
            }
            return list;
        }


        private OrderTypeList GetOrderTypesP()
        {
            // An empty reply gives an empty OrderTypeList.
            OrderTypeList list = new OrderTypeList();
            byte[] response = m_oDataAccess.GetOrderTypes();
            if (response != null && response.Length > 0)
            {
                list.LoadBinarySerialization(response);
            }
            return list;
        }

        #endregion

	}
}
