/*
 * Forwards data-access calls for PK test templates, client records, quotes, PK vendors, workflow
 * statuses, audits and integration logs to remote components, one method per call. Methods reach
 * the remote side in three ways. Some wrap a lambda over m_oDataAccess in Reconnecting, usually
 * passing binary-serialized payloads. Some call SetContext, then a P-suffixed helper, checking
 * InvalidToken after it and rebuilding the remote component once before retrying. Others hand the
 * call straight to m_oRemoteDataAccessSQL. m_oDataAccess, m_oRemoteDataAccessSQL and the context
 * set by SetContext are shared across all of them.
 */
using System;
using System.Data;
using System.Collections.Generic;


using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.UserManagement;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.IntegrationLog;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL: ARemoteDataAccessSQL, IUserManagementDataAccess 
    {
        /// <summary>
        /// The template is turned into bytes before Reconnecting is entered, so the byte array is
        /// built once and the same array is captured by the lambda however many times it runs.
        /// </summary>
        public override void SavePKTestTemplate(PKTestTemplate oTemplate)
        {
            byte[] oBinSerialization = oTemplate.GetBinarySerialization();
            Reconnecting(() => m_oDataAccess.SavePKTestTemplate(oBinSerialization));
        }

        /// <summary>
        /// Returns the list loaded from the serialized bytes of the remote call. It is not built
        /// locally.
        /// </summary>
        public override PKTestTemplateList GetAllPKTestTemplates(PKAutomationTemplateTypeEnum oType, bool bLimitedInfo)
        {
            // The list is created inside the lambda, so each run of the lambda starts from an
            // empty PKTestTemplateList and loads into it, instead of loading into one object
            // shared across runs.
            return Reconnecting(() =>
            {
                PKTestTemplateList oRet = new PKTestTemplateList();
                oRet.LoadBinarySerialization(m_oDataAccess.GetAllPKTestTemplates(oType, bLimitedInfo));
                return oRet;
            });
        }

        /// <summary>
        /// The dictionary, keyed by int with a bool per entry, goes to m_oDataAccess as it is, with
        /// no binary serialization, unlike the template save and delete calls around it.
        /// </summary>
        public override void SavePKTestTemplateActiveStatus(Dictionary<int, bool> oTemplatesToUpdate)
        {
            Reconnecting(() => m_oDataAccess.SavePKTestTemplateActiveStatus(oTemplatesToUpdate));
        }

        /// <summary>
        /// Returns the result of the remote check, which is repeated once if the token was
        /// invalid.
        /// </summary>
        public override bool PKTestTemplateNameUnique(string sName, int iID, PKAutomationTemplateTypeEnum oType)
        {
            // sName, iID and oType are captured by the lambda and forwarded unchanged; the boolean
            // comes from m_oDataAccess with no local test of the name.
            return Reconnecting(() => m_oDataAccess.PKTestTemplateNameUnique(sName, iID, oType));
        }

        /// <summary>
        /// Unlike SavePKTestTemplate, GetBinarySerialization is called inside the lambda, so it is
        /// evaluated again on every run of the lambda rather than once up front.
        /// </summary>
        public override void DeletePKTestTemplate(PKTestTemplate oTemplate)
        {
            Reconnecting(() => m_oDataAccess.DeletePKTestTemplate(oTemplate.GetBinarySerialization()));
        }

        /// <summary>
        /// Returns the list loaded from the bytes of the remote call, which is repeated once if
        /// the token was invalid.
        /// </summary>
        public override clsUserList GetLimitedUserInfoBySecurity(string sSecurity)
        {
            // As with GetAllPKTestTemplates, a new clsUserList is made inside the lambda, so every
            // run loads the returned bytes into its own empty list.
            return Reconnecting(() =>
            {
                clsUserList oRet = new clsUserList();
                oRet.LoadBinarySerialization(m_oDataAccess.GetLimitedUserInfoBySecurity(sSecurity));
                return oRet;
            });
        }

        /// <summary>
        /// Shows the inline retry used by most methods below. SetContext runs first, then the P
        /// helper; if InvalidToken reports a bad token, InitializeRemoteComponent(true) rebuilds
        /// the remote component and the same arguments are sent again. A second bad token throws
        /// the exception built by CommonFunctions.CreateInvalidTokenMessageException, so the helper
        /// runs once or twice, never more.
        /// </summary>
        public override void AddEditDiscountCode(DiscountCode DiscountCode)
        {
            SetContext();
            AddEditDiscountCodeP(DiscountCode);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                AddEditDiscountCodeP(DiscountCode);

                // Only a second invalid token in a row throws; if the token is valid after the
                // rebuild, the method returns normally with the second call's effect.
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Hands the call straight to m_oRemoteDataAccessSQL; this method itself makes no
        /// SetContext call and no InvalidToken check.
        /// </summary>
        public override void AddExclusionDate(DateTime date, int ID)
        {
            m_oRemoteDataAccessSQL.AddExclusionDate(date, ID);
        }

        /// <summary>
        /// Same one-retry pattern as AddEditDiscountCode; LineItemMasterID, HashCode and XML go
        /// unchanged to both attempts.
        /// </summary>
        public override void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML)
        {
            SetContext();
            AddHashCodeAuditRecordP(LineItemMasterID, HashCode, XML);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                AddHashCodeAuditRecordP(LineItemMasterID, HashCode, XML);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Overload that adds Note; it calls the four-argument AddHashCodeAuditRecordP directly
        /// rather than the three-argument public overload, so it runs its own retry sequence.
        /// </summary>
        public override void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML, string Note)
        {
            SetContext();
            AddHashCodeAuditRecordP(LineItemMasterID, HashCode, XML, Note);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                AddHashCodeAuditRecordP(LineItemMasterID, HashCode, XML, Note);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// IntegrationLog.IntegrationLog names the class inside the imported IntegrationLog
        /// namespace; the log is forwarded with no SetContext or token check here.
        /// </summary>
        public override void AddIntegrationLog(IntegrationLog.IntegrationLog log)
        {
            m_oRemoteDataAccessSQL.AddIntegrationLog(log);
        }

        /// <summary>
        /// Calls m_oDataAccess directly instead of a P helper, but still follows the SetContext,
        /// check, rebuild and retry order; both attempts send the same four values.
        /// </summary>
        public override void AddQuoteToUserAndMachine(Guid quoteID, DateTime quoteLastModified, Guid machineID, Guid userID)
        {
            SetContext();
            m_oDataAccess.AddQuoteToUserAndMachine(quoteID, quoteLastModified, machineID, userID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.AddQuoteToUserAndMachine(quoteID, quoteLastModified, machineID, userID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// The list from the first attempt is overwritten by the second when the token was invalid,
        /// so the caller receives the result of the last attempt made.
        /// </summary>
        public override QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID)
        {
            SetContext();
            QuoteLimitedInfoList oRet = GetQuoteChildrenP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetQuoteChildrenP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// Void operation with the same one-retry sequence; QuoteID is sent unchanged on both
        /// attempts.
        /// </summary>
        public override void CancelQuoteVerificationHold(Guid QuoteID)
        {
            SetContext();
            CancelQuoteVerificationHoldP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                CancelQuoteVerificationHoldP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// The count from the first call is discarded if the token was invalid, and the count from
        /// the retry is returned instead; nothing is returned until a valid token has been seen.
        /// </summary>
        public override int ClientNoteCount(Guid ClientID, ClientNoteTypes NoteType)
        {
            SetContext();
            int iRet = ClientNoteCountP(ClientID, NoteType);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iRet = ClientNoteCountP(ClientID, NoteType);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iRet;
        }

        /// <summary>
        /// SetContext runs even for Guid.Empty, but then no remote call is made:
        /// ClientNoteCount(Guid.Empty) returns 0 without InvalidToken ever being read.
        /// </summary>
        public override int ClientNoteCount(Guid ClientID)
        {
            

            SetContext();
            
            if(ClientID != Guid.Empty)
            {
                // For a non-empty ClientID the usual two-attempt sequence applies, using the
                // overload of ClientNoteCountP that takes no note type.
                int iRet = ClientNoteCountP(ClientID);

                if (InvalidToken())
                {
                   

                    InitializeRemoteComponent(true);
                    iRet = ClientNoteCountP(ClientID);

                    if (InvalidToken())
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                }

                return iRet;
            }
            else
            {
                return 0;
            }
            
        }

        /// <summary>
        /// Forwarded directly to m_oRemoteDataAccessSQL; unlike CancelQuoteVerificationHold there
        /// is no SetContext or token retry in this method.
        /// </summary>
        public override void CompleteQuoteVerificationHold(Guid QuoteID, Guid UserID)
        {
            m_oRemoteDataAccessSQL.CompleteQuoteVerificationHold(QuoteID, UserID);
        }

        /// <summary>
        /// Forwarded directly with QuoteID, UserID and PendAction unchanged and no token handling
        /// here.
        /// </summary>
        public override void CreateQuoteVerificationHold(Guid QuoteID, Guid UserID, QuoteVerificationPendingActions PendAction)
        {
            m_oRemoteDataAccessSQL.CreateQuoteVerificationHold(QuoteID, UserID, PendAction);
        }

        /// <summary>
        /// Removes one discount for one client through DeleteClientDiscountP, retried once with the
        /// same pair of IDs after a rebuild if the token was invalid.
        /// </summary>
        public override void DeleteClientDiscount(Guid ClientID, Guid DiscountID)
        {
            SetContext();
            DeleteClientDiscountP(ClientID, DiscountID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientDiscountP(ClientID, DiscountID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Single-note delete by note ID; same retry, and the second attempt repeats the same ID.
        /// </summary>
        public override void DeleteClientNote(Guid ID)
        {
            SetContext();
            DeleteClientNoteP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientNoteP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Takes a ClientID rather than a note ID and goes through DeleteClientNotesP, with the
        /// same one-retry token handling as DeleteClientNote.
        /// </summary>
        public override void DeleteClientNotes(Guid ClientID)
        {
            SetContext();
            DeleteClientNotesP(ClientID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientNotesP(ClientID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Pairs a ship address ID with one discount ID; both attempts send the same pair.
        /// </summary>
        public override void DeleteClientShipAddrDiscount(Guid ShipID, Guid DiscountID)
        {
            SetContext();
            DeleteClientShipAddrDiscountP(ShipID, DiscountID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientShipAddrDiscountP(ShipID, DiscountID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Counterpart of DeleteClientShipAddrDiscount keyed only by ShipID, through
        /// DeleteClientShipAddrDiscountsP, with the same retry.
        /// </summary>
        public override void DeleteClientShipAddrDiscounts(Guid ShipID)
        {
            SetContext();
            DeleteClientShipAddrDiscountsP(ShipID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientShipAddrDiscountsP(ShipID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Deletes the shipping record with the given ID; same SetContext, check, rebuild and retry
        /// order.
        /// </summary>
        public override void DeleteClientShipping(Guid ID)
        {
            SetContext();
            DeleteClientShippingP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientShippingP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// The tax code key is an int, unlike the Guid keys of the other client deletes; handling
        /// is otherwise identical.
        /// </summary>
        public override void DeleteClientTaxCode(int ID)
        {
            SetContext();
            DeleteClientTaxCodeP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientTaxCodeP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Void delete with one retry on an invalid token.
        /// </summary>
        public override void DeleteCreditMemo(Guid ID)
        {
            SetContext();
            DeleteCreditMemoP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteCreditMemoP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Returns the bool from m_oRemoteDataAccessSQL unchanged; unlike DeleteCreditMemo above,
        /// this method does no SetContext or token check itself.
        /// </summary>
        public override bool DeleteCreditMemoType(Guid CreditMemoTypeID)
        {
            return m_oRemoteDataAccessSQL.DeleteCreditMemoType(CreditMemoTypeID);
        }

        /// <summary>
        /// Deletes a discount code by Guid with the standard one-retry sequence.
        /// </summary>
        public override void DeleteDiscountCode(Guid ID)
        {
            SetContext();
            DeleteDiscountCodeP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteDiscountCodeP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Uses an int ID, the same key type as AddExclusionDate's ID parameter; the delete goes
        /// through a P helper with retry while that add is forwarded directly.
        /// </summary>
        public override void DeleteExclusionDate(int ID)
        {
            SetContext();
            DeleteExclusionDateP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteExclusionDateP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// InstallerID is sent to DeleteInstallerP on both attempts; a second invalid token throws.
        /// </summary>
        public override void DeleteInstaller(Guid InstallerID)
        {
            SetContext();
            DeleteInstallerP(InstallerID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteInstallerP(InstallerID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// The whole list of IDs is passed in one call to m_oRemoteDataAccessSQL; an empty list is
        /// not checked here.
        /// </summary>
        public override void DeleteLineItemMasters(List<Guid> LineItemMasterIDs)
        {
            m_oRemoteDataAccessSQL.DeleteLineItemMasters(LineItemMasterIDs);
        }

        /// <summary>
        /// Standard retry around DeletePayTermP.
        /// </summary>
        public override void DeletePayTerm(Guid ID)
        {
            SetContext();
            DeletePayTermP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeletePayTermP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// The expandable field is keyed by int; same retry pattern.
        /// </summary>
        public override void DeleteQuoteHeaderExpandableField(int ID)
        {
            SetContext();
            DeleteQuoteHeaderExpandableFieldP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteQuoteHeaderExpandableFieldP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }
    
        /// <summary>
        /// Removes the verification hold for QuoteID through DeleteQuoteVerificationHoldP with
        /// retry, while the create and complete calls for holds are forwarded directly.
        /// </summary>
        public override void DeleteQuoteVerificationHold(Guid QuoteID)
        {
            SetContext();
            DeleteQuoteVerificationHoldP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteQuoteVerificationHoldP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Direct delegation with the int ID and no token handling here.
        /// </summary>
        public override void DeleteQuoteWarrantyInfoLineItem(int ID)
        {
            m_oRemoteDataAccessSQL.DeleteQuoteWarrantyInfoLineItem(ID);
        }

        /// <summary>
        /// Standard one-retry delete by Guid.
        /// </summary>
        public override void DeleteSalesPerson(Guid ID)
        {
            SetContext();
            DeleteSalesPersonP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteSalesPersonP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Standard one-retry delete by Guid.
        /// </summary>
        public override void DeleteShippingBranch(Guid ID)
        {
            SetContext();
            DeleteShippingBranchP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteShippingBranchP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Standard one-retry delete by Guid.
        /// </summary>
        public override void DeleteShippingMethod(Guid ID)
        {
            SetContext();
            DeleteShippingMethodP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteShippingMethodP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Standard one-retry delete by Guid.
        /// </summary>
        public override void DeleteShippingZone(Guid ID)
        {
            SetContext();
            DeleteShippingZoneP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteShippingZoneP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// The two column-name strings are passed through exactly as given along with QuoteID and
        /// UserName; the bool comes back from m_oRemoteDataAccessSQL unchanged.
        /// </summary>
        public override bool DoesUserTerritoryMatchQuoteTerritory(Guid QuoteID, string UserName, string ColumnNameInClientsTable, string ColumnNameInUsersTable)
        {
            return m_oRemoteDataAccessSQL.DoesUserTerritoryMatchQuoteTerritory(QuoteID, UserName, ColumnNameInClientsTable, ColumnNameInUsersTable);
        }

        /// <summary>
        /// The bool from the retry replaces the first one when the token was invalid; it is
        /// returned only after a valid token.
        /// </summary>
        public override bool FaxSentForQuote(Guid QuoteID)
        {
            SetContext();
            bool bRet = FaxSentForQuoteP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bRet = FaxSentForQuoteP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bRet;
        }

        /// <summary>
        /// Direct pass-through; the list comes back from m_oRemoteDataAccessSQL as it is.
        /// </summary>
        public override List<Guid> GetAllClientInstallersClientIDs()
        {
            return m_oRemoteDataAccessSQL.GetAllClientInstallersClientIDs();
        }

        /// <summary>
        /// UserID, bManufacturer and iSortBy are forwarded unchanged; no sorting or filtering is
        /// done here.
        /// </summary>
        public override NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer, int iSortBy)
        {
            return m_oRemoteDataAccessSQL.GetAllClientsForUser(UserID, bManufacturer, iSortBy);
        }

        /// <summary>
        /// Same as GetAllClientsForUser but without the sort argument; forwarded directly.
        /// </summary>
        public override NameGUIDList GetAllClientsForUser2(Guid UserID, bool bManufacturer)
        {
            return m_oRemoteDataAccessSQL.GetAllClientsForUser2(UserID, bManufacturer);
        }

        /// <summary>
        /// Forwards IncludeNew; the DataTable is returned as received.
        /// </summary>
        public override DataTable GetAllCreditMemoType(bool IncludeNew)
        {
            return m_oRemoteDataAccessSQL.GetAllCreditMemoType(IncludeNew);
        }

        /// <summary>
        /// Parameterless overload forwarded to the matching overload on m_oRemoteDataAccessSQL, not
        /// to the IncludeNew overload here.
        /// </summary>
        public override DataTable GetAllCreditMemoType()
        {
            return m_oRemoteDataAccessSQL.GetAllCreditMemoType();
        }

        /// <summary>
        /// Direct pass-through returning the dealer vendor definition list.
        /// </summary>
        public override ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetAllDealerVendors()
        {
            return m_oRemoteDataAccessSQL.GetAllDealerVendors();
        }

        /// <summary>
        /// bRet holds the first answer and is replaced by the retry's answer if the token was
        /// invalid.
        /// </summary>
        public override bool ActivePKVendorsExist(bool OnlyUsingClientDB)
        {
            SetContext();
            bool bRet = ActivePKVendorsExistP(OnlyUsingClientDB);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bRet = ActivePKVendorsExistP(OnlyUsingClientDB);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bRet;
        }

        /// <summary>
        /// returnGCPV is the client's PK vendor data list from the last attempt made; at most two
        /// calls to GetClientToPKVendorClientDataP occur.
        /// </summary>
        public override ClientToPKVendorClientDataList GetClientToPKVendorClientData(Guid ClientID)
        {
            SetContext();
            ClientToPKVendorClientDataList returnGCPV = GetClientToPKVendorClientDataP(ClientID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnGCPV = GetClientToPKVendorClientDataP(ClientID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return returnGCPV;
        }

        /// <summary>
        /// The same list object is sent on both attempts; nothing here copies or resets it between
        /// them.
        /// </summary>
        public override void SaveClientToPKVendorClientDataList(ClientToPKVendorClientDataList list)
        {
            SetContext();
            SaveClientToPKVendorClientDataListP(list); 

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveClientToPKVendorClientDataListP(list);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// OnlyUsingClientDB is forwarded to both attempts; the list from the last attempt is
        /// returned.
        /// </summary>
        public override SeldaVex.WebCommon.PKVendorList GetActivePKVendors(bool OnlyUsingClientDB)
        {
            SetContext();
            SeldaVex.WebCommon.PKVendorList returnList = GetActivePKVendorsP(OnlyUsingClientDB);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetActivePKVendorsP(OnlyUsingClientDB);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return returnList;
        }

        /// <summary>
        /// Builds the list locally and makes no remote call.
        /// </summary>
        public override SeldaVex.WebCommon.LimitedActionsList GetAllLimitedActionInformation(string sAssociatedSecurity)
        {
            return new SeldaVex.WebCommon.LimitedActionsList(0);
        }

        public override void SaveAllLimitedActionInformation(SeldaVex.WebCommon.LimitedActionsList lal)
        {

        }

        /// <summary>
        /// Returns the IDataAccess produced by m_oRemoteDataAccessSQL for the given vendor, with no
        /// SetContext or token check here.
        /// </summary>
        public override IDataAccess.IDataAccess GetPKVendorDataAccess(SeldaVex.WebCommon.PKVendor vendor)
        {
            return m_oRemoteDataAccessSQL.GetPKVendorDataAccess(vendor);
        }

        /// <summary>
        /// The dictionary maps int keys to Guid values as produced by GetPKVendorClientIDsP; the
        /// retry's dictionary replaces the first one on an invalid token.
        /// </summary>
        public override Dictionary<int, Guid> GetPKVendorClientIDs(Guid clientID)
        {
            SetContext();
            Dictionary<int, Guid> iRet = GetPKVendorClientIDsP(clientID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iRet = GetPKVendorClientIDsP(clientID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iRet;
        }

        /// <summary>
        /// Same as GetPKVendorClientIDs but keyed by a client ship ID, through its own P helper.
        /// </summary>
        public override Dictionary<int, Guid> GetPKVendorClientShipIDs(Guid clientShipID)
        {
            SetContext();
            Dictionary<int, Guid> iRet = GetPKVendorClientShipIDsP(clientShipID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iRet = GetPKVendorClientShipIDsP(clientShipID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iRet;
        }

        /// <summary>
        /// The workflow status and group calls here are forwarded directly to
        /// m_oRemoteDataAccessSQL with no token retry, except
        /// DeleteFromWorkflowGroupToWorkflowStatuses.
        /// </summary>
        public override void SaveWorkflowStatus(WorkflowStatusList wsl)
        {
            m_oRemoteDataAccessSQL.SaveWorkflowStatus(wsl);
        }

        /// <summary>
        /// The group list is forwarded unchanged.
        /// </summary>
        public override void SaveWorkflowGroup(WorkflowGrpList wgl)
        {
            m_oRemoteDataAccessSQL.SaveWorkflowGroup(wgl);
        }

        /// <summary>
        /// The four arguments, including the AddHistory and isUndo flags, pass through unchanged;
        /// the bool comes back from m_oRemoteDataAccessSQL.
        /// </summary>
        public override bool UpdateQuoteWorkflowStatus(Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo)
        {
            return m_oRemoteDataAccessSQL.UpdateQuoteWorkflowStatus(QuoteID, WorkflowStatus, AddHistory, isUndo);
        }

        /// <summary>
        /// StatusIDs is passed as one string; it is not split or parsed here.
        /// </summary>
        public override WorkflowInfoList LoadWorkflowInfo(string StatusIDs)
        {
            return m_oRemoteDataAccessSQL.LoadWorkflowInfo(StatusIDs);
        }

        /// <summary>
        /// Returns the count from m_oRemoteDataAccessSQL unchanged.
        /// </summary>
        public override int CountWorkflowStatusUsedByQuote(int StatusID)
        {
            return m_oRemoteDataAccessSQL.CountWorkflowStatusUsedByQuote(StatusID);
        }

        /// <summary>
        /// Returns the count from m_oRemoteDataAccessSQL unchanged; the companion of
        /// CountWorkflowStatusUsedByQuote.
        /// </summary>
        public override int CountWorkflowStatusUsedByGroup(int StatusID)
        {
            return m_oRemoteDataAccessSQL.CountWorkflowStatusUsedByGroup(StatusID);
        }
        
        /// <summary>
        /// Unlike the other workflow methods here, this delete goes through a P helper with
        /// SetContext and one retry on an invalid token.
        /// </summary>
        public override void DeleteFromWorkflowGroupToWorkflowStatuses(int StatusID)
        {
            SetContext();
            DeleteFromWorkflowGroupToWorkflowStatusesP(StatusID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteFromWorkflowGroupToWorkflowStatusesP(StatusID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Both int arguments are forwarded directly; the bool comes back unchanged.
        /// </summary>
        public override bool DealerCallBackNeedsQuestion(int DealerVendorID, int DealerCallBackQuestionFrequency)
        {
            return m_oRemoteDataAccessSQL.DealerCallBackNeedsQuestion(DealerVendorID, DealerCallBackQuestionFrequency);
        }

        /// <summary>
        /// Saves the response through DealerCallBackSaveResponseP with the standard retry, while
        /// DealerCallBackNeedsQuestion is forwarded directly.
        /// </summary>
        public override void DealerCallBackSaveResponse(int DealerVendorID, bool Response)
        {
            SetContext();
            DealerCallBackSaveResponseP(DealerVendorID, Response);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DealerCallBackSaveResponseP(DealerVendorID, Response);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Direct pass-through; contrast GetAllDiscounts below, which uses the retry sequence.
        /// </summary>
        public override DiscountCodeList GetAllDiscountCodes()
        {
            return m_oRemoteDataAccessSQL.GetAllDiscountCodes();
        }

        /// <summary>
        /// Returns the DataSet from m_oRemoteDataAccessSQL as received.
        /// </summary>
        public override DataSet GetAllDiscountPresets()
        {
            return m_oRemoteDataAccessSQL.GetAllDiscountPresets();
        }

        /// <summary>
        /// No arguments; the list from GetAllDiscountsP is fetched again after a rebuild if the
        /// token was invalid.
        /// </summary>
        public override DiscountsList GetAllDiscounts()
        {
            SetContext();
            DiscountsList oRet = GetAllDiscountsP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllDiscountsP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// Same retry shape as GetAllDiscounts, using GetAllInstallersP.
        /// </summary>
        public override InstallerList GetAllInstallers()
        {
            SetContext();
            InstallerList oRet = GetAllInstallersP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllInstallersP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// sRet is replaced by the retry's string when the first token is invalid; whatever the
        /// last attempt returns, including null, is passed back unchanged.
        /// </summary>
        public override string GetPKVersionComment(Guid VersionID)
        {
            SetContext();
            string sRet = GetPKVersionCommentP(VersionID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sRet = GetPKVersionCommentP(VersionID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sRet;
        }

        /// <summary>
        /// The parameterless overload calls the parameterless GetAllIntegrationLogEntriesP with the
        /// same one-retry sequence.
        /// </summary>
        public override IntegrationLogList GetAllIntegrationLogEntries()
        {
            SetContext();
            IntegrationLogList oRet = GetAllIntegrationLogEntriesP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllIntegrationLogEntriesP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// The Search object is sent unchanged to both attempts of the filtered helper.
        /// </summary>
        public override IntegrationLogList GetAllIntegrationLogEntries(IntegrationLogSearch Search)
        {
            SetContext();
            IntegrationLogList oRet = GetAllIntegrationLogEntriesP(Search);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllIntegrationLogEntriesP(Search);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// Returns the ID list from the last attempt made; nothing here checks for an empty list.
        /// </summary>
        public override List<Guid> GetAllLineItemMasterIDs(Guid QuoteID)
        {
            SetContext();
            List<Guid> iRet = GetAllLineItemMasterIDsP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iRet = GetAllLineItemMasterIDsP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iRet;
        }

        /// <summary>
        /// LimitByUser is forwarded and the DataSet returned as received.
        /// </summary>
        public override DataSet GetAllMessages(bool LimitByUser)
        {
            return m_oRemoteDataAccessSQL.GetAllMessages(LimitByUser);
        }

        /// <summary>
        /// Direct pass-through keyed by ClientID.
        /// </summary>
        public override NameGUIDList GetAllQuotesForClient(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetAllQuotesForClient(ClientID);
        }

        /// <summary>
        /// ParentID selects the detail entries; the list from the retry replaces the first when the
        /// token was invalid.
        /// </summary>
        public override ServerProcessingAuditDetailList GetAllServerProcessingAuditDetailEntries(Guid ParentID)
        {
            SetContext();
            ServerProcessingAuditDetailList oRet = GetAllServerProcessingAuditDetailEntriesP(ParentID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllServerProcessingAuditDetailEntriesP(ParentID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// Unfiltered overload with the standard retry.
        /// </summary>
        public override ServerProcessingAuditList GetAllServerProcessingAuditEntries()
        {
            SetContext();
            ServerProcessingAuditList oRet = GetAllServerProcessingAuditEntriesP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllServerProcessingAuditEntriesP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// The search object goes unchanged to both attempts.
        /// </summary>
        public override ServerProcessingAuditList GetAllServerProcessingAuditEntries(ServerProcessingAuditSearch search)
        {
            SetContext();
            ServerProcessingAuditList oRet = GetAllServerProcessingAuditEntriesP(search);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllServerProcessingAuditEntriesP(search);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// Messages for ParentID, fetched with the same retry as the detail entries above.
        /// </summary>
        public override ServerProcessingAuditMessageList GetAllServerProcessingAuditMessages(Guid ParentID)
        {
            SetContext();
            ServerProcessingAuditMessageList oRet = GetAllServerProcessingAuditMessagesP(ParentID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oRet = GetAllServerProcessingAuditMessagesP(ParentID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oRet;
        }

        /// <summary>
        /// Direct pass-through, while GetLimitedUserInfoBySecurity uses Reconnecting with
        /// serialized bytes.
        /// </summary>
        public override clsUserList GetAllUsers()
        {
            return m_oRemoteDataAccessSQL.GetAllUsers();
        }

        /// <summary>
        /// ConfiguratorType, PKVersion and BrandsToCheck are forwarded unchanged; the dependency
        /// list comes from m_oRemoteDataAccessSQL.
        /// </summary>
        public override ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetPKDependencies(int ConfiguratorType, int PKVersion, List<int> BrandsToCheck)
        {
            return m_oRemoteDataAccessSQL.GetPKDependencies(ConfiguratorType, PKVersion, BrandsToCheck);
        }

        /// <summary>
        /// Returns the DataSet from m_oRemoteDataAccessSQL as received.
        /// </summary>
        public override DataSet GetAllValidClientsLockup()
        {
            return m_oRemoteDataAccessSQL.GetAllValidClientsLockup();
        }

        /// <summary>
        /// Direct pass-through for the vendor limited-info list.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Inventory.VendorLimitedInfoList GetAllVendorsLimitedInfo()
        {
            return m_oRemoteDataAccessSQL.GetAllVendorsLimitedInfo();
        }

        /// <summary>
        /// Direct pass-through for the applications list.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ApplicationsList  GetApplications()
        {
            return m_oRemoteDataAccessSQL.GetApplications();
        }

        /// <summary>
        /// The int status is returned as m_oRemoteDataAccessSQL gives it.
        /// </summary>
        public override int GetAutoProcessStatus()
        {
            return m_oRemoteDataAccessSQL.GetAutoProcessStatus();
        }

        /// <summary>
        /// Returns the XML string for lineItemID as received; it is not parsed here.
        /// </summary>
        public override string GetBomXML(Guid lineItemID)
        {
            return m_oRemoteDataAccessSQL.GetBomXML(lineItemID);
        }

        /// <summary>
        /// Returns the bool for ClientID from m_oRemoteDataAccessSQL unchanged.
        /// </summary>
        public override bool GetClientContractAdjustments(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetClientContractAdjustments(ClientID);
        }

        /// <summary>
        /// Direct pass-through returning the ClientData object.
        /// </summary>
        public override SeldaVex.WebCommon.ClientData GetClientData(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetClientData(ClientID);
        }

        /// <summary>
        /// The string from the retry replaces the first one if the token was invalid; it is not
        /// checked for null or empty here.
        /// </summary>
        public override string GetClientEmail(Guid ClientID)
        {
            SetContext();
            string sRet = GetClientEmailP(ClientID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sRet = GetClientEmailP(ClientID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sRet;
        }

        /// <summary>
        /// The seldaVexUserConnectionString argument is forwarded to both attempts exactly as
        /// given, alongside the int product type.
        /// </summary>
        public override string GetWBCProductTypes(string seldaVexUserConnectionString, int WBCProductType)
        {
            SetContext();
            string iRet = GetWBCProductTypesP(seldaVexUserConnectionString, WBCProductType);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iRet = GetWBCProductTypesP(seldaVexUserConnectionString, WBCProductType);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iRet;
        }
        /// <summary>
        /// Same shape as GetClientEmail, using GetClientFaxNumberP; the string from the last
        /// attempt is returned.
        /// </summary>
        public override string GetClientFaxNumber(Guid ClientID)
        {
            SetContext();
            string sRet = GetClientFaxNumberP(ClientID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sRet = GetClientFaxNumberP(ClientID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sRet;
        }
    }

    
}
