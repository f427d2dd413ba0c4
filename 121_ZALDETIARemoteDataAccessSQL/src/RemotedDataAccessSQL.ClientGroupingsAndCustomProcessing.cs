/*
 * Wraps data-access calls to a remote SQL backend so that each one can survive a single rejected
 * token. Most public overrides call SetContext, run the work through a private P-suffixed helper
 * or the m_oDataAccess object, and then ask InvalidToken whether that attempt was rejected. On
 * rejection the remote component is rebuilt with InitializeRemoteComponent(true) and the identical
 * call is repeated exactly once; a second rejection raises the exception built by
 * CommonFunctions.CreateInvalidTokenMessageException. Other members forward straight to
 * m_oRemoteDataAccessSQL with no context setup and no retry, and client grouping data crosses the
 * boundary as byte arrays via GetBinarySerialization and LoadBinarySerialization.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.UserManagement;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        #region Public Functions

        #region CustomProcessing

        /// <summary>
        /// Returns the workflow tasks for a user and sets the template for the retry flow used
        /// across this class: first attempt, token check, one reinitialize-and-retry, then an
        /// exception if the token is still rejected.
        /// </summary>
        public override CommonLibrary.WorkflowTaskList GetCustomProcessTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs)
        {
            // SetContext runs only once, before the first attempt; the retry after reinitializing
            // does not call it again.
            SetContext();
            CommonLibrary.WorkflowTaskList temp = GetCustomProcessTasksForUserP(userID, manufacturer, groupIDs);
            // The first result is kept only when this check passes; otherwise it is replaced by
            // whatever the second attempt returns.
            if (InvalidToken())
            {
                // Passing true here marks the recovery path, unlike Initialize, which sets the
                // component up with false.
                InitializeRemoteComponent(true);
                temp = GetCustomProcessTasksForUserP(userID, manufacturer, groupIDs);
                // Checked again after the retry so a caller never receives a result from an
                // attempt that was rejected twice.
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Same single-retry flow for the user's notification list, with the manufacturer flag
        /// passed unchanged to both attempts.
        /// </summary>
        public override CommonLibrary.NotificationList GetNotificationsForUser(Guid userID, bool manufacturer)
        {
            SetContext();
            CommonLibrary.NotificationList temp = GetNotificationsForUserP(userID, manufacturer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetNotificationsForUserP(userID, manufacturer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Count-only counterpart of GetNotificationsForUser; the int from a rejected first attempt
        /// is overwritten by the retry, so it is never returned.
        /// </summary>
        public override int GetNotificationsCountForUser(Guid userId, bool manufacturer)
        {
            SetContext();

            int notificationCount = GetNotificationsCountForUserP(userId, manufacturer);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                notificationCount = GetNotificationsCountForUserP(userId, manufacturer);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return notificationCount;
        }

        /// <summary>
        /// Fetches workflow info for one quote through GetQuoteWFInfoP, repeating the lookup once
        /// after a reinitialize if the token was rejected.
        /// </summary>
        public override CommonLibrary.QuoteWFInfo GetQuoteWFInfo(Guid quoteID)
        {
            SetContext();
            CommonLibrary.QuoteWFInfo ret = GetQuoteWFInfoP(quoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = GetQuoteWFInfoP(quoteID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return ret;
        }

        /// <summary>
        /// When the first attempt is rejected the whole date list is sent a second time, and the
        /// returned flag is the one from that second attempt.
        /// </summary>
        public override bool SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID)
        {
            SetContext();
            bool ret = SaveWorkflowUnavailableDatesP(alDates, licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = SaveWorkflowUnavailableDatesP(alDates, licenseID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return ret;
        }
        /// <summary>
        /// Read counterpart of SaveWorkflowUnavailableDates, keyed by the same license ID.
        /// </summary>
        public override List<DateTime> GetWorkflowUnavailableDates(int licenseID)
        {
            SetContext();
            List<DateTime> ret = GetWorkflowUnavailableDatesP(licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = GetWorkflowUnavailableDatesP(licenseID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return ret;
        }

        /// <summary>
        /// Returns the license IDs tied to the user for the named application; userID and
        /// applicationName are reused unchanged on the retry.
        /// </summary>
        public override List<int> GetLicenseIDsForUser(Guid userID, string applicationName)
        {
            SetContext();
            List<int> ret = GetLicenseIDsForUserP(userID, applicationName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = GetLicenseIDsForUserP(userID, applicationName);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return ret;
        }

        /// <summary>
        /// Single-ID lookup for a client within an application, following the same retry flow as
        /// GetLicenseIDsForUser.
        /// </summary>
        public override int GetLicenseIDForClient(Guid clientID, string applicationName)
        {
            SetContext();
            int licID = GetLicenseIDForClientP(clientID, applicationName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                licID = GetLicenseIDForClientP(clientID, applicationName);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return licID;
        }
        #endregion

        #region CoreObjects
        /// <summary>
        /// Forwards directly to the inner m_oRemoteDataAccessSQL object without SetContext or any
        /// token check, so a rejected token is not retried by this method.
        /// </summary>
        public override void AddLineItemMasterVerificationHoldHistory(Guid QuoteID, Guid LineItemID, Guid UserID, int MasterNumber, int MinorNumber)
        {
            m_oRemoteDataAccessSQL.AddLineItemMasterVerificationHoldHistory(QuoteID, LineItemID, UserID, MasterNumber, MinorNumber);
        }

        /// <summary>
        /// With no return value, the outcome is judged only by InvalidToken; on rejection the same
        /// status change is sent again after reinitializing.
        /// </summary>
        public override void SetLineItemMasterVerificationStatusFields(Guid LineItemMasterID, CommonLibrary.Quotation.QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID)
        {
            SetContext();
            SetLineItemMasterVerificationStatusFieldsP(LineItemMasterID, Status, VerificationStatusModifiedUserID, VerificationCompletedUserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SetLineItemMasterVerificationStatusFieldsP(LineItemMasterID, Status, VerificationStatusModifiedUserID, VerificationCompletedUserID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }
        #endregion

        #region DealerVendorManagement

        /// <summary>
        /// The same dealerVendor instance is handed to both attempts, so any changes the first
        /// attempt made to it carry into the retry.
        /// </summary>
        public override void SaveUserVendorSettings(CommonLibrary.DealerVendor.DealerVendorDefinition dealerVendor)
        {
            SetContext();
            SaveUserVendorSettingsP(dealerVendor);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveUserVendorSettingsP(dealerVendor);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        #endregion

        /// <summary>
        /// Order matters: base initialization runs first with the override location, configuration
        /// and optional logging callback, then the disposed flag is cleared so the instance can be
        /// used again, and only after that is the remote component set up with false.
        /// </summary>
        public override void Initialize(string overrideDataBaseLocation, ApplicationConfiguration.clsApplicationConfiguration appConfig, Action<DataAccessLoggingMessage> loggingAction = null)
        {
            base.Initialize(overrideDataBaseLocation, appConfig, loggingAction);
            m_bDisposed = false;
            InitializeRemoteComponent(false);
        }
        #endregion

        #region Remoted Functions

        /// <summary>
        /// UserID reads and writes the inner m_oRemoteDataAccessSQL object directly, with no
        /// SetContext call or token retry; the properties below follow the same pass-through rule.
        /// </summary>
        public override Guid UserID
        {
            get
            {
                return m_oRemoteDataAccessSQL.UserID;
            }
            set
            {
                m_oRemoteDataAccessSQL.UserID = value;
            }
        }

        public override Guid MachineID
        {
            get
            {
                return m_oRemoteDataAccessSQL.MachineID;
            }
            set
            {
                m_oRemoteDataAccessSQL.MachineID = value;
            }
        }

        /// <summary>
        /// Get-only: hands back whatever stock unit data access the inner object exposes.
        /// </summary>
        public override IStockUnitDataAccess StockUnitDataAccess
        {
            get
            {
                return m_oRemoteDataAccessSQL.StockUnitDataAccess;
            }
        }

        /// <summary>
        /// Both accessors read and write the inner object's flag directly.
        /// </summary>
        public override bool RunningFromApplication
        {
            get { return m_oRemoteDataAccessSQL.RunningFromApplication; }
            set { m_oRemoteDataAccessSQL.RunningFromApplication = value; }
        }

        /// <summary>
        /// Returns discounts in effect for a client on the given date, with an empty-ID short
        /// circuit ahead of the usual retry flow.
        /// </summary>
        public override DiscountInfoList GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate)
        {
            SetContext();
            // For Guid.Empty a new DiscountInfoList with zero entries is returned without
            // contacting the backend and without any token check, although SetContext has already
            // run.
            if (ClientID != Guid.Empty)
            {
                DiscountInfoList temp = GetDiscountsForClientP(ClientID, EffectiveDate);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    temp = GetDiscountsForClientP(ClientID, EffectiveDate);
                    if (InvalidToken())
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                }
                return temp;
            }
            else
                return new DiscountInfoList();
        }

        /// <summary>
        /// Resolves a group's name through GetGroupNameP with the standard single retry.
        /// </summary>
        public override string GetGroupName(Guid GroupID)
        {
            SetContext();
            string temp = GetGroupNameP(GroupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetGroupNameP(GroupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Results come back through the three ref parameters rather than a return value.
        /// </summary>
        public override void GetLineItemInfo(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            SetContext();
            GetLineItemInfoP(gLineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // The same ref variables, possibly already written by the rejected first attempt,
                // are passed to the retry.
                GetLineItemInfoP(gLineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

        }

        /// <summary>
        /// Returns a DataSet of company info for a user, repeating the fetch once if the token was
        /// rejected.
        /// </summary>
        public override DataSet GetUserCompanyInfo(Guid UserID)
        {
            SetContext();
            DataSet tempData = GetUserCompanyInfoP(UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                tempData = GetUserCompanyInfoP(UserID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return tempData;
        }

        /// <summary>
        /// Void call on a quote; if the first attempt is rejected the whole call is issued a second
        /// time.
        /// </summary>
        public override void QuoteHasNoManufacturerLines(Guid gQuoteID)
        {
            SetContext();
            QuoteHasNoManufacturerLinesP(gQuoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                QuoteHasNoManufacturerLinesP(gQuoteID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns a full DataSet of the users belonging to a client.
        /// </summary>
        public override DataSet GetUsersForClient(Guid ClientID)
        {
            SetContext();
            DataSet tempData = GetUsersForClientP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                tempData = GetUsersForClientP(ClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return tempData;
        }
        /// <summary>
        /// Lighter name-and-GUID list of a client's users, fetched through
        /// GetUsersForClientLimitedInfoP with the same retry flow.
        /// </summary>
        public override NameGUIDList GetUsersForClientLimitedInfo(Guid ClientID, bool Manufacturer)
        {
            SetContext();
            NameGUIDList temp = GetUsersForClientLimitedInfoP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetUsersForClientLimitedInfoP(ClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        public override CommonLibrary.Quotation.LineItemMasterList GetAllLineItemMasters(Guid QuoteID)
        {
            // Default options skip unit drawings only when Context equals
            // RemoteDataAccessSQLContext.Sales; in any other context SkipLoadingUnitDrawings is
            // false. The overload below carries the retry logic.
            return GetAllLineItemMasters(QuoteID, new LineLoadingOptions { SkipLoadingUnitDrawings = Context == RemoteDataAccessSQLContext.Sales });
        }

        /// <summary>
        /// The loadingOptions object is passed unchanged to both attempts.
        /// </summary>
        public override CommonLibrary.Quotation.LineItemMasterList GetAllLineItemMasters(Guid QuoteID, LineLoadingOptions loadingOptions)
        {
            SetContext();
            CommonLibrary.Quotation.LineItemMasterList temp = GetAllLineItemMastersP(QuoteID, loadingOptions);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllLineItemMastersP(QuoteID, loadingOptions);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Delegates to the single-argument overload, which applies the empty-ID check and the
        /// retry.
        /// </summary>
        public override string GetQuoteNumber(Guid QuoteID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            return GetQuoteNumber(QuoteID);
        }
        /// <summary>
        /// Guid.Empty returns string.Empty with no backend call; any other ID goes through
        /// GetQuoteNumberP with one retry on a rejected token.
        /// </summary>
        public override string GetQuoteNumber(Guid QuoteID)
        {
            SetContext();
            if (QuoteID != Guid.Empty)
            {
                string temp = GetQuoteNumberP(QuoteID);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    temp = GetQuoteNumberP(QuoteID);
                    if (InvalidToken())
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                }
                return temp;
            }
            else
                return string.Empty;
        }

        /// <summary>
        /// Searches quotes by project name with a result cap of maxNum, and the same quoteIDsToSkip
        /// list is reused on the retry.
        /// </summary>
        public override QuoteLimitedInfoList GetQuoteLimitedInfo(string projectName, int maxNum, List<Guid> quoteIDsToSkip)
        {
            SetContext();
            QuoteLimitedInfoList temp = GetQuoteLimitedInfoP(projectName, maxNum, quoteIDsToSkip);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetQuoteLimitedInfoP(projectName, maxNum, quoteIDsToSkip);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Single-quote variant; AddQuoteChildren is passed through to both attempts.
        /// </summary>
        public override QuoteLimitedInfo GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren)
        {
            SetContext();
            QuoteLimitedInfo temp = GetQuoteLimitedInfoP(QuoteID, AddQuoteChildren);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetQuoteLimitedInfoP(QuoteID, AddQuoteChildren);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Takes a list of quote IDs and returns a single DataTable from GetAllQuoteP.
        /// </summary>
        public override DataTable GetAllQuote(List<Guid> QuoteID)
        {
            SetContext();
            DataTable temp = GetAllQuoteP(QuoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllQuoteP(QuoteID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Each GetAllClients overload below forwards its filter, search and flag arguments to the
        /// GetAllClientsP overload of matching shape and applies the same single retry; this one
        /// takes no filter.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer)
        {
            SetContext();
            DataSet temp = GetAllClientsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Filtered variant of the client listing.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filer)
        {
            SetContext();
            DataSet temp = GetAllClientsP(filer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP(filer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Adds search fields to the filter.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filer, SqlSearchList searchFields)
        {
            SetContext();
            DataSet temp = GetAllClientsP(filer, searchFields);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP(filer, searchFields);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }
        /// <summary>
        /// Filter plus the sub-account check flag.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, bool CheckForSubAccounts)
        {
            SetContext();
            DataSet temp = GetAllClientsP(Filter, CheckForSubAccounts);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP(Filter, CheckForSubAccounts);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Restricts the listing relative to a parent client, with ExcludeParent passed through.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, SqlSearchList searchFields, Guid ParentClientID, bool ExcludeParent)
        {
            SetContext();
            DataSet temp = GetAllClientsP(filter, searchFields, ParentClientID, ExcludeParent);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP(filter, searchFields, ParentClientID, ExcludeParent);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }
        /// <summary>
        /// Direct forward to the inner object: no SetContext and no retry.
        /// </summary>
        public override void SaveSetupCharges(CommonLibrary.Quotation.SetupChargeList alList, Guid QuoteID)
        {
            m_oRemoteDataAccessSQL.SaveSetupCharges(alList, QuoteID);
        }
        /// <summary>
        /// Filter, search fields and the sub-account flag together.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
        {
            SetContext();
            DataSet temp = GetAllClientsP(Filter, searchFields, CheckForSubAccounts);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP(Filter, searchFields, CheckForSubAccounts);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Widest overload, adding the ship-address search flag.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
        {
            SetContext();
            DataSet temp = GetAllClientsP(Filter, searchFields, CheckForSubAccounts, SearchShipAddresses);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = GetAllClientsP(Filter, searchFields, CheckForSubAccounts, SearchShipAddresses);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Delegates to the single-argument overload, which holds the empty-ID check and retry.
        /// </summary>
        public override string GetClientName(Guid ClientID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            return GetClientName(ClientID);
        }

        /// <summary>
        /// Same empty-ID short circuit as GetQuoteNumber: Guid.Empty yields string.Empty without a
        /// backend call.
        /// </summary>
        public override string GetClientName(Guid ClientID)
        {
            SetContext();
            if (ClientID != Guid.Empty)
            {
                string temp = GetClientNameP(ClientID);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    temp = GetClientNameP(ClientID);
                    if (InvalidToken())
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                }
                return temp;
            }
            else
                return string.Empty;
        }

        /// <summary>
        /// Reads hierarchies as a byte array from m_oDataAccess and deserializes them into a new
        /// list; a null or zero-length array leaves the list empty instead of failing.
        /// </summary>
        public override ClientGroupingHierarchyList GetAllClientGroupingHierarchies()
        {
            SetContext();
            var list = new ClientGroupingHierarchyList();
            byte[] result = m_oDataAccess.GetAllClientGroupingHierarchies();
            // Guarding on null and length keeps LoadBinarySerialization from ever being called
            // with no data.
            if (result != null && result.Length > 0)
                list.LoadBinarySerialization(result);

            // Deserialization happens before the token check, so bytes from a rejected attempt are
            // loaded and then thrown away.
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // A fresh list is created for the retry so entries loaded from the rejected
                // attempt are not mixed into the retry's results.
                list = new ClientGroupingHierarchyList();
                result = m_oDataAccess.GetAllClientGroupingHierarchies();
                if (result != null && result.Length > 0)
                    list.LoadBinarySerialization(result);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return list;
        }

        /// <summary>
        /// Same byte-array flow as GetAllClientGroupingHierarchies, with all four selection
        /// arguments passed unchanged to both attempts.
        /// </summary>
        public override ClientGroupingForAdminList GetAllClientGroupings(bool forVendorExport, bool loadChildGroupIDs, bool loadClientIDs, int hierarchyID)
        {
            SetContext();
            // Starts empty so a null or zero-length response yields an empty list.
            var list = new ClientGroupingForAdminList();
            byte[] result = m_oDataAccess.GetAllClientGroupings(forVendorExport, loadChildGroupIDs, loadClientIDs, hierarchyID);
            if (result != null && result.Length > 0)
                list.LoadBinarySerialization(result);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // Replaced before the retry for the same reason as in
                // GetAllClientGroupingHierarchies.
                list = new ClientGroupingForAdminList();
                result = m_oDataAccess.GetAllClientGroupings(forVendorExport, loadChildGroupIDs, loadClientIDs, hierarchyID);
                if (result != null && result.Length > 0)
                    list.LoadBinarySerialization(result);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return list;
        }

        /// <summary>
        /// This overload and the two lookups after it go straight to the inner object with no
        /// context setup or retry.
        /// </summary>
        public override ClientGroupingForAdminList GetAllClientGroupings()
        {
            return m_oRemoteDataAccessSQL.GetAllClientGroupings();
        }

        public override ClientGroupingForAdminList GetClientGroupingsForExport(Guid[] groupIDs)
        {
            return m_oRemoteDataAccessSQL.GetClientGroupingsForExport(groupIDs);
        }

        public override ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs)
        {
            return m_oRemoteDataAccessSQL.GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs);
        }

        /// <summary>
        /// On rejection the import is issued a second time, and the count returned comes from that
        /// second call.
        /// </summary>
        public override int ImportClientDistributor(string backendName, int Version, bool isImportFromFTP)
        {
            SetContext();
            int temp = m_oDataAccess.ImportClientDistributor(backendName, Version, isImportFromFTP);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = m_oDataAccess.ImportClientDistributor(backendName, Version, isImportFromFTP);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Reads the stored version number for the named backend, with the standard single retry.
        /// </summary>
        public override int GetClientDistributorVersion(string backendName)
        {
            SetContext();
            int temp = m_oDataAccess.GetClientDistributorVersion(backendName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = m_oDataAccess.GetClientDistributorVersion(backendName);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Returns a set of email strings, so duplicates are collapsed by the HashSet.
        /// </summary>
        public override HashSet<string> GetEmailFromPKVendorTable()
        {
            SetContext();
            HashSet<string> temp = m_oDataAccess.GetEmailFromPKVendorTable();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                temp = m_oDataAccess.GetEmailFromPKVendorTable();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return temp;
        }

        /// <summary>
        /// Results come back through the three ref parameters filled by the inner object;
        /// hierarchyID is nullable, so it can come back without a value.
        /// </summary>
        public override void GetBrandsToClientsAndGroupings(int brandID, ref ClientsList clients, ref ClientGroupingForAdminList groupings, ref int? hierarchyID)
        {
            m_oRemoteDataAccessSQL.GetBrandsToClientsAndGroupings(brandID, ref clients, ref groupings, ref hierarchyID);
        }

        /// <summary>
        /// Direct forward to the inner object, as are the brand-related members that follow.
        /// </summary>
        public override void SaveBrandsToClientsAndClientGroupings(int brandID, int hierarchyID, List<Guid> ClientIDs, List<Guid> ClientGroupingIDs)
        {
            m_oRemoteDataAccessSQL.SaveBrandsToClientsAndClientGroupings(brandID, hierarchyID, ClientIDs, ClientGroupingIDs);
        }

        public override bool IsClientGroupingUsedForBrandFiltering(Guid clientGroupingID)
        {
            return m_oRemoteDataAccessSQL.IsClientGroupingUsedForBrandFiltering(clientGroupingID);
        }

        public override ClientsList GetClientsNotInSyncWithUsers(int brandID)
        {
            return m_oRemoteDataAccessSQL.GetClientsNotInSyncWithUsers(brandID);
        }

        public override void GenerateClientsToBrandRecords(List<Guid> clientList)
        {
            m_oRemoteDataAccessSQL.GenerateClientsToBrandRecords(clientList);
        }

        /// <summary>
        /// Returns brand IDs paired with Windows Forms CheckState values.
        /// </summary>
        public override List<KeyValuePair<int, System.Windows.Forms.CheckState>> GetBrandsAllowedForClientGrouping(Guid clientGroupingID)
        {
            return m_oRemoteDataAccessSQL.GetBrandsAllowedForClientGrouping(clientGroupingID);
        }

        /// <summary>
        /// The records are serialized once before the first attempt, and the same byte array is
        /// reused on the retry, so the list is not serialized twice.
        /// </summary>
        public override int[] ImportClientGroupingHierarchies(ClientGroupingHierarchyList recordsToImport, int distributorID, bool searchOnly)
        {
            SetContext();
            var temp = recordsToImport.GetBinarySerialization();
            var result = m_oDataAccess.ImportClientGroupingHierarchies(temp, distributorID, searchOnly);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = m_oDataAccess.ImportClientGroupingHierarchies(temp, distributorID, searchOnly);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// Same serialize-once flow for clients, returning the GUIDs produced by the backend.
        /// </summary>
        public override Guid[] ImportClients(ClientsList recordsToImport, int distributorID, bool searchOnly)
        {
            SetContext();
            var temp = recordsToImport.GetBinarySerialization();
            var result = m_oDataAccess.ImportClients(temp, distributorID, searchOnly);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = m_oDataAccess.ImportClients(temp, distributorID, searchOnly);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// Both payloads are serialized up front, and the same two byte arrays are sent again if
        /// the first attempt is rejected.
        /// </summary>
        public override Guid[] ImportClientGroupings(ClientGroupingForAdminList recordsToImport, int distributorID, bool updateTimestamps, ClientGroupingChangeUserDetails oClientGroupingChangeUserDetails)
        {
            SetContext();
            var temp = recordsToImport.GetBinarySerialization();
            var oClientGroupingChangeUserDetailsBinary = oClientGroupingChangeUserDetails.GetBinarySerialization();
            var result = m_oDataAccess.ImportClientGroupings(temp, distributorID, updateTimestamps, oClientGroupingChangeUserDetailsBinary);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = m_oDataAccess.ImportClientGroupings(temp, distributorID, updateTimestamps, oClientGroupingChangeUserDetailsBinary);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// Bulk update for a set of client IDs; a rejected first attempt causes the whole update to
        /// be sent again.
        /// </summary>
        public override void UpdateUserLastUpdatedForClients(Guid[] clientIDs)
        {
            SetContext();
            m_oDataAccess.UpdateUserLastUpdatedForClients(clientIDs);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.UpdateUserLastUpdatedForClients(clientIDs);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Single-grouping counterpart of UpdateUserLastUpdatedForClients.
        /// </summary>
        public override void UpdateUserLastUpdatedForClientGrouping(Guid clientGroupingID)
        {
            SetContext();
            m_oDataAccess.UpdateUserLastUpdatedForClientGrouping(clientGroupingID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.UpdateUserLastUpdatedForClientGrouping(clientGroupingID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns a map from custom group ID to a string value, taken from the last accepted
        /// attempt.
        /// </summary>
        public override Dictionary<Guid, string> GetCustomClientGroups()
        {
            SetContext();
            Dictionary<Guid, string> groupIDs = m_oDataAccess.GetCustomClientGroups();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                groupIDs = m_oDataAccess.GetCustomClientGroups();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return groupIDs;
        }

        /// <summary>
        /// Returns, for each grouping ID, a list of related grouping IDs.
        /// </summary>
        public override Dictionary<Guid, List<Guid>> GetClientGroupingsToClientGroupings()
        {
            SetContext();
            Dictionary<Guid, List<Guid>> result = m_oDataAccess.GetClientGroupingsToClientGroupings();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = m_oDataAccess.GetClientGroupingsToClientGroupings();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// Same shape as GetClientGroupingsToClientGroupings, keyed for clients.
        /// </summary>
        public override Dictionary<Guid, List<Guid>> GetClientsToClientGroupings()
        {
            SetContext();
            Dictionary<Guid, List<Guid>> result = m_oDataAccess.GetClientsToClientGroupings();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = m_oDataAccess.GetClientsToClientGroupings();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        /// <summary>
        /// Adds the child groupings under parentID; on rejection the same list is sent again after
        /// reinitializing.
        /// </summary>
        public override void AddClientGroupingToCustomGroup(List<Guid> childIDs, Guid parentID)
        {
            SetContext();
            m_oDataAccess.AddClientGroupingToCustomGroup(childIDs, parentID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.AddClientGroupingToCustomGroup(childIDs, parentID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Adds the listed clients to groupID, resending once on a rejected token.
        /// </summary>
        public override void AddClientToCustomGroup(List<Guid> clientIDs, Guid groupID)
        {
            SetContext();
            m_oDataAccess.AddClientToCustomGroup(clientIDs, groupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.AddClientToCustomGroup(clientIDs, groupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Direct forward to the inner object without context setup or retry.
        /// </summary>
        public override bool DoesClientGroupingNameExist(string ClientName, string GroupType, Guid EditedGroupID)
        {
            return m_oRemoteDataAccessSQL.DoesClientGroupingNameExist(ClientName, GroupType, EditedGroupID);
        }

        /// <summary>
        /// Creates a custom group from seven values, and the returned flag is the one from the
        /// final accepted attempt.
        /// </summary>
        public override bool AddCustomGroupToClientGroupings(Guid groupID, string groupBackendName, string groupType, bool excludeFromVendorExport, int groupHierarchyID, string integrationID, string integrationID2)
        {
            SetContext();
            var result = m_oDataAccess.AddCustomGroupToClientGroupings(groupID, groupBackendName, groupType, excludeFromVendorExport, groupHierarchyID, integrationID, integrationID2);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = m_oDataAccess.AddCustomGroupToClientGroupings(groupID, groupBackendName, groupType, excludeFromVendorExport, groupHierarchyID, integrationID, integrationID2);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return result;
        }

        #endregion
    }
}
