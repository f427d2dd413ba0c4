/*
 * Private helpers of a partial data-access class that forward each request to the m_oDataAccess
 * object and turn its replies into typed objects. Most methods serialize complex arguments to byte
 * arrays with GetBinarySerialization or BaseSerializationHelper and call the matching
 * m_oDataAccess method. They load the returned bytes into a freshly created result only when the
 * array is non-null and non-empty, so a missing reply gives an empty object rather than null.
 * GetNextMessageP and both LoadLineItemMasterP overloads instead return null on an empty reply.
 * Scalar calls pass straight through, with enums converted to int and DateTime values rebuilt from
 * binary form. AddSmartLineItemMasterP recomputes a line's hash, skips the remote save when
 * nothing changed, and otherwise asks which units changed before sending the line.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Data.SqlClient;
using System.Data.Common;

#region Database Infrastructure namespaces
#endregion

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;

using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.UserManagement;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using System.Net.Http;
using ZALDETIA.CommonLibrary.Brands;

#region Calendar namespaces
#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        /// <summary>
        /// Saves one line item only when its freshly computed hash differs from the stored one, or when ForceSaveAllLines is set.
        /// When the two hashes match and no forced save is requested, nothing is sent and the call reports success.
        /// </summary>
        private bool AddSmartLineItemMasterP(Guid QuoteID, clsLineItemMaster oIM, Guid quoteHistoryID, bool ForceSaveAllLines, DateTime? quoteLastModified, HistoryAction? overrideHistoryAction, QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion)
        {
            // Recomputes oIM.HashCode from a serialization shaped by
            // AppConfig.UploadCustomerPricing, using the hash version stored for this quote as
            // read through m_oDataAccess. This must run before the comparison below, because that
            // comparison reads the freshly generated HashCode against the stored
            // LineItemMasterHashCode.
            oIM.GenerateStandardHashCodes(oIM.GetSerialization(this.AppConfig.UploadCustomerPricing, true, false), (QuoteHashCodeTypeVersion)m_oDataAccess.GetQuoteHashCodeTypeVersion(QuoteID));

            // Equal hashes mean the serialized line is unchanged since it was last stored, so the
            // remote save can be skipped unless the caller forces a save of all lines.
            if (ForceSaveAllLines || oIM.LineItemMasterHashCode.HashCode != oIM.HashCode)
            {
                // Collects the configuration and drawing hash codes of the line's units, so the
                // following call can report which units differ from what is stored remotely.
                LineItemMasterHashCodeData oConfigurationAndDrawingHashCodes = oIM.GetConfigurationAndDrawingHashCodes();
                // The returned list of changed units is applied to the line before it is
                // serialized. The order matters: GetBinarySerialization below runs only after
                // SetUnitDataSerialization has been given this list.
                LineItemMasterHashCodeReturnDataList oChangedUnits = CheckLineItemMasterUnitHashCodes(oConfigurationAndDrawingHashCodes);
                oIM.SetUnitDataSerialization(oChangedUnits);

                // The whole line travels as one binary blob. It is sent together with the history
                // ID, the force flag, the last-modified time, any history override and the hash
                // version passed in by the caller.
                bool success = m_oDataAccess.AddSmartLineItemMaster(QuoteID, oIM.GetBinarySerialization(), quoteHistoryID, ForceSaveAllLines, quoteLastModified, overrideHistoryAction, quoteHashCodeTypeVersion);

                // Set flag so that when we save next time we don't go through all the unit comparisons
                oIM.UnitConfigurationSerialize = true;
                // Unit drawing serialization is reset only on this changed-line path. A skipped
                // save leaves both flags as they were.
                oIM.ResetUnitDrawingSerialize();

                // The flags above are set before this return whatever the save reported, so they
                // end up reset even when success is false.
                return success;
            }

            // Unchanged line with no forced save: no remote call is made and no flags are touched,
            // and the method reports true.
            return true;
        }

        /// <summary>
        /// Sends the unit hash data in serialized form and returns the units the remote side
        /// reports as changed. A null or empty reply yields an empty list, which callers then see
        /// as no changed units.
        /// </summary>
        LineItemMasterHashCodeReturnDataList CheckLineItemMasterUnitHashCodesP(LineItemMasterHashCodeData data)
        {
            LineItemMasterHashCodeReturnDataList changedUnits = new LineItemMasterHashCodeReturnDataList();

            byte[] serialization = m_oDataAccess.CheckLineItemMasterUnitHashCodes(data.GetBinarySerialization());

            // Deserializing is attempted only for a non-empty reply. Otherwise the new, empty list
            // is returned as is, a guard every list-returning helper below repeats.
            if ((serialization != null) && (serialization.Length > 0))
                changedUnits.LoadBinarySerialization(serialization);

            return changedUnits;
        }

        /// <summary>
        /// Takes no arguments. It returns an empty GuidNameList when the remote side sends nothing.
        /// </summary>
        private GuidNameList GetLimitedMachineListP()
        {
            GuidNameList result = new GuidNameList();
            byte[] serialization = m_oDataAccess.GetLimitedMachineList();

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// This overload is chosen for FunctionRemotingMessageLogSearch and calls
        /// GetRemotingMessageLogForDisplay. The overload below, chosen for audit searches, calls a
        /// different remote method.
        /// </summary>
        private FunctionRemotingMessageLogDisplayList GetRemotingMessageLogForDisplayP(FunctionRemotingMessageLogSearch search)
        {
            FunctionRemotingMessageLogDisplayList result = new FunctionRemotingMessageLogDisplayList();
            byte[] serialization = m_oDataAccess.GetRemotingMessageLogForDisplay(search.GetBinarySerialization());

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Chosen for AuditRemotingMessageLogSearch. It calls GetAuditRemotingMessageLogForDisplay
        /// and loads an AuditRemotingMessageLogDisplayList.
        /// </summary>
        private AuditRemotingMessageLogDisplayList GetRemotingMessageLogForDisplayP(AuditRemotingMessageLogSearch search)
        {
            AuditRemotingMessageLogDisplayList result = new AuditRemotingMessageLogDisplayList();
            byte[] serialization = m_oDataAccess.GetAuditRemotingMessageLogForDisplay(search.GetBinarySerialization());

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Looks up log detail rows by integer ID. The detail list type is shared by both log kinds
        /// above.
        /// </summary>
        private BaseRemotingMessageLogDetailDisplayList GetRemotingMessageLogDetailForDisplayP(int ID)
        {
            BaseRemotingMessageLogDetailDisplayList result = new BaseRemotingMessageLogDetailDisplayList();
            byte[] serialization = m_oDataAccess.GetRemotingMessageLogDetailForDisplay(ID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The field name goes through unchanged as a string. The value comes back as the remote
        /// side formats it.
        /// </summary>
        private string GetClientFieldAsStringP(Guid ClientID, string Field)
        {
            return m_oDataAccess.GetClientFieldAsString(ClientID, Field);
        }

        /// <summary>
        /// Passes the user and the isManufacturer flag. An empty reply gives an empty
        /// UserDataMgtList.
        /// </summary>
        private UserDataMgtList GetUsersCorrespondingToP(Guid userID, bool isManufacturer)
        {
            UserDataMgtList result = new UserDataMgtList();
            byte[] serialization = m_oDataAccess.GetUsersCorrespondingTo(userID, isManufacturer);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Same as the overload above but also forwards filterByUserId. A null value here is passed
        /// along unchanged to the remote overload.
        /// </summary>
        private UserDataMgtList GetUsersCorrespondingToP(Guid userID, bool isManufacturer, Guid? filterByUserId)
        {
            UserDataMgtList result = new UserDataMgtList();
            byte[] serialization = m_oDataAccess.GetUsersCorrespondingTo(userID, isManufacturer, filterByUserId);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// A straight pass-through returning the remote answer for whether lookupUserId corresponds
        /// to userID.
        /// </summary>
        private bool DoesUserCorrespondToP(Guid userID, bool isManufacturer, Guid lookupUserId)
        {
            return m_oDataAccess.DoesUserCorrespondTo(userID, isManufacturer, lookupUserId);
        }

        /// <summary>
        /// UserIDs travels as a single string alongside the AllUsers flag. Both are forwarded
        /// unchanged.
        /// </summary>
        private clsUserList GetUsersP(bool AllUsers, string UserIDs)
        {
            clsUserList result = new clsUserList();
            byte[] serialization = m_oDataAccess.GetUsers(AllUsers, UserIDs);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Returns the security text exactly as the remote side supplies it.
        /// </summary>
        private string GetUserSecurityP()
        {
            return m_oDataAccess.GetUserSecurity();
        }

        /// <summary>
        /// The search parameters are serialized to bytes before the call. An empty reply gives an
        /// empty QuoteSearchResultList.
        /// </summary>
        private QuoteSearchResultList SearchForQuoteP(SqlSearchParameters SearchParams)
        {
            QuoteSearchResultList result = new QuoteSearchResultList();
            byte[] serialization = m_oDataAccess.SearchForQuote(SearchParams.GetBinarySerialization());

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Returns the remote count directly, with no caching.
        /// </summary>
        private int GetUnreadMessageCountP()
        {
            return m_oDataAccess.GetUnreadMessageCount();
        }

        /// <summary>
        /// Unlike most helpers here, a Message is created only when bytes arrive. With no pending
        /// message the result is null, so callers must check for null.
        /// </summary>
        private Message GetNextMessageP()
        {
            Message result = null;
            byte[] serialization = m_oDataAccess.GetNextMessage();

            if ((serialization != null) && (serialization.Length > 0))
            {
                result = new Message();
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The query text is forwarded as given. Data sets are filled with LoadSerialization rather
        /// than LoadBinarySerialization, a pattern every FastSerializableDataSet and DataTable
        /// helper here follows.
        /// </summary>
        private FastSerializableDataSet GetDataSetFromQueryP(string SqlQuery)
        {
            FastSerializableDataSet oResult = new FastSerializableDataSet();

            byte[] serialization = m_oDataAccess.GetDataSetFromQuery(SqlQuery);
            if ((serialization != null) && (serialization.Length > 0))
            {
                oResult.LoadSerialization(serialization);
            }

            return oResult;
        }

        /// <summary>
        /// Forwards the procedure name with the license ID. An empty reply gives an empty data set.
        /// </summary>
        private FastSerializableDataSet GetDataSetFromLicensedProcedureP(string procedure, int iLicenseID)
        {
            FastSerializableDataSet oResult = new FastSerializableDataSet();

            byte[] serialization = m_oDataAccess.GetDataSetFromLicensedProcedure(procedure, iLicenseID);
            if ((serialization != null) && (serialization.Length > 0))
            {
                oResult.LoadSerialization(serialization);
            }

            return oResult;
        }

        /// <summary>
        /// Fire-and-forget call that returns nothing to the caller.
        /// </summary>
        private void QuoteHasNoManufacturerLinesP(Guid gQuoteID)
        {
            m_oDataAccess.QuoteHasNoManufacturerLines(gQuoteID);
        }


        /// <summary>
        /// The three ref arguments are handed to the remote call, which may overwrite them. Their
        /// values after the call are whatever it left there.
        /// </summary>
        private void GetLineItemInfoP(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            m_oDataAccess.GetLineItemInfo(gLineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);
        }

        /// <summary>
        /// Returns an empty data set when the remote side has no company information for UserID.
        /// </summary>
        private FastSerializableDataSet GetUserCompanyInfoP(Guid UserID)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetUserCompanyInfo(UserID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Same reply handling as the helper above, keyed by client instead of user.
        /// </summary>
        private FastSerializableDataSet GetUsersForClientP(Guid ClientID)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetUsersForClient(ClientID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The reduced per-client user list comes back as a NameGUIDList rather than a data set.
        /// </summary>
        private NameGUIDList GetUsersForClientLimitedInfoP(Guid ClientID)
        {
            NameGUIDList result = new NameGUIDList();
            byte[] serialization = m_oDataAccess.GetUsersForClientLimitedInfo(ClientID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The skip list is serialized with BaseSerializationHelper. projectName and maxNum are
        /// forwarded unchanged.
        /// </summary>
        private QuoteLimitedInfoList GetQuoteLimitedInfoP(string projectName, int maxNum, List<Guid> quoteIDsToSkip)
        {
            QuoteLimitedInfoList result = new QuoteLimitedInfoList();
            byte[] serialization = m_oDataAccess.GetQuoteLimitedInfo(projectName, maxNum, BaseSerializationHelper.GetBinarySerialization(quoteIDsToSkip));

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Fetches one quote's limited info. AddQuoteChildren is passed through to control whether
        /// child data is included remotely.
        /// </summary>
        private QuoteLimitedInfo GetQuoteLimitedInfoP(Guid QuoteID, bool AddQuoteChildren)
        {
            QuoteLimitedInfo result = new QuoteLimitedInfo();
            byte[] serialization = m_oDataAccess.GetQuoteLimitedInfo(QuoteID, AddQuoteChildren);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Sends the list of quote IDs as one serialized blob and returns a single data table.
        /// </summary>
        private FastSerializableDataTable GetAllQuoteP(List<Guid> QuoteID)
        {
            FastSerializableDataTable result = new FastSerializableDataTable();
            byte[] serialization = m_oDataAccess.GetAllQuote(BaseSerializationHelper.GetBinarySerialization(QuoteID));

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The GetAllClientsP overloads each map one-to-one onto a GetAllClients remote overload
        /// with the same extra arguments. This one takes no filter.
        /// </summary>
        private FastSerializableDataSet GetAllClientsP()
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetAllClients();

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        private FastSerializableDataSet GetAllClientsP(ClientFilter filer)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            // Convert.ToInt32 on the enum sends its underlying integer value. For example, a
            // member defined as 2 goes over as 2.
            byte[] serialization = m_oDataAccess.GetAllClients(Convert.ToInt32(filer));

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        private FastSerializableDataSet GetAllClientsP(ClientFilter filer, SqlSearchList searchFields)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            // searchFields is serialized before sending, so a null searchFields would fail here
            // before any remote call.
            byte[] serialization = m_oDataAccess.GetAllClients(Convert.ToInt32(filer), searchFields.GetBinarySerialization());

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        private FastSerializableDataSet GetAllClientsP(ClientFilter Filter, bool CheckForSubAccounts)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetAllClients(Convert.ToInt32(Filter), CheckForSubAccounts);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Adds ParentClientID and ExcludeParent to the filtered search. Both are forwarded
        /// unchanged.
        /// </summary>
        private FastSerializableDataSet GetAllClientsP(ClientFilter filter, SqlSearchList searchFields, Guid ParentClientID, bool ExcludeParent)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetAllClients(Convert.ToInt32(filter), searchFields.GetBinarySerialization(), ParentClientID, ExcludeParent);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Filter and search fields with the sub-account check. The reply is handled like the other
        /// overloads.
        /// </summary>
        private FastSerializableDataSet GetAllClientsP(ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetAllClients(Convert.ToInt32(Filter), searchFields.GetBinarySerialization(), CheckForSubAccounts);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The widest overload, which additionally forwards SearchShipAddresses.
        /// </summary>
        private FastSerializableDataSet GetAllClientsP(ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetAllClients(Convert.ToInt32(Filter), searchFields.GetBinarySerialization(), CheckForSubAccounts, SearchShipAddresses);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Returns the remote delete result directly.
        /// </summary>
        private bool DeleteQuoteP(Guid QuoteID)
        {
            return m_oDataAccess.DeleteQuote(QuoteID);
        }

        /// <summary>
        /// Both the line item ID and its quote ID are forwarded.
        /// </summary>
        private bool DeleteLineItemMasterP(Guid oIMid, Guid QuoteID)
        {
            return m_oDataAccess.DeleteLineItemMaster(oIMid, QuoteID);
        }

        /// <summary>
        /// Child relationships of a quote. An empty reply gives an empty list.
        /// </summary>
        private QuoteRelationShipList LoadChildQuotesP(Guid QuoteID)
        {
            QuoteRelationShipList result = new QuoteRelationShipList();
            byte[] serialization = m_oDataAccess.LoadChildQuotes(QuoteID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Loads a single parent–child relationship. An empty reply gives a default
        /// QuoteRelationShip, not null.
        /// </summary>
        private QuoteRelationShip LoadChildQuoteP(Guid ParentQuoteID, Guid ChildQuoteID)
        {
            QuoteRelationShip result = new QuoteRelationShip();
            byte[] serialization = m_oDataAccess.LoadChildQuote(ParentQuoteID, ChildQuoteID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Mirror of LoadChildQuotesP for the parent direction.
        /// </summary>
        private QuoteRelationShipList LoadParentQuotesP(Guid QuoteID)
        {
            QuoteRelationShipList result = new QuoteRelationShipList();
            byte[] serialization = m_oDataAccess.LoadParentQuotes(QuoteID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        private bool LineItemMasterExistsP(Guid lineItemMasterID)
        {
            return m_oDataAccess.LineItemMasterExists(lineItemMasterID);
        }

        /// <summary>
        /// quoteHistoryID is set by the remote call through its out parameter. The quote travels in
        /// binary form.
        /// </summary>
        private bool AddQuoteP(clsQuotation oQD, out Guid quoteHistoryID)
        {
            return m_oDataAccess.AddQuote(oQD.GetBinarySerialization(), out quoteHistoryID);
        }

        /// <summary>
        /// The remote call returns the data through an out byte array. A null or empty array makes
        /// this method return null rather than an empty line item.
        /// </summary>
        private clsLineItemMaster LoadLineItemMasterP(Guid lineItemMasterId)
        {
            byte[] serialization;
            m_oDataAccess.LoadLineItemMaster(lineItemMasterId, out serialization);
            if ((serialization != null) && (serialization.Length > 0))
            {
                clsLineItemMaster result = new clsLineItemMaster();
                result.LoadBinarySerialization(serialization);

                return result;
            }
            return null;
        }

        /// <summary>
        /// Edits with the remote side's default handling of missing lines. quoteHistoryID is
        /// assigned by the remote call.
        /// </summary>
        private bool EditQuoteP(clsQuotation oQD, out Guid quoteHistoryID)
        {
            return m_oDataAccess.EditQuote(oQD.GetBinarySerialization(), out quoteHistoryID);
        }

        /// <summary>
        /// Passes DeleteMissingLines explicitly. Otherwise it is identical to the overload above.
        /// </summary>
        private bool EditQuoteP(clsQuotation oQD, bool DeleteMissingLines, out Guid quoteHistoryID)
        {
            return m_oDataAccess.EditQuote(oQD.GetBinarySerialization(), DeleteMissingLines, out quoteHistoryID);
        }

        /// <summary>
        /// Calls the remote LoadLineItemMaster overload that takes the out array first. Like the
        /// overload above, it returns null when no bytes come back.
        /// </summary>
        private clsLineItemMaster LoadLineItemMasterP(Guid lineItemMasterId, Guid QuoteID)
        {
            byte[] serialization;
            m_oDataAccess.LoadLineItemMaster(out serialization, lineItemMasterId);
            if ((serialization != null) && (serialization.Length > 0))
            {
                clsLineItemMaster result = new clsLineItemMaster();
                result.LoadBinarySerialization(serialization);

                return result;
            }
            return null;
        }

        private string GetQuoteErrorMessageP(Guid QuoteID)
        {
            return m_oDataAccess.GetQuoteErrorMessage(QuoteID);
        }

        /// <summary>
        /// The flag enum is sent as its integer value.
        /// </summary>
        private void SetQuoteFlagP(Guid QuoteID, QuoteFlags Flag, string FlagMessage)
        {
            m_oDataAccess.SetQuoteFlag(QuoteID, Convert.ToInt32(Flag), FlagMessage);
        }

        /// <summary>
        /// The remote call writes an int and the message through out parameters. The int is cast
        /// back to QuoteFlags, so the incoming Flag value is replaced; a remote 0 yields
        /// (QuoteFlags)0.
        /// </summary>
        private void ViewQuoteFlagP(Guid QuoteID, ref QuoteFlags Flag, ref string FlagMessage)
        {
            int result = 0;
            m_oDataAccess.ViewQuoteFlag(QuoteID, out result, out FlagMessage);
            Flag = (QuoteFlags)result;
        }

        private void ClearQuoteFlagP(Guid QuoteID)
        {
            m_oDataAccess.ClearQuoteFlag(QuoteID);
        }

        /// <summary>
        /// Unlike the other enum-taking helpers, Status is passed as the enum itself, without
        /// conversion to int.
        /// </summary>
        private void SetLineItemMasterVerificationStatusFieldsP(Guid LineItemMasterID, QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID)
        {
            m_oDataAccess.SetLineItemMasterVerificationStatusFields(LineItemMasterID, Status, VerificationStatusModifiedUserID, VerificationCompletedUserID);
        }

        /// <summary>
        /// An empty reply gives an empty CPBrandList.
        /// </summary>
        private CPBrandList GetAllBrandsP(bool ActiveBrandsOnly)
        {
            CPBrandList result = new CPBrandList();
            byte[] serialization = m_oDataAccess.GetAllBrands(ActiveBrandsOnly);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The three integers are forwarded unchanged. The brand name comes back as a string.
        /// </summary>
        private string GetBrandNameP(int ConfiguratorType, int PKVersion, int BrandID)
        {
            return m_oDataAccess.GetBrandName(ConfiguratorType, PKVersion, BrandID);
        }

        /// <summary>
        /// Clients for one user come back as a NameGUIDList.
        /// </summary>
        private NameGUIDList GetAllClientsForUserP(Guid UserID)
        {
            NameGUIDList result = new NameGUIDList();
            byte[] serialization = m_oDataAccess.GetAllClientsForUser(UserID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// An empty reply gives a default ConfiguratorStruct rather than null.
        /// </summary>
        private ConfiguratorStruct GetVersionInfoP(Guid VersionID)
        {
            ConfiguratorStruct result = new ConfiguratorStruct();
            byte[] serialization = m_oDataAccess.GetVersionInfo(VersionID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Delegates with a null LCID, so there is one code path for both overloads.
        /// </summary>
        private ConfiguratorStruct GetNewestVersionP(Guid ConfiguratorID)
        {
            return this.GetNewestVersionP(ConfiguratorID, null);
        }

        /// <summary>
        /// LCID may be null and is forwarded as such. An empty reply gives a default
        /// ConfiguratorStruct.
        /// </summary>
        private ConfiguratorStruct GetNewestVersionP(Guid ConfiguratorID, int? LCID)
        {
            ConfiguratorStruct result = new ConfiguratorStruct();
            byte[] serialization = m_oDataAccess.GetNewestVersion(ConfiguratorID, LCID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Returns the remote answer for the quote and line item pair.
        /// </summary>
        private bool LinesNeedEngineeringP(Guid QuoteID, Guid LineItemMasterID)
        {
            return m_oDataAccess.LinesNeedEngineering(QuoteID, LineItemMasterID);
        }

        private string GetLockUserNameP(Guid QuoteID)
        {
            return m_oDataAccess.GetLockUserName(QuoteID);
        }

        /// <summary>
        /// DateTime.FromBinary decodes a 64-bit value in DateTime.ToBinary form, keeping its Kind.
        /// </summary>
        private DateTime GetLockTimeP(Guid QuoteID)
        {
            return DateTime.FromBinary(m_oDataAccess.GetLockTime(QuoteID));
        }

        /// <summary>
        /// Decoded the same way as the lock time above.
        /// </summary>
        private DateTime GetLastUpdateTimeP(Guid QuoteID)
        {
            return DateTime.FromBinary(m_oDataAccess.GetLastUpdateTime(QuoteID));
        }

        /// <summary>
        /// Loads every preference entry. An empty reply gives an empty list.
        /// </summary>
        private clsPreferencesList GetUserPreferencesAllP()
        {
            clsPreferencesList result = new clsPreferencesList();
            byte[] serialization = m_oDataAccess.GetUserPreferencesAll();

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The status enum is sent as its integer value.
        /// </summary>
        private void UpdateQuoteStatusP(Guid QuoteID, QuoteStatus qs)
        {
            m_oDataAccess.UpdateQuoteStatus(QuoteID, Convert.ToInt32(qs));
        }

        /// <summary>
        /// The GetQuoteIDP overloads are chosen by argument type. This one looks up the quote by
        /// its number string.
        /// </summary>
        private Guid GetQuoteIDP(string QuoteNumber)
        {
            return m_oDataAccess.GetQuoteID(QuoteNumber);
        }

        /// <summary>
        /// This one looks up the quote that owns a given line item ID.
        /// </summary>
        private Guid GetQuoteIDP(Guid LineItemID)
        {
            return m_oDataAccess.GetQuoteID(LineItemID);
        }

        private Guid GetQuoteIDByIntegrationIDP(string IntegrationID)
        {
            return m_oDataAccess.GetQuoteIDByIntegrationID(IntegrationID);
        }

        /// <summary>
        /// The column name is passed as a string and chooses which Users column the remote side
        /// reads.
        /// </summary>
        private string GetUserTerritoryP(string UserName, string ColumnNameInUsersTable)
        {
            return m_oDataAccess.GetUserTerritory(UserName, ColumnNameInUsersTable);
        }

        /// <summary>
        /// invDataBaseLocation is forwarded unchanged with the vendor ID.
        /// </summary>
        private string GetVendorFaxNumberP(Guid VendorID, string invDataBaseLocation)
        {
            return m_oDataAccess.GetVendorFaxNumber(VendorID, invDataBaseLocation);
        }

        /// <summary>
        /// An empty reply gives a default clsTemplate rather than null.
        /// </summary>
        private clsTemplate GetTemplateByQuoteIDP(Guid quoteID)
        {
            clsTemplate result = new clsTemplate();
            byte[] serialization = m_oDataAccess.GetTemplateByQuoteID(quoteID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// An empty reply gives a default ClientNote.
        /// </summary>
        private ClientNote GetClientNoteP(Guid ID)
        {
            ClientNote result = new ClientNote();
            byte[] serialization = m_oDataAccess.GetClientNote(ID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadBinarySerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// Existence check by quote number.
        /// </summary>
        private bool QuoteExistsP(string QuoteNumber)
        {
            return m_oDataAccess.QuoteExists(QuoteNumber);
        }

        /// <summary>
        /// Existence check by quote ID.
        /// </summary>
        private bool QuoteExistsP(Guid quoteID)
        {
            return m_oDataAccess.QuoteExists(quoteID);
        }


        /// <summary>
        /// Maps a client ID to its integration ID.
        /// </summary>
        private string GetIntegrationIDP(Guid ClientID)
        {
            return m_oDataAccess.GetIntegrationID(ClientID);
        }

        /// <summary>
        /// The reverse of GetIntegrationIDP.
        /// </summary>
        private Guid GetClientIDP(string IntegrationID)
        {
            return m_oDataAccess.GetClientID(IntegrationID);
        }

        /// <summary>
        /// Reads the strings through an explicit SerializationReader rather than a Load method on a
        /// result object. An empty reply leaves the empty list.
        /// </summary>
        private List<string> GetClientInitialsP(Guid ClientID)
        {
            List<string> result = new List<string>();
            byte[] serialization = m_oDataAccess.GetClientInitials(ClientID);

            if ((serialization != null) && (serialization.Length > 0))
            {
                SerializationReader serializationReader = new SerializationReader(serialization);
                result = BaseSerializationHelper.LoadBinarySerialization<string>(serializationReader);

                // The reader is closed once the list has been read. An exception in the read above
                // would skip this call.
                serializationReader.Close();
            }

            return result;
        }

        /// <summary>
        /// An empty reply gives an empty data set.
        /// </summary>
        private FastSerializableDataSet GetPostalCodesP(string PostalCode)
        {
            FastSerializableDataSet result = new FastSerializableDataSet();
            byte[] serialization = m_oDataAccess.GetPostalCodes(PostalCode);

            if ((serialization != null) && (serialization.Length > 0))
            {
                result.LoadSerialization(serialization);
            }

            return result;
        }

        /// <summary>
        /// The sales rep IDs are serialized as one blob. The empty list is replaced by the
        /// deserialized list only when bytes arrive.
        /// </summary>
        private List<Guid> GetUserIDsForSalesPeopleP(List<Guid> SalesRepIDs)
        {
            List<Guid> results = new List<Guid>();
            byte[] serialization = m_oDataAccess.GetUserIDsForSalesPeople(BaseSerializationHelper.GetBinarySerialization(SalesRepIDs));

            if ((serialization != null) && (serialization.Length > 0))
            {
                results = BaseSerializationHelper.LoadBinarySerialization<Guid>(serialization);
            }

            return results;
        }
    }
}
