using System;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using System.IO.Compression;
using System.Runtime.Remoting.Lifetime;
using System.Security.Principal;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.UserManagement;

using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IntegrationLog;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Provides the ability to utilize the database through the RemotedDataAccess interface
    /// </summary>
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {

        #region Private Functions

        /// <summary>
        /// Returns a pricing profile
        /// </summary>
        private PricingProfile GetPricingProfileP(Int32 ProfileID)
        {
            // Each Get method below follows the same rule. A null or zero-length buffer leaves the
            // freshly constructed object as it is, so callers receive an empty object and never
            // null.
            PricingProfile oPricingProfile = new PricingProfile();
            Byte[] bBuffer = m_oDataAccess.GetPricingProfile(ProfileID);

            // LoadBinarySerialization runs only on a non-empty buffer. An empty array is treated
            // the same as "not found".
            if (bBuffer != null && bBuffer.Length != 0)
                oPricingProfile.LoadBinarySerialization(bBuffer);

            return oPricingProfile;

        }//GetPricingProfileP()

        /// <summary>
        /// This method populates and returns a list of JobSites to which the passed in clientID has access.
        /// </summary>
        /// <param name="ClientID">the client's ID</param>
        private JobSiteList GetJobSitesForClientP(Guid ClientID)
        {
            JobSiteList joblist = new JobSiteList();
            byte[] bBuffer = m_oDataAccess.GetJobSitesForClient(ClientID);
            if (bBuffer != null && bBuffer.Length != 0)
                joblist.LoadBinarySerialization(bBuffer);
            return joblist;

        }//GetJobSitesForClientP

        /// <summary>
        /// This method returns a single job site based off a jobsite ID.
        /// </summary>
        private JobSite GetJobSiteP(Guid JobSiteID)
        {
            JobSite js = new JobSite();
            byte[] bBuffer = m_oDataAccess.GetJobSite(JobSiteID);
            if (bBuffer != null && bBuffer.Length != 0)
                js.LoadBinarySerialization(bBuffer);
            return js;
        }

        /// <summary>
        /// Deletes a PK Test Group
        /// </summary>
        private void DeletePKTestGroupP(Int32 ID) { m_oDataAccess.DeletePKTestGroup(ID); }

        /// <summary>
        /// Deletes a PK Test
        /// </summary>
        private void DeletePKTestP(Int32 ID) { m_oDataAccess.DeletePKTest(ID); }

        /// <summary>
        /// Moves a PK Test from one PK Test Group to another
        /// </summary>
        private void MovePKTestP(Int32 PKTestID, Int32 GroupID) { m_oDataAccess.MovePKTest(PKTestID, GroupID); }

        /// <summary>
        /// Adds or edits a discount code
        /// </summary>
        private void AddEditDiscountCodeP(DiscountCode DiscountCode)
        {
            // Only ID, Name, Description and BrandID of the discount code are sent. DiscountCode
            // must not be null.
            m_oDataAccess.AddEditDiscountCode(DiscountCode.ID, DiscountCode.Name, DiscountCode.Description, DiscountCode.BrandID);
        }//AddEditDiscountCodeP()

        /// <summary>
        /// Adds a line item master hash code audit record
        /// </summary>
        /// <param name="LineItemMasterID">The ID of the line item master</param>
        /// <param name="HashCode">the new hash code</param>
        /// <param name="XML">hash code xml</param>
        private void AddHashCodeAuditRecordP(Guid LineItemMasterID, String HashCode, String XML)
        {
            m_oDataAccess.AddHashCodeAuditRecord(LineItemMasterID, HashCode, XML);
        }//AddHashCodeAuditRecordP()

        /// <summary>
        /// Adds a line item master hash code audit record
        /// </summary>
        /// <param name="LineItemMasterID">The ID of the line item master</param>
        /// <param name="HashCode">the new hash code</param>
        /// <param name="XML">hash code xml</param>
        /// <param name="Note">the audit note</param>
        private void AddHashCodeAuditRecordP(Guid LineItemMasterID, String HashCode, String XML, String Note)
        {
            m_oDataAccess.AddHashCodeAuditRecord(LineItemMasterID, HashCode, XML, Note);
        }//AddHashCodeAuditRecordP()

        /// <summary>
        /// Cancels quote verification hold
        /// </summary>
        /// <param name="QuoteID">The ID of the quote</param>
        private void CancelQuoteVerificationHoldP(Guid QuoteID)
        {
            m_oDataAccess.CancelQuoteVerificationHold(QuoteID);
        }//CancelQuoteVerificationHoldP()

        /// <summary>
        /// Deletes a client discount record
        /// </summary>
        /// <param name="ClientID">The ID of the client</param>
        /// <param name="DiscountID">The ID of the discount</param>
        private void DeleteClientDiscountP(Guid ClientID, Guid DiscountID)
        {
            m_oDataAccess.DeleteClientDiscount(ClientID, DiscountID);
        }//DeleteClientDiscountP()

        /// <summary>
        /// Deletes a client note
        /// </summary>
        /// <param name="ID">the ID of the client note</param>
        private void DeleteClientNoteP(Guid ID)
        {
            m_oDataAccess.DeleteClientNote(ID);
        }//DeleteClientNoteP()

        /// <summary>
        /// Deletes a client's notes
        /// </summary>
        /// <param name="ClientID">the ID of the client</param>
        private void DeleteClientNotesP(Guid ClientID)
        {
            m_oDataAccess.DeleteClientNotes(ClientID);
        }//DeleteClientNotesP()

        /// <summary>
        /// Deletes a client shipping discount record
        /// </summary>
        /// <param name="ShipID">The ID of the client shipping record</param>
        /// <param name="DiscountID">The ID of the discount</param>
        private void DeleteClientShipAddrDiscountP(Guid ShipID, Guid DiscountID)
        {
            m_oDataAccess.DeleteClientShipAddrDiscount(ShipID, DiscountID);
        }//DeleteClientShipAddrDiscountP()

        /// <summary>
        /// Deletes shipping discounts for a client shipping address
        /// </summary>
        /// <param name="ShipID">The ID of the client shipping address</param>
        private void DeleteClientShipAddrDiscountsP(Guid ShipID)
        {
            m_oDataAccess.DeleteClientShipAddrDiscounts(ShipID);
        }//DeleteClientShipAddrDiscountsP()

        /// <summary>
        /// Deletes a client shipping record
        /// </summary>
        /// <param name="ID">the ID of the client shipping record</param>
        private void DeleteClientShippingP(Guid ID)
        {
            m_oDataAccess.DeleteClientShipping(ID);
        }//DeleteClientShippingP()

        /// <summary>
        /// Deletes client tax code
        /// </summary>
        /// <param name="ID">the ID of the client tax code</param>
        private void DeleteClientTaxCodeP(int ID)
        {
            m_oDataAccess.DeleteClientTaxCode(ID);
        }//DeleteClientTaxCodeP()

        /// <summary>
        /// Deletes a credit memo
        /// </summary>
        /// <param name="ID">The ID of the credit memo</param>
        private void DeleteCreditMemoP(Guid ID)
        {
            m_oDataAccess.DeleteCreditMemo(ID);
        }//DeleteCreditMemoP()

        /// <summary>
        /// Deletes a discount code
        /// </summary>
        /// <param name="ID">The ID of the discount code</param>
        private void DeleteDiscountCodeP(Guid ID)
        {
            m_oDataAccess.DeleteDiscountCode(ID);
        }//DeleteDiscountCodeP()

        /// <summary>
        /// Deletes an exclusion date
        /// </summary>
        /// <param name="ID">the ID of the exclusion date</param>
        private void DeleteExclusionDateP(int ID)
        {
            m_oDataAccess.DeleteExclusionDate(ID);
        }//DeleteExclusionDateP()

        /// <summary>
        /// Deletes an installer
        /// </summary>
        /// <param name="InstallerID">the ID of the installer</param>
        private void DeleteInstallerP(Guid InstallerID)
        {
            m_oDataAccess.DeleteInstaller(InstallerID);
        }//DeleteInstallerP()

        /// <summary>
        /// Deletes a pay term
        /// </summary>
        /// <param name="ID">The ID of the pay term</param>
        private void DeletePayTermP(Guid ID)
        {
            m_oDataAccess.DeletePayTerm(ID);
        }//DeletePayTermP()

        /// <summary>
        /// Deletes a quote header expandable field definition
        /// </summary>
        /// <param name="ID">The ID of the expandable field</param>
        private void DeleteQuoteHeaderExpandableFieldP(int ID)
        {
            m_oDataAccess.DeleteQuoteHeaderExpandableField(ID);
        }//DeleteQuoteHeaderExpandableFieldP()

        /// <summary>
        /// Deletes quote verification hold
        /// </summary>
        /// <param name="QuoteID">The ID of the quote</param>
        private void DeleteQuoteVerificationHoldP(Guid QuoteID)
        {
            m_oDataAccess.DeleteQuoteVerificationHold(QuoteID);
        }//DeleteQuoteVerificationHoldP()
        
        /// <summary>
    	/// Deletes a sales person
    	/// </summary>
        private void DeleteSalesPersonP(Guid ID)
        {
            m_oDataAccess.DeleteSalesPerson(ID);

        }//DeleteSalesPersonP()

        /// <summary>
        /// Deletes a shipping branch
        /// </summary>
        /// <param name="ID">the ID of the branch</param>
        private void DeleteShippingBranchP(Guid ID)
        {
            m_oDataAccess.DeleteShippingBranch(ID);
        }//DeleteShippingBranchP()

        /// <summary>
        /// Deletes a shipping method
        /// </summary>
        /// <param name="ID">the ID of the shipping method</param>
        private void DeleteShippingMethodP(Guid ID)
        {
            m_oDataAccess.DeleteShippingMethod(ID);
        }//DeleteShippingMethodP()

        /// <summary>
        /// Deletes a sales zone
        /// </summary>
        /// <param name="ID">The ID of the sales zone</param>
        private void DeleteShippingZoneP(Guid ID)
        {
            m_oDataAccess.DeleteShippingZone(ID);
        }//DeleteShippingZoneP()

        /// <summary>
        /// Deletes workflow status from a workflow group
        /// </summary>
        /// <param name="StatusID">status ID to delete</param>
        private void DeleteFromWorkflowGroupToWorkflowStatusesP(int StatusID)
        {
            m_oDataAccess.DeleteFromWorkflowGroupToWorkflowStatuses(StatusID);
        }//DeleteFromWorkflowGroupToWorkflowStatusesP()

        /// <summary>
        /// Saves the Dealer callback response
        /// </summary>
        private void DealerCallBackSaveResponseP(Int32 DealerVendorID, Boolean Response)
        {
            m_oDataAccess.DealerCallBackSaveResponse(DealerVendorID, Response);
        }//DealerCallBackSaveResponseP()

        #endregion Private Functions

        #region public Functions - Miscellaneous
        /// <summary>
        /// Gets the brand limited info List
        /// </summary>
        public override CPBrandList GetBrandLimitedInfo(Int32 ConfiguratorType, Int32 PKVersion)
        {
            // This forwards to m_oRemoteDataAccessSQL, while the other methods in this file use
            // m_oDataAccess.
            return this.m_oRemoteDataAccessSQL.GetBrandLimitedInfo(ConfiguratorType, PKVersion);
        }//GetBrandLimitedInfo()

        	/// <summary>
        	/// Gets the brand PKVersion table
        	/// </summary>
        public override Dictionary<Int32, Int32> GetBrandPKVersions(Int32 ConfiguratorType, Int32 PKVersion)
        {
            // Build temporary dictionary from brand list
            Dictionary<Int32, Int32> oBrandPKVersionDict = new Dictionary<int, int>();
            // Each brand appears once as a key. If the service returns the same BrandID twice,
            // Dictionary.Add throws an ArgumentException.
            foreach (var item in GetBrandLimitedInfo(ConfiguratorType, PKVersion))
            {
                oBrandPKVersionDict.Add(item.BrandID, item.BrandPKVersion);
            }

            // If the client doesn't have a brand, put them on the default PKVersion
            if (oBrandPKVersionDict.Count == 0)
                oBrandPKVersionDict.Add(0, PKVersion);

            return oBrandPKVersionDict;

        }//GetBrandPKVersions()

        /// <summary>
        /// Posts a deleted quote message
        /// </summary>
        /// <param name="QuoteID">The ID of the deleted quote</param>
        /// <param name="QuoteNumber">the quote number of the deleted quote</param>
        private void PostDeleteQuoteMessageP(Guid QuoteID, String QuoteNumber)
        {
            m_oDataAccess.PostDeleteQuoteMessage(QuoteID, QuoteNumber);
        }//PostDeleteQuoteMessageP()

        /// <summary>
        /// Deletes sales territory
        /// </summary>
        private void DeleteSalesTerritoryP(Int32 salesTerritoryID)
        {
            m_oDataAccess.DeleteSalesTerritory(salesTerritoryID);
        }//DeleteSalesTerritoryP()

        /// <summary>
        /// Checks for duplicate client/ship accounts
        /// </summary>
        private DuplicateClientList CheckForDuplicateClientsP(ClientData client)
        {
            // The service expects a serialized list of clients, so the single client is wrapped in
            // a one-item ClientDataList.
            ClientDataList temp = new ClientDataList();

            // Add the client to the serialization to be sent across
            temp.Add(client);
            // The list is serialized through the client instance, so client must not be null.
            string bBuffer = client.GetSerialization(temp);

            // Get list of duplicates from the service
            DuplicateClientList list = new DuplicateClientList();
            byte[] bReturn = m_oDataAccess.CheckForDuplicateClients(bBuffer);

            // A null or empty reply means no duplicates were found, and an empty list is returned.
            if (bReturn != null && bReturn.Length != 0)
                list.LoadBinarySerialization(bReturn);

            return list;
            
        }//CheckForDuplicateClientsP()

        /// <summary>
        /// This method saves shipping discounts for a client shipping address
        /// </summary>
        private void SaveClientShipAddrDiscountP(Guid ShipID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID)
        {
            m_oDataAccess.SaveClientShipAddrDiscount(ShipID,DiscountID,PresetID,Discount,NewDiscountID);
        }//SaveClientShipAddrDiscountP()

        /// <summary>
        /// Saves auto processflag
        /// </summary>
        private void SaveAutoProcessFlagP(Int32 ProcessFlag)
        {
            m_oDataAccess.SaveAutoProcessFlag(ProcessFlag);

        }//SaveAutoProcessFlagP()

        /// <summary>
        /// Resets client shipping default records
        /// </summary>
        /// <param name="ClientID">The ID of the client</param>
        private void ResetClientShippingDefaultP(Guid ClientID)
        {
            m_oDataAccess.ResetClientShippingDefault(ClientID);
        }//ResetClientShippingDefaultP()

        /// <summary>
        /// Removes quote verification hold
        /// </summary>
        /// <param name="QuoteID">The ID of the quote</param>
        /// <param name="UserID">The ID of the user</param>
        private void RemoveQuoteVerificationHoldP(Guid QuoteID, Guid UserID)
        {
            m_oDataAccess.RemoveQuoteVerificationHold(QuoteID,UserID);
        }//RemoveQuoteVerificationHoldP

        /// <summary>
        /// This method sets the quote header for a quote's ReportInfoXML
        /// </summary>
        private void SetReportInfoCompP(Guid QuoteID, String ReportInfoXML)
        {
            m_oDataAccess.SetReportInfoComp(QuoteID, ReportInfoXML);
        }//SetReportInfoCompP()

        /// <summary>
        /// This method sets the Status for a Special Order, and associated the user with said status
        /// </summary>
        private void SetSpecialOrderStatusAssignmentP(Guid QuoteID, Int32 Status, Guid UserID)
        {
            m_oDataAccess.SetSpecialOrderStatusAssignment(QuoteID, Status, UserID);
        }//SetSpecialOrderStatusAssignmentP()

        /// <summary>
        /// This method updates the last quote header change date field for the passed in quote header ID.
        /// </summary>
        private void UpdateLastQuoteHeaderChangeP(Guid QuoteID)
        {
            m_oDataAccess.UpdateLastQuoteHeaderChange(QuoteID);
        }//UpdateLastQuoteHeaderChangeP()

        #endregion public Functions - Miscellaneous

        #region public Functions - Get



        // ColorCode methods
        #region ColorCode methods
        /// <summary>
        /// This method returns a color code list mathcing the search criteria.
        /// </summary>
        private ColorCodeList GetColorCodesP(String ColorCodeType, String Field, String SearchString)
        {
            ColorCodeList oList = new ColorCodeList();
            byte[] bBuffer = m_oDataAccess.GetColorCodes(ColorCodeType, Field, SearchString);
            if(bBuffer != null && bBuffer.Length != 0)
                oList.LoadBinarySerialization(bBuffer);

            return oList;

        }//GetColorCodesP()
        #endregion ColorCode methods



        // ResponsibilityCode methods



        #region ResponsibilityCode methods
        /// <summary>
        /// This method returns a list of all responsibility codes
        /// </summary>
        private ResponsibilityCodeList GetResponsibilityCodesP()
        {
            ResponsibilityCodeList oRCList = new ResponsibilityCodeList();
            byte[] bBuffer = m_oDataAccess.GetResponsibilityCodes();
            if (bBuffer != null && bBuffer.Length != 0)
                oRCList.LoadBinarySerialization(bBuffer);

            return oRCList;

        }//GetResponsibilityCodesP()
        #endregion ResponsibilityCode methods



        // Notes methods



        #region Notes methods
        /// <summary>
        /// Gets client notes by client ID
        /// </summary>
        private ClientNoteList GetClientNotesP(Guid ClientID)
        {
            ClientNoteList oList = new ClientNoteList();
            byte[] bBuffer = m_oDataAccess.GetClientNotes(ClientID);
            if (bBuffer != null && bBuffer.Length != 0)
                oList.LoadBinarySerialization(bBuffer);
            return oList;
        }//GetClientNotesP

        /// <summary>
        /// Gets client notes for a specific note type
        /// </summary>
        private ClientNoteList GetClientNotesP(Guid ClientID, ClientNoteTypes NoteType)
        {
            ClientNoteList oList = new ClientNoteList();
            // The enum is sent as its underlying Int32 value, so the service and ClientNoteTypes
            // must agree on the numbering.
            byte[] bBuffer = m_oDataAccess.GetClientNotes(ClientID, Convert.ToInt32(NoteType));
            if (bBuffer != null && bBuffer.Length != 0)
                oList.LoadBinarySerialization(bBuffer);
            return oList;
        }//GetClientNotesP

        #endregion


        

        // PKTest methods



        #region PKTest methods
        /// <summary>
        /// Gets all PKTestGroups for a client
        /// </summary>
        /// <param name="clientID">the client's ID</param>
        /// <param name="busSegID">the client's business segment</param>
        /// <param name="marketSegID">the client's market segment</param>
        private PKTestGroupList GetAllPKTestGroupsP(Guid clientID, Int32 busSegID, String marketSegID)
        {
            PKTestGroupList oGroups = new PKTestGroupList();
            byte[] bBuffer = m_oDataAccess.GetAllPKTestGroups(clientID, busSegID, marketSegID);
            if (bBuffer != null && bBuffer.Length != 0)
                oGroups.LoadBinarySerialization(bBuffer);
            return oGroups;

        }//GetAllPKTestGroupsP()

        /// <summary>
        /// Gets all PKTestGroups for a client
        /// </summary>
        /// <param name="clientID">the client's ID</param>
        /// <param name="busSegID">the client's business segment</param>
        /// <param name="marketSegID">the client's market segment</param>
        /// <param name="userID">the user's ID</param>
        private PKTestGroupList GetAllPKTestGroupsP(Guid clientID, Int32 busSegID, String marketSegID, Guid userID)
        {
            PKTestGroupList oGroups = new PKTestGroupList();
            byte[] bBuffer = m_oDataAccess.GetAllPKTestGroups(clientID, busSegID, marketSegID, userID);
            if (bBuffer != null && bBuffer.Length != 0)
                oGroups.LoadBinarySerialization(bBuffer);
            return oGroups;

        }//GetAllPKTestGroupsP()

        /// <summary>
        /// This method returns a pk test group
        /// </summary>
        /// <param name="ID">the ID of the pk test group</param>
        private PKTestGroup GetPKTestGroupP(Int32 ID)
        {
            PKTestGroup oGroup = new PKTestGroup();
            byte[] bBuffer = m_oDataAccess.GetPKTestGroup(ID);
            if (bBuffer != null && bBuffer.Length != 0)
                oGroup.LoadBinarySerialization(bBuffer);
            return oGroup;
        }//GetPKTestGroupP()

        /// <summary>
        /// This method checks if a group exists
        /// </summary>
        private Boolean PKGroupExistsP(Int32 PKTestGroupID)
        {
            return m_oDataAccess.PKGroupExists(PKTestGroupID);
        }//PKGroupExistsP()

        /// <summary>
        /// This method checks if a group exists
        /// </summary>
        private Boolean PKGroupExistsP(String Name, Guid clientID)
        {
            return m_oDataAccess.PKGroupExists(Name, clientID);
        }//PKGroupExistsP()

        /// <summary>
        /// This method checks for a pk test's existance
        /// </summary>
        private Boolean PKTestExistsP(Int32 PKTestID)
        {
            return m_oDataAccess.PKTestExists(PKTestID);
        }//PKTestExistsP()

        /// <summary>
        /// Gets the client ID from a pricing profile's respective PK test group
        /// </summary>
        private Guid GetClientIDFromPKGroupP(Int32 PKTestGroupID)
        {
            return m_oDataAccess.GetClientIDFromPKGroup(PKTestGroupID);

        }//GetClientIDFromPKGroupP()


        /// <summary>
        /// This method checks for a pk test's existance
        /// </summary>
        private Boolean PKTestExistsP(String Name, Guid clientID)
        {
            return m_oDataAccess.PKTestExists(Name, clientID);
        }//PKTestExistsP()


        #endregion



        // PKTestGroup methods



        #region PKTestGroup methods
        /// <summary>
        /// This method adds a PKTestGroup
        /// </summary>
        /// <param name="Group">the PKTestGroup object to be passed</param>
        private Int32 AddPKTestGroupP(PKTestGroup Group)
        {
            Byte[] bBuffer = Group.GetBinarySerialization();
            // The group travels as its binary serialization. The returned Int32 comes back from
            // the service.
            return m_oDataAccess.AddPKTestGroup(bBuffer);
        }//AddPKTestGroupP()

        /// <summary>
        /// This method gets a list of limited PK Tests
        /// </summary>
        /// <param name="PKTestGroupID">the ID of the PK Test Group</param>
        /// <param name="includePriceMods">whether or not to include price mods</param>
        private PKTestList GetAllPKTestsLimitedInfoP(Int32 PKTestGroupID, Boolean includePriceMods)
        {
            PKTestList oTests = new PKTestList();
            byte[] bBuffer = m_oDataAccess.GetAllPKTestsLimitedInfo(PKTestGroupID, includePriceMods);
            if (bBuffer != null && bBuffer.Length != 0)
                oTests.LoadBinarySerialization(bBuffer);
            return oTests;
        }//GetAllPKTestsLimitedInfoP()

        #endregion


        
        // PKTest methods



        #region PKTest methods
        /// <summary>
        /// Gets all PK Tests for a given ID
        /// </summary>
        private PKTestList GetAllPKTestsP(Int32 ID)
        {
            PKTestList oTests = new PKTestList();
            byte[] bBuffer = m_oDataAccess.GetAllPKTests(ID);
            if (bBuffer != null && bBuffer.Length != 0)
                oTests.LoadBinarySerialization(bBuffer);
            return oTests;

        }//GetAllPKTestsP()

        /// <summary>
        /// Gets a pk test by name and group
        /// </summary>
        private PKTest GetPKTestP(String Name, Int32 GroupID)
        {
            PKTest oTest = new PKTest();
            byte[] bBuffer = m_oDataAccess.GetPKTest(Name, GroupID);
            if (bBuffer != null && bBuffer.Length != 0)
                oTest.LoadBinarySerialization(bBuffer);
            return oTest;
        }//GetPKTestP()

        /// <summary>
        /// This method gets the PKTest object based off the pass in PKTest ID.
        /// </summary>
        private PKTest GetPKTestP(Int32 ID)
        {
            PKTest oTest = new PKTest();
            byte[] bBuffer = m_oDataAccess.GetPKTest(ID);
            if (bBuffer != null && bBuffer.Length != 0)
                oTest.LoadBinarySerialization(bBuffer);
            return oTest;

        }//GetPKTestP()
        #endregion
        
        #region Integration Logging Methods
        /// <summary>
        /// This method populates and returns a list of all the entries in the IntegrationLog table.
        /// </summary>
        private IntegrationLogList GetAllIntegrationLogEntriesP()
        {
            IntegrationLogList Data = new IntegrationLogList();
            Byte[] bBuffer = m_oDataAccess.GetAllIntegrationLogEntries();

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;
        }//GetAllIntegrationLogEntriesP()

        /// <summary>
        /// This method populates and returns a list of all the entries in the Integration Log table according to the criteria in the passed in search object
        /// </summary>
        private IntegrationLogList GetAllIntegrationLogEntriesP(IntegrationLogSearch Search)
        {
            IntegrationLogList Data = new IntegrationLogList();
            // The search criteria are serialized and sent to the service, and the filtering
            // happens there.
            Byte[] bSearch = Search.GetBinarySerialization();
            Byte[] bBuffer = m_oDataAccess.GetAllIntegrationLogEntries(bSearch);

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;
        }//GetAllIntegrationLogEntriesP()
        #endregion Integration Logging Methods
        #region ServerProcessingAudit Logging Methods
        /// <summary>
        /// This method populates and returns a list of all server processing audit detail entries for the given parentId
        /// </summary>
        private ServerProcessingAuditDetailList GetAllServerProcessingAuditDetailEntriesP(Guid ParentID)
        {
            ServerProcessingAuditDetailList Data = new ServerProcessingAuditDetailList();
            Byte[] bBuffer = m_oDataAccess.GetAllServerProcessingAuditDetailEntries(ParentID);

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;

        }//GetAllServerProcessingAuditDetailEntries()

        /// <summary>
        /// This method populates and returns a list of all server processing audit entries
        /// </summary>
        private ServerProcessingAuditList GetAllServerProcessingAuditEntriesP()
        {
            ServerProcessingAuditList Data = new ServerProcessingAuditList();
            Byte[] bBuffer = m_oDataAccess.GetAllServerProcessingAuditEntries();

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;

        }//GetAllServerProcessingAuditEntriesP()

        /// <summary>
        /// This method populates and returns a list of all server processing audit entries based on the search criteria provided by search.
        /// </summary>
        /// <param name="search">a serarch object for the attributes on which to search</param>
        private ServerProcessingAuditList GetAllServerProcessingAuditEntriesP(ServerProcessingAuditSearch search)
        {
            ServerProcessingAuditList Data = new ServerProcessingAuditList();
            // The search object must not be null, because it is serialized before the call.
            Byte[] bSearch = search.GetBinarySerialization();
            Byte[] bBuffer = m_oDataAccess.GetAllServerProcessingAuditEntries(bSearch);

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;

        }//GetAllServerProcessingAuditEntriesP()
        #endregion
        #region ServerProcessingAuditMessage Logging Methods
        /// <summary>
        /// This method populates and returns a list of all server processing audit entries for the given parentID
        /// </summary>
        private ServerProcessingAuditMessageList GetAllServerProcessingAuditMessagesP(Guid ParentID)
        {
            ServerProcessingAuditMessageList Data = new ServerProcessingAuditMessageList();
            Byte[] bBuffer = m_oDataAccess.GetAllServerProcessingAuditMessages(ParentID);

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;
        }//GetAllServerProcessingAuditMessagesP()
        #endregion
        #region LineItemMasterHashCode methods
        /// <summary>
        /// This method populates and returns a list of all hash codes (current as well as history) for the quote.
        /// </summary>
        private LineItemMasterHashCodeList GetHashCodesForQuoteP(Guid QuoteID)
        {
            LineItemMasterHashCodeList HashCodes = new LineItemMasterHashCodeList();
            Byte[] bBuffer = m_oDataAccess.GetHashCodesForQuote(QuoteID);

            if (bBuffer != null && bBuffer.Length != 0)
                HashCodes.LoadBinarySerialization(bBuffer);

            return HashCodes;
        }//GetHashCodesForQuoteP()

        /// <summary>
        /// Gets a line item master hashcode of a given type
        /// </summary>
        /// <param name="type">The type of hashcode to get</param>
        /// <param name="LineItemMasterID">The ID of the line item master</param>
        private String GetLineItemMasterHashCodeP(LineItemMasterHashCodeTypes type, Guid LineItemMasterID)
        {
            // The hash code type is sent as its Int32 enum value.
            return m_oDataAccess.GetLineItemMasterHashCode(Convert.ToInt32(type),LineItemMasterID);
        }//GetLineItemMasterHashCode()

        #endregion LineItemMasterHashCode methods
        #region Centralized Product Filtering Methods
        /// <summary>
        /// Loads all Centralized Product Filter Sets for a given client - note that only
        /// those that are approved and pass validation will be returned, for security purposes
        /// </summary>
        private CentralizedProductFilterRuleSets LoadCentralizedProductFilterSetsP(Guid? clientID, ClientGroupingList clientGroupings,Int32? brandID)
        {
            CentralizedProductFilterRuleSets CPRS = new CentralizedProductFilterRuleSets();
            // clientGroupings is serialized before the call and must not be null. clientID and
            // brandID may be null and are passed to the service unchanged.
            Byte[] bBuffer = m_oDataAccess.LoadCentralizedProductFilterSets(clientID, clientGroupings.GetBinarySerialization(), brandID);
            if (bBuffer != null && bBuffer.Length != 0)
                CPRS.LoadBinarySerialization(bBuffer);

            return CPRS;

        }//LoadCentralizedProductFilterSetsP()
        #endregion Centralized Product Filtering Methods
        #region Integration Logging Methods
        /// <summary>
        /// This method populates and returns a list of all the IntegrationLogSource entries in the Data base.
        /// </summary>
        private IntegrationLogSourceList GetIntegrationLogSourcesP()
        {
            IntegrationLogSourceList Data = new IntegrationLogSourceList();
            Byte[] bBuffer = m_oDataAccess.GetIntegrationLogSources();

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;
        }//GetIntegrationLogSourcesP()

        /// <summary>
        /// This method will return a unique Int32 value that can be used to group the integration log entries for a received notification.
        /// These returned int values are globaly unique and are not intended to be reused for another transaction once returned. When the
        /// client completes its processing of a notification, it can pass the int that was returned by this call to each Integration Log Add function
        /// to signify that all the entries from that add use the same transaction ID. 
        /// </summary>
        private Int32 GetIntegrationLogTransactionIDP()
        {
            // Each call returns a new transaction ID. Pass the same value to every integration log
            // add that belongs to one notification.
            return m_oDataAccess.GetIntegrationLogTransactionID();
        }//GetIntegrationLogTransactionIDP()

        /// <summary>
        /// This method retrieves a database id for a string that is stored for the notification source fields on the integration logging table.
        /// </summary>
        private Int32 GetIntegrationSourceIDP(String sourceName)
        {
            return m_oDataAccess.GetIntegrationSourceID(sourceName);
        }//GetIntegrationSourceIDP()
        #endregion
        #region LineItemMasterHashCodeAudit methods
        /// <summary>
        /// This method populates and returns a list of the audit entries for the line item master's hash code entries.
        /// </summary>
        private LineItemMasterHashCodeAuditList GetLineItemMasterHashCodesP(Guid LineItemMasterID)
        {
            LineItemMasterHashCodeAuditList HashCodeAudits = new LineItemMasterHashCodeAuditList();
            Byte[] bBuffer = m_oDataAccess.GetLineItemMasterHashCodes(LineItemMasterID);

            if (bBuffer != null && bBuffer.Length != 0)
                HashCodeAudits.LoadBinarySerialization(bBuffer);

            return HashCodeAudits;
        }//GetLineItemMasterHashCodesP()
        #endregion LineItemMasterHashCodeAudit methods

        /// <summary>
        /// Determines if the specified user ID is the manufacturer
        /// </summary>
        /// <param name="UserID">user to check</param>
        private Boolean UserIsManufacturerP(Guid UserID)
        {
            return m_oDataAccess.UserIsManufacturer(UserID);
        }//UserIsManufacturerP()

        /// <summary>
        /// Adds a PKTest to a respective group
        /// </summary>
        /// <param name="Test">PKTest object</param>
        private Int32 AddPKTestP(PKTest Test)
        {
            Byte[] bBuffer = Test.GetBinarySerialization();
            // The test travels as its binary serialization. The returned Int32 comes back from the
            // service.
            return m_oDataAccess.AddPKTest(bBuffer);
        }//AddPKTestP()

        /// <summary>
        /// Gets the tax code settings
        /// </summary>
        private TaxCodeBilling GetTaxCodeBillingP(Int32 iTaxCodeID)
        {
            TaxCodeBilling Data = new TaxCodeBilling();

            Byte[] bBuffer = m_oDataAccess.GetTaxCodeBilling(iTaxCodeID);

            if (bBuffer != null && bBuffer.Length != 0)
                Data.LoadBinarySerialization(bBuffer);

            return Data;

        }//GetTaxCodeBillingP()

        /// <summary>
        /// Gets the email of a client
        /// </summary>
        private String GetClientEmailP(Guid ClientID)
        {
            return m_oDataAccess.GetClientEmail(ClientID);
        }//GetClientEmail()

        /// <summary>
        /// Retrieves values used by WBC location which match or "begin with" the specified type.
        /// </summary>
        private String GetWBCProductTypesP(String paradigmPlusUserConnectionString, Int32 WBCProductType)
        {
            return m_oDataAccess.GetWBCProductTypes(paradigmPlusUserConnectionString, WBCProductType);
        }//GetWBCProductTypes()

        /// <summary>
        /// Determines the client for a given quote
        /// </summary>
        private Guid GetClientIDP(Guid QuoteID)
        {
            return m_oDataAccess.GetClientID(QuoteID);
        }//GetClientID()

        /// <summary>
        /// Determines the client id for a given invoice
        /// </summary>
        private Guid GetClientIDForInvoiceP(Guid InvoiceID)
        {
            return m_oDataAccess.GetClientIDForInvoice(InvoiceID);
        }//GetClientIDForInvoiceP()  

        /// <summary>
        /// Gets client invoice method
        /// </summary>
        private Int32 GetInvoiceMethodP(Guid ClientID)
        {
            return m_oDataAccess.GetInvoiceMethod(ClientID);
        }//GetInvoiceMethod()

        /// <summary>
        /// Gets the client shipping preset
        /// </summary>
        private String GetPresetNameP(Guid PresetID)
        {
            return m_oDataAccess.GetPresetName(PresetID);
        }//GetPresetName()

        /// <summary>
        /// Gets the client shipping preset percent
        /// </summary>
        private float GetPresetPercentP(Guid PresetID)
        {
            return m_oDataAccess.GetPresetPercent(PresetID);
        }//GetPresetPercent()

        /// <summary>
        /// Gets email of a user on a quote considering any delegation scenarios
        /// </summary>
        private String GetUserEmailForOriginalUserOnQuoteP(Guid QuoteID)
        {
            return m_oDataAccess.GetUserEmailForOriginalUserOnQuote(QuoteID);
        }//GetUserEmailForOriginalUserOnQuote()

        /// <summary>
        /// Gets the email of a user by user name
        /// </summary>
        private String GetUserEmailP(String UserName)
        {
            return m_oDataAccess.GetUserEmail(UserName);
        }//GetUserEmail()

        /// <summary>
        /// Gets the email of a user by user ID
        /// </summary>
        private String GetUserEmailP(Guid UserID)
        {
            return m_oDataAccess.GetUserEmail(UserID);
        }//GetUserEmail()

        /// <summary>
        /// Gets user on a quote
        /// </summary>
        private Guid GetUserIDP(Guid QuoteID)
        {
            return m_oDataAccess.GetUserID(QuoteID);
        }//GetUserID()

        /// <summary>
        /// Gets the ID of a user by user name
        /// </summary>
        private Guid GetUserIDP(String Username)
        {
            return m_oDataAccess.GetUserID(Username);
        }//GetUserID()

        /// <summary>
        /// Determines the manufacturer user status of a given user
        /// </summary>
        private Boolean GetUserManufacturerFlagP(Guid UserID)
        {
            return m_oDataAccess.GetUserManufacturerFlag(UserID);
        }//GetUserManufacturerFlag()


        /// <summary>
        /// Updates user qutoes table
        /// </summary>
        private Boolean UpdateUserRecentQuotesTableP(Guid gQuoteID, Guid gUserID)
        {
            return m_oDataAccess.UpdateUserRecentQuotesTable(gQuoteID,gUserID);
        }//UpdateUserRecentQuotesTableP()

        /// <summary>
        /// Determines whether the authentication status of the current call marks the token as invalid
        /// </summary>
        private Boolean InvalidToken()
        {
            Boolean bInvalid = false;
            // The remoting layer puts the auth status in the call context for the current logical
            // call. If nothing was stored, the token counts as valid.
            Object oStatus = CallContext.GetData("RemotedDataAccessAuthStatus");

            if (oStatus != null)
            {
                // The stored object must be a RemotedDataAccessAuthStatus, or this unboxing cast
                // throws an InvalidCastException.
                RemotedDataAccessAuthStatus eStatus = (RemotedDataAccessAuthStatus)oStatus;
                // Both an invalid token and an expired token count as invalid. Any other status
                // leaves the result false.
                if (eStatus == RemotedDataAccessAuthStatus.InvalidToken || eStatus == RemotedDataAccessAuthStatus.ExpiredToken)
                    bInvalid = true;
            }

            return bInvalid;

        }//InvalidToken()

        /// <summary>
        /// Sends the client's public key to the server and loads the server's public key
        /// </summary>
        private void ExchangePublicKeysWithServer()
        {
            // The client public key is sent as XML together with m_gKeyIndentifier, which lets the
            // server tie the returned key to this client.
            String sServerPublicKey = m_oDataAccess.ExchangePublicKeys(m_oAsymmetricEncryption.ClientKeys.PublicKey.ToXml(), m_gKeyIndentifier);

            // A null reply means the exchange failed. Throwing here leaves ServerPublicKey
            // untouched instead of loading it from null.
            if (sServerPublicKey == null)
                throw new Exception("ERROR - unable to exchange public keys with server");

            // The server key is loaded only after a non-null reply, so it always comes from this
            // exchange.
            m_oAsymmetricEncryption.ServerPublicKey.LoadFromXml(sServerPublicKey);

        }//ExchangePublicKeysWithServer()

        /// <summary>
        /// Gets the date a user was last updated
        /// </summary>
        private DateTime GetUserLastUpdatedP(Guid userId)
        {
            // The service returns the date as a 64-bit value from DateTime.ToBinary. FromBinary
            // restores both the ticks and the DateTimeKind.
            return DateTime.FromBinary(m_oDataAccess.GetUserLastUpdated(userId));
        }//GetUserLastUpdatedP()

        #endregion public Functions - Get



        // DealerVendor methods



        #region DealerVendor methods
        /// <summary>
        /// This method returns a dealer vendor definition list
        /// </summary>
        private DealerVendor.DealerVendorDefinitionList GetVendorListP()
        {
            DealerVendor.DealerVendorDefinitionList oList = new DealerVendor.DealerVendorDefinitionList();
            byte[] buffer = m_oDataAccess.GetVendorList();
            if (buffer != null && buffer.Length != 0)
                oList.LoadBinarySerialization(buffer);
            return oList;
        }//GetVendorListP()
        #endregion 

        /// <summary>
        /// this determines if any active pk vendors exist
        /// </summary>
        private Boolean ActivePKVendorsExistP(Boolean OnlyUsingClientDB)
        {
            return m_oDataAccess.ActivePKVendorsExist(OnlyUsingClientDB);
        }//ActivePKVendorsExistP()

        /// <summary>
        /// This method returns a list of client pk vendors
        /// </summary>
        private ClientToPKVendorClientDataList GetClientToPKVendorClientDataP(Guid ClientID)
        {
            // The list is built with ClientID, so it keeps that client even when the service
            // returns nothing.
            ClientToPKVendorClientDataList oList = new ClientToPKVendorClientDataList(ClientID);
            byte[] bBuffer = m_oDataAccess.GetClientToPKVendorClientData(ClientID);
            if (bBuffer != null && bBuffer.Length != 0)
                oList.LoadBinarySerialization(bBuffer);
            return oList;
        }//GetClientToPKVendorClientDataP()

        /// <summary>
        /// This method saves a client's PK vendors
        /// </summary>
        private void SaveClientToPKVendorClientDataListP(ClientToPKVendorClientDataList list)
        {
            // The whole list is serialized and sent in one call.
            m_oDataAccess.SaveClientToPKVendorClientDataList(list.GetBinarySerialization());
        }//SaveClientToPKVendorClientDataListP()

        /// <summary>
        /// this returns a dictionary of dealerID and clientID pairings for a clientship's vendors
        /// </summary>
        private Dictionary<int, Guid> GetPKVendorClientIDsP(Guid clientID)
        {
            int[] piVendorIDs;
            Guid[] pgClientIDs;

            m_oDataAccess.GetPKVendorClientIDs(clientID, out piVendorIDs, out pgClientIDs);

            if (piVendorIDs == null)
                return new Dictionary<int, Guid>(0);

            Dictionary<int, Guid> dictPKVendorClientIDs = new Dictionary<int, Guid>(piVendorIDs.Length);

            // For example, vendor IDs {3, 7} with client IDs {A, B} give the pairs 3→A and 7→B.
            for (int i = 0; i < piVendorIDs.Length; i++)
                dictPKVendorClientIDs.Add(piVendorIDs[i], pgClientIDs[i]);

            return dictPKVendorClientIDs;
        }//GetPKVendorClientIDsP()

        /// <summary>
        /// this returns a dictionary of dealerID and clientShipID pairings for a clientship's pkvendors
        /// </summary>
        private Dictionary<int, Guid> GetPKVendorClientShipIDsP(Guid clientShipID)
        {
            int[] piVendorIDs;
            Guid[] pgClientShipIDs;

            m_oDataAccess.GetPKVendorClientShipIDs(clientShipID, out piVendorIDs, out pgClientShipIDs);

            // A null vendor array yields an empty dictionary, so callers never have to check for
            // null.
            if (piVendorIDs == null)
                return new Dictionary<int, Guid>(0);

            Dictionary<int, Guid> dictPKVendorClientShipIDs = new Dictionary<int, Guid>(piVendorIDs.Length);

            for (int i = 0; i < piVendorIDs.Length; i++)
                dictPKVendorClientShipIDs.Add(piVendorIDs[i], pgClientShipIDs[i]);

            return dictPKVendorClientShipIDs;
        }//GetPKVendorClientShipIDsP()

        /// <summary>
        /// This method returns an list of available PKVendors
        /// </summary>
        private PKVendorList GetActivePKVendorsP(Boolean OnlyUsingClientDB)
        {
            // The constructor gets 0 here. When the reply is empty, an empty list is returned.
            PKVendorList oList = new PKVendorList(0);
            byte[] bBuffer = m_oDataAccess.GetActivePKVendors(OnlyUsingClientDB);
            if (bBuffer != null && bBuffer.Length != 0)
                oList.LoadBinarySerialization(bBuffer);
            return oList;
        }//GetActivePKVendorsP()


        
        // Reason Codes



        #region Reason Code methods
        /// <summary>
        /// This method returns a reason code list based on filter options.
        /// </summary>

        private ReasonCodeList GetReasonCodesP(Boolean OnlyActive, Boolean OnCreditMemo, Boolean OnReturns, Boolean OnOrderEntry, Boolean OnService, Boolean AllowDeleted)
        {
            ReasonCodeList oList = new ReasonCodeList();
            byte[] bBuffer = m_oDataAccess.GetReasonCodes(OnlyActive, OnCreditMemo, OnReturns, OnOrderEntry, OnService, AllowDeleted);

            if (bBuffer != null && bBuffer.Length != 0)
                oList.LoadBinarySerialization(bBuffer);

            return oList;
        }//GetReasonCodesP()

        /// <summary>
        /// This method saves the passed in list of reason codes.
        /// </summary>
        private void SaveReasonCodesP(ReasonCodeList oRCL)
        {
            // All reason codes in the list are serialized and sent together in a single save call.
            Byte[] bBuffer = oRCL.GetBinarySerialization();
            m_oDataAccess.SaveReasonCodes(bBuffer);

        }//SaveReasonCodesP()

        /// <summary>
        /// This method gets the next reason code value
        /// </summary>
        private Int32 GetNextReasonCodeP()
        {
            return m_oDataAccess.GetNextReasonCode();

        }//GetNextReasonCodeP()

        #endregion

    }//RemotedDataAccessSQL

}//ZALDETIA.RemoteDataAccessSQL
