/*
 * Copies reference and user data from a remote service into a local database during login
 * synchronization, with roughly one public method per data category. Most Sync methods test one
 * bit of a LoginSynchronizationCategories value, fetch a collection through the IRemoteDataAccess
 * field, write it through the local data access (usually on the shared DbConnection given to the
 * constructor), and return true on success, leaving failure text in the ref errorMessage. The sync
 * user supplies credentials, IDs and security XML. UpdateLocalUser refreshes that XML, SyncGroups
 * merges it into skipClientSync, and GetLoginSynchronizationCategories sends that value to the
 * server to obtain the flags the other methods consume. SyncClients produces the client list and
 * last-sync dates that the client-scoped methods and the UpdateLastClientSync overloads take, and
 * progress lines go to an optional log.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.SqlTypes;
using System.Configuration;
using System.Text;
using System.Data.Common;

using WeltaRia.WebCommon;
using WeltaRia.DaltaRix;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.Log;

using ZALDETIA.RemoteDataAccess;
using ZALDETIA.LocalDataAccess;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;

using APIC = WeltaRia.WebCommon.ReturnCodes;

namespace ZALDETIA.ApplicationObject
{
    #region CLASS
    /// <summary>
    /// Holds only the six collaborators handed to the constructor. The fields are assigned nowhere
    /// else, so one instance serves a whole synchronization run for one user on one connection. The
    /// only shared object it changes is the user, whose SecurityXML UpdateLocalUser rewrites.
    /// </summary>
    public class LocalSynchronizationBusinessLogic
    {
        /// <summary>
        /// Source of every download in this class. Its calls return an APIC code and hand data back
        /// through ref or out parameters, and the code checks for Success before any local write.
        /// </summary>
        private IRemoteDataAccess m_oRemoteDataAccess = null;
        /// <summary>
        /// Local store that receives the downloaded data. Most writes also get m_oSyncConnection.
        /// SyncClientsToReportsAssociationSetting, SyncPricingProfiles, SyncDeferredConversions,
        /// SyncSalesTerritories, the product tree image syncs, SyncABTests, the TouchQuote sync and
        /// SyncUsersToTwoStepCompanies call it without that connection.
        /// </summary>
        private ZALDETIA.LocalDataAccess.clsDataAccess m_oLocalDataAccess = null;
        /// <summary>
        /// Read only by SyncClientTaxCodes, where its ClientTaxCodeLocation decides whether client
        /// tax codes are synced at all.
        /// </summary>
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig = null;
        /// <summary>
        /// Connection passed to most local writes, so they share one connection supplied by the
        /// caller; this class never opens or closes it.
        /// </summary>
        private DbConnection m_oSyncConnection = null;
        /// <summary>
        /// The user whose data is synced. UserID and Password go to several remote calls, GroupID
        /// and SecurityXML feed the group security merge, Manufacturer feeds the category request,
        /// ClientDefaultID feeds the TouchQuote calls, and UserName feeds the print header stamp
        /// lookup.
        /// </summary>
        private clsUser m_oSyncUser = null;
        /// <summary>
        /// May be null (the five-argument constructor passes null), in which case LogSyncMessage
        /// writes nothing.
        /// </summary>
        private LogUtility m_oLogUtility = null;

        /// <summary>
        /// Stores the references as given, without checks; a null remote or local data access only
        /// fails later, when a Sync method calls through it.
        /// </summary>
        public LocalSynchronizationBusinessLogic(clsUser syncUser,
                                                   IRemoteDataAccess remoteDataAccess, ZALDETIA.LocalDataAccess.clsDataAccess localDataAccess,
                                                   ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, DbConnection syncDbConnection, LogUtility logUtility)
        {
            // The user object is shared, not copied: UpdateLocalUser writes its SecurityXML, and
            // the caller sees that change through its own reference.
            m_oSyncUser = syncUser;
            m_oRemoteDataAccess = remoteDataAccess;
            m_oLocalDataAccess = localDataAccess;
            m_oAppConfig = appConfig;
            m_oSyncConnection = syncDbConnection;
            m_oLogUtility = logUtility;
        }

        /// <summary>
        /// Chains to the main constructor with a null log, so every progress line from
        /// LogSyncMessage is dropped for instances built this way.
        /// </summary>
        public LocalSynchronizationBusinessLogic(clsUser syncUser, IRemoteDataAccess remoteDataAccess, 
                                                  ZALDETIA.LocalDataAccess.clsDataAccess localDataAccess, 
                                                  ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, DbConnection syncDbConnection)
            : this(syncUser, remoteDataAccess, localDataAccess, appConfig, syncDbConnection, null)
        {
        }

        #region METHOD: SyncGroups
        /// <summary>
        /// Downloads the combined group list with the sync user's ID and password and saves it
        /// locally. Only after that save succeeds does it compute skipClientSync from merged
        /// security XML. On a failed download or save, skipClientSync keeps whatever value the
        /// caller passed in, so callers should set a default before the call.
        /// </summary>
        public bool SyncGroups(ref string errorMessage, ref bool skipClientSync)
        {
            // Logged before the remote call so the log shows which step was running if the
            // download hangs or throws.
            LogSyncMessage("Loading Groups to sync");
            bool bErrorCondition = false;
            // Created empty and filled by the remote call through ref; the local AddUserGroups
            // call below runs even when the server sends back zero groups.
            GroupList oGroupList = new GroupList();

            //get the combined group list
            if (m_oRemoteDataAccess.FillGroupsClass(ref oGroupList, m_oSyncUser.UserID, m_oSyncUser.Password) == APIC.Success)
            {
                // The null and count test only decides whether the Syncing line is written; the
                // save that follows runs in either case.
                if (oGroupList != null && oGroupList.Count > 0)
                {
                    LogSyncMessage("Syncing Groups");
                }

                //save the group list
                if (!m_oLocalDataAccess.AddUserGroups(oGroupList, m_oSyncUser.UserID, m_oSyncConnection))
                {
                    // A failed group save stops the security merge, so skipClientSync is not
                    // recomputed in this case.
                    bErrorCondition = true;
                    errorMessage = "Failed to add/update security groups in local database";
                }
                else
                {
                    //merge the local group security with the user security to determine whether client sync is skipped
                    string sLocalGroupSec = m_oLocalDataAccess.GetGroupSecurityXML(m_oSyncUser.GroupID, m_oSyncConnection);
                    // Local group security is the first input to the merger and the user's
                    // SecurityXML the second; the flag comes from the merged document, not from
                    // either source alone. The user's XML is the value UpdateLocalUser reloads
                    // from the local database, so a refresh before this call affects the result.
                    string sGSecMerged = (new ZALDETIA.CommonLibrary.XMLMerger(sLocalGroupSec, m_oSyncUser.SecurityXML)).MergeXML();
                    // skipClientSync becomes the result of checking the merged XML for the
                    // UseClientSearchForExternalUsers right. GetLoginSynchronizationCategories
                    // later sends its negation to the server, so a true value here turns into a
                    // false client-sync request.
                    skipClientSync = UserSecurityParser.ValidateSecurity(sGSecMerged, "UseClientSearchForExternalUsers");
                }
            }
            else
            {
                // Reached when the group download returns anything but Success; nothing is written
                // locally in that case.
                bErrorCondition = true;
                errorMessage = "Failed to get group security selection in local database";
            }

            // The error flag is inverted on return, so true means both the download and the save
            // worked.
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncPreferencesGlobalChanges

        /// <summary>
        /// Downloads preference and global-change records for each configurator, together with the
        /// piece numbers that need translating and the server's last-update stamps for each
        /// configurator. GetTranslatedPreferencesGlobalChanges turns those into translated text
        /// only for configurators the local copy is behind on, and AddPreferencesGlobalChanges
        /// stores records and translations in one call. The optional hash logging runs only after
        /// that save succeeds.
        /// </summary>
        public bool SyncPreferencesGlobalChanges(ref string errorMessage, bool enableConfiguratorPreferencesHashcodeLogging)
        {
            // Logged before the download, unconditionally, because this method has no category
            // gate.
            LogSyncMessage("Loading Preferences to sync");
            bool bErrorCondition = false;

            // Untyped list; the remote call fills it by reference and the logging loop below casts
            // each element to PreferencesGlobalChanges.
            ArrayList oPrefGlobalList = new ArrayList();
            // These four dictionaries start null and are assigned by the remote call's out
            // parameters; each is keyed by configurator ID.
            Dictionary<Guid, List<int>> piecesToTranslatePreferences = null;
            Dictionary<Guid, List<int>> piecesToTranslateGlobalChanges = null;
            Dictionary<Guid, DateTime> prefsLastUpdated = null;
            Dictionary<Guid, DateTime> globalChangesLastUpdated = null;

            //call the dataaccess for preferences and global changes xml
            if (m_oRemoteDataAccess.FillPreferencesGlobalChangesClass(ref oPrefGlobalList, m_oSyncUser.UserID,
                                                        m_oSyncUser.Password, out piecesToTranslatePreferences,
                                                        out piecesToTranslateGlobalChanges, out prefsLastUpdated, out
                                                        globalChangesLastUpdated) == APIC.Success)
            {
                // The count only controls the Syncing line; translation and save run even when the
                // list is empty.
                if (oPrefGlobalList != null && oPrefGlobalList.Count > 0)
                {
                    LogSyncMessage("Syncing Preferences");
                }
                
                // Both maps are created inside GetTranslatedPreferencesGlobalChanges; they stay
                // empty when no configurator needs translation.
                Dictionary<Guid, Dictionary<int, string>> configIDTranslatedPreferences = null;
                Dictionary<Guid, Dictionary<int, string>> configIDTranslatedGlobalChanges = null;

                // Translation runs before the save so both translated maps can go to the local
                // store in the same call. It makes one further remote call per piece needing
                // translation, and a piece whose call fails is left out without raising an error
                // here.
                GetTranslatedPreferencesGlobalChanges(piecesToTranslatePreferences, piecesToTranslateGlobalChanges,
                                        prefsLastUpdated, globalChangesLastUpdated, out configIDTranslatedPreferences, out configIDTranslatedGlobalChanges);
                // Records and translations are written together on the shared sync connection; a
                // false return is the only failure this step reports.
                if (!m_oLocalDataAccess.AddPreferencesGlobalChanges(oPrefGlobalList, m_oSyncConnection, configIDTranslatedPreferences,
                                                                                                configIDTranslatedGlobalChanges))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add/update global preferences changes in local database";
                }

                // Gated by the caller's flag and skipped after a failed save, so a hash line is
                // only written for records that were just stored.
                if (enableConfiguratorPreferencesHashcodeLogging && !bErrorCondition)
                {
                    #region log HashCode of ClosedPreferences

                    // Any exception while logging is caught and ignored, so a logging problem does
                    // not change the method's result.
                    try
                    {
                        // The foreach casts each ArrayList element to PreferencesGlobalChanges; an
                        // element of another type would throw InvalidCastException, which the
                        // empty catch absorbs.
                        foreach (PreferencesGlobalChanges oNVPItem in oPrefGlobalList)
                        {
                            // Only the item whose ConfiguratorID equals this fixed GUID is logged;
                            // every other configurator in the list is passed over.
                            if (oNVPItem.ConfiguratorID == new System.Guid("201891C3-47B7-4B32-926F-68FA57E4834F"))
                            {
                                // The log directory is the folder holding the assembly that
                                // defines this class, taken from the assembly's Location path.
                                string logDirPath = typeof(LocalSynchronizationBusinessLogic).Assembly.Location;
                                logDirPath = System.IO.Path.GetDirectoryName(logDirPath);
                                // A separate LogUtility is built for each matching item instead of
                                // using m_oLogUtility, so these lines go to CHashCode.log even
                                // when the sync log is null.
                                LogUtility oLU = new LogUtility(logDirPath, "CHashCode.log", false, 14);
                                // Writes only the GetHashCode values of the item's GlobalChanges
                                // and Preferences, not their content.
                                oLU.PostMessage("After sync from server: HashCode for Configurator Global Changes is " + oNVPItem.GlobalChanges.GetHashCode() + ", HashCode for Configurator Preferences is " + oNVPItem.Preferences.GetHashCode());
                            }
                        }
                    }
                    catch
                    {
                    }

                    #endregion
                }
            }
            else
            {
                // Reached when the combined download fails; no translation calls are made and
                // nothing is written locally.
                bErrorCondition = true;
                errorMessage = "Failed to get the preferences and global changes XML documents from the server";
            }
            return (!bErrorCondition);
        }

        #endregion

        #region METHOD: SyncClientsToReports
        /// <summary>
        /// Downloads the clients-to-reports data as one XML string and hands that string to the
        /// local store unchanged. No category bit gates it, so each call contacts the server.
        /// </summary>
        public bool SyncClientsToReports(ref string errorMessage)
        {
            // The string starts empty and is replaced by the remote call through ref; the error
            // flag starts false and is inverted on return.
            bool bErrorCondition = false; string sClientsToReports = string.Empty;
            LogSyncMessage("Loading ClientsToReports xml to sync");
            // Guid.Empty is passed here and to the local save below; the method has no client
            // parameter of its own.
            if (m_oRemoteDataAccess.DoGetClientsToReports(ref sClientsToReports, Guid.Empty) == APIC.Success)
            {
                // An empty or null string only suppresses the Syncing line; the local save still
                // receives it.
                if (!String.IsNullOrEmpty(sClientsToReports))
                {
                    LogSyncMessage("Syncing ClientsToReports xml");
                }
                // Written on the shared sync connection; a false return is reported with a
                // local-database message.
                if (!m_oLocalDataAccess.AddClientToReports(sClientsToReports, Guid.Empty, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add client to reports in the local database";
                }

            }
            else
            {
                // Download failure leaves the local data untouched because the save sits inside
                // the success branch.
                bErrorCondition = true;
                errorMessage = "Failed to download the reports to clients collection from the server";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncClientsToReportsAssociation
        /// <summary>
        /// Ungated. Fetches report association settings through an out parameter and writes them
        /// with UpdateReportAssociationSetting, which takes no connection argument, unlike most
        /// local writes in this class.
        /// </summary>
        public bool SyncClientsToReportsAssociationSetting(ref string errorMessage)
        {
            LogSyncMessage("Loading ClientsToReportsAssociation to sync");
            bool bErrorCondition = false;
            // The out call below assigns a new value to this variable, so this initial object is
            // never what gets saved.
            ReportAssociations reportAssociationCollection = new ReportAssociations();

            if (m_oRemoteDataAccess.DoGetClientsToReportsAssociationSetting(out reportAssociationCollection) == APIC.Success)
            {
                // The count only decides the Syncing line; the local update runs with whatever
                // collection the server returned.
                if (reportAssociationCollection != null && reportAssociationCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ClientsToReportsAssociation");
                }
                // A false return from the local update makes the method return false with the
                // local-database message.
                if (!m_oLocalDataAccess.UpdateReportAssociationSetting(reportAssociationCollection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to update the reporting association setting in the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to download the reporting association setting from the server";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: GetLoginSynchronizationCategories
        /// <summary>
        /// Asks the server which categories to sync and returns them through the ref parameter;
        /// those flags gate most of the Sync methods in this class. No local write happens here,
        /// and on failure the ref value is whatever the out parameter was set to by the remote
        /// call.
        /// </summary>
        public bool GetLoginSynchronizationCategories(ref string errorMessage, bool skipClientSync, bool isOnlyClientSync, PKVendor vendor, ref LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // The first argument is the negation of the user's Manufacturer flag and the second
            // the negation of skipClientSync, so a true skipClientSync from SyncGroups is sent as
            // false. isOnlyClientSync and vendor are passed through as given.
            bool bErrorCondition = false;

            //Determine local login synchronization categories to synchronize
            if (m_oRemoteDataAccess.GetLoginSynchronizationCategories(!m_oSyncUser.Manufacturer, !skipClientSync, isOnlyClientSync, vendor, out loginSynchronizationCategories) != APIC.Success)
            {
                bErrorCondition = true;
                errorMessage = "Failed to download login synchronization categories from the server";
            }

            // True only when the remote call returned Success.
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncAccessoryManagementList
        /// <summary>
        /// Refreshes the managed-accessory list when the AccessoryManagement bit is set and writes
        /// it on the sync connection. A failed fetch or save leaves a message and returns false.
        /// </summary>
        public bool SyncAccessoryManagementList(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;
            // The Sync methods below share a pattern. When the category bit is off, the code acts
            // as if the server returned Success with the initial collection, and the local save still
            // runs with it.
            List<AccessoryManagementInformation> oAccessoryManagementCollection = new List<AccessoryManagementInformation>();

            // With AccessoryManagement off, the empty list made above is passed on, so the local store
            // still gets called with zero rows.
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.AccessoryManagement) == LoginSynchronizationCategories.AccessoryManagement)
            {
                //download the list of accessories
                LogSyncMessage("Loading AccessoryManagementList to sync");
                // FillAccessoryManagement fills the list through ref; only this call can produce a
                // non-Success code in this method.
                enmReturnCode = m_oRemoteDataAccess.FillAccessoryManagement(ref oAccessoryManagementCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            // Taken both after a real download and after the forced Success of the off case.
            if (enmReturnCode == APIC.Success)
            {
                //Add the list of accessories to the local database
                if (oAccessoryManagementCollection != null && oAccessoryManagementCollection.Count > 0)
                {
                    LogSyncMessage("Syncing AccessoryManagementList");
                }
                // The local write gets the list even when it is empty, so what the store does with
                // zero rows decides what happens to existing accessory records.
                if (!m_oLocalDataAccess.AddAccessoryManagementList(oAccessoryManagementCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add all of the accessory management records to the local database";
                }
            }
            else
            {
                // Reached only when the bit was set and the download failed; the local store is
                // not called.
                bErrorCondition = true;
                errorMessage = "Failed to get a list of managed accessories from the remote database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncDiscountCodes
        /// <summary>
        /// Follows the accessory flow for discount codes under the DiscountCodes bit:
        /// FillDiscountCodes fills the list by reference and AddDiscountCodes writes it on the sync
        /// connection. With the bit off, the empty DiscountCodeList built here is written.
        /// </summary>
        public bool SyncDiscountCodes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Created before the gate so the off branch has an empty list to pass to the local
            // write.
            DiscountCodeList discountCodeCollection = new DiscountCodeList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.DiscountCodes) == LoginSynchronizationCategories.DiscountCodes)
            {
                LogSyncMessage("Loading DiscountCodes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillDiscountCodes(ref discountCodeCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            // Taken both for a real download and for the forced Success of the off case.
            if (enmReturnCode == APIC.Success)
            {
                if (discountCodeCollection != null && discountCodeCollection.Count > 0)
                {
                    LogSyncMessage("Syncing DiscountCodes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddDiscountCodes(discountCodeCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add discount codes to the local database";
                }
            }
            else
            {
                // Only a failed FillDiscountCodes leads here; the local store is not touched.
                bErrorCondition = true;
                errorMessage = "Failed to get the collection of discount codes from the remote database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncCustomerPriceItems
        /// <summary>
        /// Syncs customer price items under the CustomerPriceItems bit: FillCustomerPriceItems
        /// fills the list through ref, and AddCustomerPriceItems writes it on the sync connection,
        /// with an empty list when the bit is off.
        /// </summary>
        public bool SyncCustomerPriceItems(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Pre-built so the off branch writes an empty list rather than null.
            CustomerPriceItemList customerPricesCollection = new CustomerPriceItemList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.CustomerPriceItems) == LoginSynchronizationCategories.CustomerPriceItems)
            {
                LogSyncMessage("Loading CustomerPriceItems to sync");
                enmReturnCode = m_oRemoteDataAccess.FillCustomerPriceItems(ref customerPricesCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (customerPricesCollection != null && customerPricesCollection.Count > 0)
                {
                    LogSyncMessage("Syncing CustomerPriceItems");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddCustomerPriceItems(customerPricesCollection, m_oSyncConnection))
                {
                    // A local write failure still returns false even though the download worked.
                    bErrorCondition = true;
                    errorMessage = "Failed to add customer price items to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get the customer price items from the remote database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncLicensedApplications
        /// <summary>
        /// Uses the Licenses bit; GetLicensedApplications fills a NameGUIDList and
        /// SaveLicensedApplications writes it. Both failure branches set the same message text, so
        /// the text alone does not tell whether the download or the save failed.
        /// </summary>
        public bool SyncLicensedApplications(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // The initial empty list is what gets saved when the Licenses bit is off.
            NameGUIDList licensedApps = new NameGUIDList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.Licenses) == LoginSynchronizationCategories.Licenses)
            {
                LogSyncMessage("Loading LicensedApplications to sync");
                enmReturnCode = m_oRemoteDataAccess.GetLicensedApplications(ref licensedApps);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (licensedApps != null && licensedApps.Count > 0)
                {
                    LogSyncMessage("Syncing LicensedApplications");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveLicensedApplications(licensedApps, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add licensed applications to the local database";
                }
            }
            
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add licensed applications to the local database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncMyFavorites
        /// <summary>
        /// Two-way sync for the user's favorites. When the local store has any, they are sent to
        /// the server, the server's answer is applied locally, and each local favorite without a
        /// file record gets one from the server. When the local store has none, every server
        /// favorite is saved locally. Progress goes to oLogUtility if given, otherwise to the class
        /// log, and any exception becomes the error message.
        /// </summary>
        public bool SyncMyFavorites(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, LogUtility oLogUtility = null)
        {
            bool bErrorCondition = false;

            // With MyFavorites off, nothing runs and the method returns true.
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.MyFavorites) == LoginSynchronizationCategories.MyFavorites)
            {
                // The whole exchange is inside one try, so an exception in any remote or local
                // call stops the remaining work and is turned into the error message.
                try
                {
                    // The message text is built once and sent to whichever log applies; this
                    // choice is repeated for each progress line below.
                    string sMessage = "Loading Favorites to sync";
                    if (oLogUtility != null)
                        LogSyncThreadMessage(oLogUtility, sMessage);
                    else
                        LogSyncMessage(sMessage);

                    //get local additions and changes
                    Favorites oLocalFavs = m_oLocalDataAccess.GetAllUserFavorites(m_oSyncUser.UserID, false, false);

                    // The local count chooses the branch: any local favorite means push then
                    // reconcile; none means a full pull from the server.
                    if (oLocalFavs.Count > 0)
                    {
                        sMessage = "Syncing Favorites records";
                        if (oLogUtility != null)
                            LogSyncThreadMessage(oLogUtility, sMessage);
                        else
                            LogSyncMessage(sMessage);

                        // Receives the server's response: favorites each tagged with the action
                        // the local store should apply.
                        Favorites oSyncFavs = new Favorites();

                        //sync any local changes to the server
                        if (m_oRemoteDataAccess.GetUserSyncFavorites(oLocalFavs, m_oSyncUser.UserID, oSyncFavs) == APIC.Success && oSyncFavs.Count > 0)
                        {
                            //sync any server changes to local system
                            foreach (Favorite fav in oSyncFavs)
                            {
                                // Modified and New are both saved with SaveFavorite, Delete
                                // removes by favorite and user ID, and any other action value is
                                // ignored.
                                if (fav.UserAction == FavoriteActions.Modified || fav.UserAction == FavoriteActions.New)
                                    m_oLocalDataAccess.SaveFavorite(fav);
                                else if (fav.UserAction == FavoriteActions.Delete)
                                    m_oLocalDataAccess.DeleteFavorite(fav.FavoriteID, fav.UserID);
                            }
                        }

                        //61966 need to verify that the FavoriteFile record exists for favorite.  data could exist in indexer, but if user only downloaded meta, no file record is created
                        foreach (Favorite fav in oLocalFavs)
                        {
                            // Runs for every local favorite whether or not the push succeeded. A
                            // failed server lookup leaves that favorite without a file record and
                            // raises no error.
                            if (!m_oLocalDataAccess.IsFavoriteFilesExist(fav.FavoriteID))
                            {
                                // A fresh object per lookup, filled by the remote call; the true
                                // argument is passed as it stands.
                                Favorite serverFav = new Favorite();

                                if (m_oRemoteDataAccess.GetUserFavorite(fav.FavoriteID, serverFav, true) == APIC.Success)
                                {
                                    // Marking the fetched favorite New before SaveFavoriteFile
                                    // overwrites whatever action the server copy carried.
                                    serverFav.UserAction = FavoriteActions.New;
                                    m_oLocalDataAccess.SaveFavoriteFile(serverFav);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Used only when the local store has no favorites: a full pull with no
                        // push and no file-record check.
                        Favorites oServerFavorites = new Favorites();

                        // A failed call or an empty result both leave the local store unchanged
                        // and still return true.
                        if (m_oRemoteDataAccess.GetAllUserFavorites(m_oSyncUser.UserID, oServerFavorites, true) == APIC.Success && oServerFavorites.Count > 0)
                        {
                            sMessage = "Syncing Favorites records";
                            if (oLogUtility != null)
                                LogSyncThreadMessage(oLogUtility, sMessage);
                            else
                                LogSyncMessage(sMessage);

                            foreach (Favorite fav in oServerFavorites)
                            {
                                // Each server favorite is saved with the UserAction it arrived
                                // with; deletions are not looked for in this branch.
                                m_oLocalDataAccess.SaveFavorite(fav);
                            }
                        }
                    }
                }
                    catch(Exception oEX)
                {
                    // The message uses the exception's ToString, so it includes the type and stack
                    // trace; favorites after the one that threw are not processed.
                    bErrorCondition = true;
                    errorMessage = string.Format("Error syncing Favorites : {0}"
                        , oEX.ToString());
                }
            }

            // Also true when the MyFavorites bit is off and nothing ran.
            return !bErrorCondition;
        }
        #endregion

        #region METHOD: SyncShippingBranch
        /// <summary>
        /// Starts the list as null and lets FillShippingBranchesClass supply it through ref; the
        /// off branch builds an empty ShippingBranchList so the local write still gets a list.
        /// </summary>
        public bool SyncShippingBranch(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ShippingBranchList branchCollection = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ShippingBranch) == LoginSynchronizationCategories.ShippingBranch)
            {
                LogSyncMessage("Loading ShippingBranch to sync");
                enmReturnCode = m_oRemoteDataAccess.FillShippingBranchesClass(ref branchCollection);
            }
            else
            {
                // The empty list is created only in the off branch, so AddShippingBranches never
                // receives the initial null from this path.
                branchCollection = new ShippingBranchList();
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                // The null check matters here because the remote call decides whether a list
                // exists at all.
                if (branchCollection != null && branchCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ShippingBranch");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddShippingBranches(branchCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add shipping branches to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get collection of shipping branches from the remote database";

            }
            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncTrainingData
        /// <summary>
        /// Syncs training areas under the TrainingData bit: GetTrainingData fills the list through
        /// ref and AddTrainingData writes it on the sync connection.
        /// </summary>
        public bool SyncTrainingData(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Pre-built so the off case writes an empty TrainingAreaList.
            TrainingAreaList trainingDataCollection = new TrainingAreaList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TrainingData) == LoginSynchronizationCategories.TrainingData)
            {
                LogSyncMessage("Loading TrainingData to sync");
                enmReturnCode = m_oRemoteDataAccess.GetTrainingData(ref trainingDataCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (trainingDataCollection != null && trainingDataCollection.Count > 0)
                {
                    LogSyncMessage("Syncing TrainingData");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddTrainingData(trainingDataCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add training data to the local database";
                }
            }
            else
            {
                // Only a failed download reaches here; the local store is not called.
                bErrorCondition = true;
                errorMessage = "Failed to get the training data from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncProductTypes
        /// <summary>
        /// Unlike most siblings, fetches product types as a serialized string via
        /// GetDataForLocalSync with a LocalSyncOptions for ProductTypes, and rebuilds the list with
        /// LoadSerialization. On a failed fetch the message is set inside the gated block and the
        /// final else only sets the flag.
        /// </summary>
        public bool SyncProductTypes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Stays null when the fetch fails; that case never reaches the local write because the
            // code is not Success.
            ProductTypeList productTypeCollection = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ProductTypes) == LoginSynchronizationCategories.ProductTypes)
            {
                LogSyncMessage("Loading ProductTypes to sync");
                string sDataForLocalSync;
                // The request is itself a serialization of a LocalSyncOptions for ProductTypes;
                // the response string is parsed only on Success.
                enmReturnCode = m_oRemoteDataAccess.GetDataForLocalSync(new LocalSyncOptions(LocalSyncType.ProductTypes).GetSerialization(), out sDataForLocalSync);
                if (enmReturnCode == APIC.Success)
                {
                    productTypeCollection = new ProductTypeList();
                    // Any parsing exception from LoadSerialization is not caught here and leaves
                    // the method.
                    productTypeCollection.LoadSerialization(sDataForLocalSync);
                }
                else
                {
                    // The failure text is set at this point because the later else branch sets
                    // only the flag.
                    errorMessage = "Failed to retrieve product types from the server.";
                }
            }
            else
            {
                // Off case: Success with an empty list, so AddProductTypes still runs.
                enmReturnCode = APIC.Success;
                productTypeCollection = new ProductTypeList();
            }

            if (enmReturnCode == APIC.Success)
            {
                // The Syncing line is skipped when the first item is named Not Specified, whatever
                // follows it; the save runs regardless.
                if (productTypeCollection != null && productTypeCollection.Count > 0 && !productTypeCollection[0].Name.Equals("Not Specified"))
                {
                    LogSyncMessage("Syncing ProductTypes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddProductTypes(productTypeCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add product types to the local database";
                }
            }
            else
            {
                // No message is set here; it was set when the fetch failed above.
                bErrorCondition = true;
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncHeldItems
        /// <summary>
        /// Fetches held item types the same serialized way as product types, under the
        /// HeldItemTypes bit, and writes them with SaveHeldItemTypes. Unlike SyncProductTypes, the
        /// failure message is set in the final else.
        /// </summary>
        public bool SyncHeldItems(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Null until a successful fetch or the off branch assigns it; on a failed fetch it
            // stays null but is not used.
            HeldItemTypeList heldItemCollection = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.HeldItemTypes) == LoginSynchronizationCategories.HeldItemTypes)
            {
                LogSyncMessage("Loading HeldItems to sync");
                string sDataForLocalSync;
                // The request is a serialized LocalSyncOptions for HeldItems; only on Success is
                // the string parsed.
                enmReturnCode = m_oRemoteDataAccess.GetDataForLocalSync(new LocalSyncOptions(LocalSyncType.HeldItems).GetSerialization(), out sDataForLocalSync);
                if (enmReturnCode == APIC.Success)
                {
                    heldItemCollection = new HeldItemTypeList();
                    // LoadSerialization rebuilds the list from the string; an exception from it is
                    // not caught here.
                    heldItemCollection.LoadSerialization(sDataForLocalSync);
                }
            }
            else
            {
                enmReturnCode = APIC.Success;
                heldItemCollection = new HeldItemTypeList();
            }

            if (enmReturnCode == APIC.Success)
            {
                if (heldItemCollection != null && heldItemCollection.Count > 0)
                {
                    LogSyncMessage("Syncing HeldItems");
                }
                // Written on the shared sync connection, with an empty list when the bit is off.
                if (!m_oLocalDataAccess.SaveHeldItemTypes(heldItemCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add held item types to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to retrieve held item types from the server.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncWarranties
        /// <summary>
        /// add method to execute warranties
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncWarranties(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Syncs warranties under the Warranties bit: GetAllWarranties fills the list through
            // ref and AddWarranties writes it on the sync connection.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Created before the gate so the off case writes an empty WarrantyList.
            WarrantyList warrantyCollection = new WarrantyList();
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.Warranties) == LoginSynchronizationCategories.Warranties)
            {
                LogSyncMessage("Loading Warranties to sync");
                enmReturnCode = m_oRemoteDataAccess.GetAllWarranties(ref warrantyCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (warrantyCollection != null && warrantyCollection.Count > 0)
                {
                    LogSyncMessage("Syncing Warranties");
                }
                // A false return is reported with the save-failure message; the download had
                // already succeeded.
                if (!m_oLocalDataAccess.AddWarranties(warrantyCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to save warranties to local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get warranties from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncWarrantyLengths
        /// <summary>
        /// add method to execute warranty lengths
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncWarrantyLengths(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Reads the Warranties bit, the same one SyncWarranties reads, so warranty lengths
            // follow the warranty setting; its messages reuse the warranty wording, so a failure
            // here reads like a warranty failure.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Created before the gate so the off case writes an empty WarrantyLengthList.
            WarrantyLengthList warrantyLengthCollection = new WarrantyLengthList();
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.Warranties) == LoginSynchronizationCategories.Warranties)
            {
                LogSyncMessage("Loading WarrantyLengths to sync");
                enmReturnCode = m_oRemoteDataAccess.GetAllWarrantyLengths(ref warrantyLengthCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (warrantyLengthCollection != null && warrantyLengthCollection.Count > 0)
                {
                    LogSyncMessage("Syncing WarrantyLengths");
                }
                // AddWarrantyLengths receives the list on the shared sync connection.
                if (!m_oLocalDataAccess.AddWarrantyLengths(warrantyLengthCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to save warranties to local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get warranties from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncProjectQuestionsConfig
        /// <summary>
        /// add method to execute pq config
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncProjectQuestionsConfig(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Syncs project question configuration under the ProjectsQandAConfig bit:
            // LoadProjectQuestionsConfig fills the list through ref and AddProjectQuestionsConfig
            // writes it.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Fully qualified because the list type lives in the Quotation namespace, which has no
            // using directive.
            ZALDETIA.CommonLibrary.Quotation.ProjectConfigQuestionList projectConfigQuestionCollection = new ZALDETIA.CommonLibrary.Quotation.ProjectConfigQuestionList();
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ProjectsQandAConfig) == LoginSynchronizationCategories.ProjectsQandAConfig)
            {
                LogSyncMessage("Loading ProjectQuestionsConfig to sync");
                enmReturnCode = m_oRemoteDataAccess.LoadProjectQuestionsConfig(ref projectConfigQuestionCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (projectConfigQuestionCollection != null && projectConfigQuestionCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ProjectQuestionsConfig");
                }
                // Written with an empty list when the bit is off.
                if (!m_oLocalDataAccess.AddProjectQuestionsConfig(projectConfigQuestionCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to save project questions config to local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get project questions config from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncExcludedDates
        /// <summary>
        /// add method to execute excluded dates
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncExcludedDates(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Fills excluded dates with FillExcludedDates and writes them with AddExcludedDates on
            // the sync connection.
            bool bErrorCondition = false;
            // Starts at Success, so with the category off the empty list falls through to the local
            // save without an else branch.
            APIC enmReturnCode = APIC.Success;

            ExcludedDatesList excludedDatesCollection = new ExcludedDatesList();
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ExcludedDates) == LoginSynchronizationCategories.ExcludedDates)
            {
                LogSyncMessage("Loading ExcludedDates to sync");

                // The only point where enmReturnCode can become non-Success in this method.
                enmReturnCode = m_oRemoteDataAccess.FillExcludedDates(ref excludedDatesCollection);
            }

            if (enmReturnCode == APIC.Success)
            {
                if (excludedDatesCollection != null && excludedDatesCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ExcludedDates");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddExcludedDates(excludedDatesCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add excluded dates to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get the collection of excluded dates from the remote database";
            }
            return (!bErrorCondition);
        }
        #endregion
         
        #region METHOD: SyncClientTaxCodes
        /// <summary>
        /// Works only when the configuration's ClientTaxCodeLocation is HostServer. In any other
        /// location the method returns true without contacting the server or the local store, so
        /// local client tax codes stay as they were.
        /// </summary>
        public bool SyncClientTaxCodes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            ClientTaxCodeList clientTaxCodeCollection = new ClientTaxCodeList();
            APIC enmReturnCode;

            // The location check comes before the category check, so the ClientsTaxCodes bit has
            // no effect when the location is not HostServer.
            if (m_oAppConfig.ClientTaxCodeLocation == ClientTaxCodeLocations.HostServer)
            {
                if ((loginSynchronizationCategories & LoginSynchronizationCategories.ClientsTaxCodes) == LoginSynchronizationCategories.ClientsTaxCodes)
                {
                    LogSyncMessage("Loading ClientTaxCodes to sync");
                    enmReturnCode = m_oRemoteDataAccess.FillClientTaxCodes(ref clientTaxCodeCollection);
                }
                else
                {
                    // Inside the HostServer branch the usual off behaviour applies: Success with
                    // the empty list.
                    enmReturnCode = APIC.Success;
                }

                if (enmReturnCode == APIC.Success)
                {
                    if (clientTaxCodeCollection != null && clientTaxCodeCollection.Count > 0)
                    {
                        LogSyncMessage("Syncing ClientTaxCodes");
                    }
                    // AddClientTaxCodes receives the list on the shared sync connection.
                    if (!m_oLocalDataAccess.AddClientTaxCodes(clientTaxCodeCollection, m_oSyncConnection))
                    {
                        bErrorCondition = true;
                        errorMessage = "Failed to add tax codes to the local database";
                    }
                }
                else
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to get the client level tax codes from the remote database";
                }
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncDealerVendors
        /// <summary>
        /// Syncs dealer vendors under the DealerVendors bit: FillDealerVendors fills the list
        /// through ref and AddDealerVendors writes it on the sync connection.
        /// </summary>
        public bool SyncDealerVendors(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder
            DealerVendorLoginSyncList oDVList = new DealerVendorLoginSyncList();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.DealerVendors) == LoginSynchronizationCategories.DealerVendors)
            {
                LogSyncMessage("Loading DealerVendors to sync");
                enmReturnCode = m_oRemoteDataAccess.FillDealerVendors(ref oDVList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (oDVList != null && oDVList.Count > 0)
                {
                    LogSyncMessage("Syncing DealerVendors");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddDealerVendors(oDVList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add dealer vendor records to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get list of dealer vendors from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncPKVendors
        /// <summary>
        /// get list of pkvendors from webservices
        /// </summary>
        public bool SyncPKVendors(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ref PKVendorList oPKVendors)
        {
            // The vendor list is the caller's ref argument, so the downloaded list also reaches
            // the caller. With the bit off, whatever list the caller passed in, null included, is
            // written by LocalCPDatabaseShared.AddPKVendors, a static helper rather than
            // m_oLocalDataAccess.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PKVendors) == LoginSynchronizationCategories.PKVendors)
            {
                LogSyncMessage("Loading PKVendors to sync");
                // FillPKVendors may replace the caller's list through ref; the caller sees the new
                // reference after the call.
                enmReturnCode = m_oRemoteDataAccess.FillPKVendors(ref oPKVendors);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (oPKVendors != null && oPKVendors.Count > 0)
                {
                    LogSyncMessage("Syncing PKVendors");
                }
                //put the list into the local database
                if (!LocalCPDatabaseShared.AddPKVendors(oPKVendors, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add PK vendor records to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get list of PK vendors from the server";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncWorkflowStatuses
        /// <summary>
        /// Syncs workflow statuses under the WorkflowStatuses bit: FillWorkflowStatuses fills the
        /// list through ref and AddWorkflowStatuses writes it. Both failure branches set the same
        /// text.
        /// </summary>
        public bool SyncWorkflowStatuses(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            WorkflowStatusList oWSList = new WorkflowStatusList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.WorkflowStatuses) == LoginSynchronizationCategories.WorkflowStatuses)
            {
                LogSyncMessage("Loading WorkflowStatuses to sync");
                enmReturnCode = m_oRemoteDataAccess.FillWorkflowStatuses(ref oWSList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (oWSList != null && oWSList.Count > 0)
                {
                    LogSyncMessage("Syncing WorkflowStatuses");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddWorkflowStatuses(oWSList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add workflow statuses records to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add workflow statuses records to the local database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncWorkflowGrps
        /// <summary>
        /// Uses the WorkflowGroup bit, distinct from the WorkflowGroups bit that SyncWorkflowGroups
        /// reads. The downloaded list is written twice, once as group rows and once for their
        /// group-status links; the second write runs even when the first fails, and if both fail
        /// the message names the statuses.
        /// </summary>
        public bool SyncWorkflowGrps(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            WorkflowGrpList oWGList = new WorkflowGrpList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.WorkflowGroup) == LoginSynchronizationCategories.WorkflowGroup)
            {
                LogSyncMessage("Loading WorkflowGrps to sync");
                // FillWorkflowGroups fills the list through ref; both local writes below use this
                // one list.
                enmReturnCode = m_oRemoteDataAccess.FillWorkflowGroups(ref oWGList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (oWGList != null && oWGList.Count > 0)
                {
                    LogSyncMessage("Syncing WorkflowGrps");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddWorkflowGroups(oWGList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add workflow groups records to the local database";

                }

                //add local workflowgroupstatuses
                if (!m_oLocalDataAccess.AddWorkflowGroupStatuses(oWGList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add workflow group statuses records to the local database";

                }
            }
            else
            {
                // The download-failure text speaks of adding to the local database, the same
                // wording as the local failure above.
                bErrorCondition = true;
                errorMessage = "Failed to add workflow groups records to the local database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncBrandEnvironmentInfoMarginSettings        
        /// <summary>
        /// Ungated. One GetMiscData call returns brands, an environment GUID and margin limits,
        /// each with its own success flag. The three local writes are attempted independently, a
        /// false flag skips its write via short-circuit, and the text of the last failure is kept.
        /// </summary>
        public bool SyncBrandEnvironmentInfoMarginSettings(ref string errorMessage)
        {
            LogSyncMessage("Loading BrandEnvironmentInfoMarginSettings to sync");
            bool bErrorCondition = false;

            //form container for return parameters
            RemoteDataAccessGetMiscDataParam miscDataContainer = new RemoteDataAccessGetMiscDataParam();

            //get the delta for missed updates to Brands, EnvironmentInfo and system margin settings
            if (m_oRemoteDataAccess.GetMiscData(out miscDataContainer) == APIC.Success)
            {
                // Only the brand count decides whether the Syncing line appears, even though three
                // kinds of data follow.
                if (miscDataContainer.Brands != null && miscDataContainer.Brands.Count > 0)
                {
                    LogSyncMessage("Syncing BrandEnvironmentInfoMarginSettings");
                }
                //sync brands
                if (!miscDataContainer.BrandsSuccess || !m_oLocalDataAccess.SaveBrands(miscDataContainer.Brands, m_oSyncConnection))
                {
                    // Reached either when the server flagged the brand part as failed, in which
                    // case SaveBrands was skipped by short-circuit, or when SaveBrands returned
                    // false.
                    bErrorCondition = true;
                    errorMessage = "Failed to add brands to the local database.";

                }

                //sync EnvironmentInfo
                if (!miscDataContainer.EnvironmentInfoSuccess || !m_oLocalDataAccess.UpdateEnvironmentInfo(miscDataContainer.ParadigmGuid, m_oSyncConnection))
                {
                    // UpdateEnvironmentInfo receives only ParadigmGuid from the container; it is
                    // skipped when EnvironmentInfoSuccess is false.
                    bErrorCondition = true;
                    errorMessage = "Failed to update the EnvironmentInfo";
                }

                //sync margin settings
                if (!miscDataContainer.MarginSettingsSuccess || !m_oLocalDataAccess.SaveSystemMarginSettings(miscDataContainer.MinPct, miscDataContainer.MaxPct, miscDataContainer.MinAmt, miscDataContainer.MaxAmt, m_oSyncConnection))
                {
                    // Skipped when MarginSettingsSuccess is false; the four values go to
                    // SaveSystemMarginSettings together in one call.
                    bErrorCondition = true;
                    errorMessage = "Failed to add system margin settings to the local database";
                }
            }
            else
            {
                // A failed GetMiscData skips all three local writes.
                bErrorCondition = true;
                errorMessage = "Failed to update miscellaneous data";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncDealerCustomerPaymentTerms
        /// <summary>
        /// Uses a success flag (bReturn) instead of an error flag. Payment terms and client-to-term
        /// links are fetched in sequence; the link fetch runs only if the term fetch succeeded, and
        /// the local write receives both lists together.
        /// </summary>
        public bool SyncDealerCustomerPaymentTerms(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bReturn = true;

            // Both lists stay null until the remote out parameters or the off branch assign them.
            DealerCustomerPaymentTermList dealerCustomerPaymentTermCollection = null;
            GuidIntList dealerCustomerPaymentTermRelationshipCollection = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.DealerCustomerPaymentTerms) == LoginSynchronizationCategories.DealerCustomerPaymentTerms)
            {
                LogSyncMessage("Loading DealerCustomerPaymentTerms to sync");
                //Local client level payment terms
                if (m_oRemoteDataAccess.FillDealerCustomerPaymentTerms(out dealerCustomerPaymentTermCollection) != APIC.Success)
                {
                    // The link fetch is skipped after this failure because of the else-if, so only
                    // this message is set.
                    errorMessage = "Failed to get dealer customer payment terms from the remote database";
                    bReturn = false;
                }
                //Local client payment term relationships
                else if (m_oRemoteDataAccess.FillDealerCustomerPaymentTermsList(out dealerCustomerPaymentTermRelationshipCollection) != APIC.Success)
                {
                    errorMessage = "Failed to get client/payment term relationship from the remote database";
                    bReturn = false;
                }
            }
            else
            {
                // Off case: two empty lists go to the local write.
                dealerCustomerPaymentTermCollection = new DealerCustomerPaymentTermList();
                dealerCustomerPaymentTermRelationshipCollection = new GuidIntList();
            }

            if (bReturn)
            {
                // The Syncing line appears if either list has entries.
                if ((dealerCustomerPaymentTermCollection != null && dealerCustomerPaymentTermCollection.Count > 0) || (dealerCustomerPaymentTermRelationshipCollection != null && dealerCustomerPaymentTermRelationshipCollection.Count > 0))
                {
                    LogSyncMessage("Syncing DealerCustomerPaymentTerms");
                }
                // One call writes terms and relationships on the shared sync connection.
                if (!m_oLocalDataAccess.AddDealerCustomerPaymentTerms(dealerCustomerPaymentTermCollection, dealerCustomerPaymentTermRelationshipCollection, m_oSyncConnection))
                {
                    errorMessage = "Failed to add dealer customer payment terms to the local database";
                    bReturn = false;
                }

            }

            return bReturn;
        }
        #endregion

        #region METHOD: SyncTaxCodeForBilling
        public bool SyncTaxCodeForBilling(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, DateTime lastClientSync)
        {
            // lastClientSync is passed only to the download; AddTaxCodeForBilling receives the
            // list alone.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            TaxCodeBillingList billCollection = new TaxCodeBillingList();

            // Tax codes for billing, groups, schedules and the billing list all depend on the
            // TaxCode2 bit and use lastClientSync to limit the download.
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TaxCode2) == LoginSynchronizationCategories.TaxCode2)
            {
                LogSyncMessage("Loading TaxCodeForBilling to sync");
                // FillTaxCodeForBilling fills the list through ref, limited by lastClientSync.
                enmReturnCode = m_oRemoteDataAccess.FillTaxCodeForBilling(ref billCollection, lastClientSync);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (billCollection != null && billCollection.Count > 0)
                {
                    LogSyncMessage("Syncing TaxCodeForBilling");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddTaxCodeForBilling(billCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add tax code for billing to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get tax code for billing from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncTaxCodeGroups
        public bool SyncTaxCodeGroups(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, DateTime lastClientSync)
        {
            // Same TaxCode2 gate and lastClientSync limit as SyncTaxCodeForBilling, for tax code
            // groups; AddTaxCodeGroups writes the result.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            TaxCodeGroupList taxCodeGroupCollection = new TaxCodeGroupList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TaxCode2) == LoginSynchronizationCategories.TaxCode2)
            {
                LogSyncMessage("Loading TaxCodeGroups to sync");
                // FillTaxCodeGroups fills the list through ref and takes the same lastClientSync
                // value.
                enmReturnCode = m_oRemoteDataAccess.FillTaxCodeGroups(ref taxCodeGroupCollection, lastClientSync);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (taxCodeGroupCollection != null && taxCodeGroupCollection.Count > 0)
                {
                    LogSyncMessage("Syncing TaxCodeGroups");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddTaxCodeGroups(taxCodeGroupCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add tax code groups to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get tax code groups from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncTaxCodeSchedules
        public bool SyncTaxCodeSchedules(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, DateTime lastClientSync)
        {
            // TaxCode2-gated sync of tax code schedules; FillTaxCodeSchedules downloads with
            // lastClientSync and AddTaxCodeSchedule writes the result.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            TaxCodeScheduleList taxCodeScheduleCollection = new TaxCodeScheduleList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TaxCode2) == LoginSynchronizationCategories.TaxCode2)
            {
                LogSyncMessage("Loading TaxCodeSchedules to sync");
                // lastClientSync is passed here only; the local write does not receive it.
                enmReturnCode = m_oRemoteDataAccess.FillTaxCodeSchedules(ref taxCodeScheduleCollection, lastClientSync);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (taxCodeScheduleCollection != null && taxCodeScheduleCollection.Count > 0)
                {
                    LogSyncMessage("Syncing TaxCodeSchedules");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddTaxCodeSchedule(taxCodeScheduleCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add tax code schedule to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get tax code schedules from the remote database";
            }
            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncShippingMethodsClass
        /// <summary>
        /// Starts with a null list that FillShippingMethodsClass supplies through ref; the off
        /// branch of the ShippingMethods bit creates an empty ShippingMethodList for the local
        /// write.
        /// </summary>
        public bool SyncShippingMethodsClass(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ShippingMethodList shippingMethodCollection = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ShippingMethods) == LoginSynchronizationCategories.ShippingMethods)
            {
                LogSyncMessage("Loading ShippingMethodsClass to sync");
                enmReturnCode = m_oRemoteDataAccess.FillShippingMethodsClass(ref shippingMethodCollection);
            }
            else
            {
                // The empty list exists only in the off branch, so AddShippingMethods never gets
                // the initial null from this path.
                shippingMethodCollection = new ShippingMethodList();
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (shippingMethodCollection != null && shippingMethodCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ShippingMethodsClass");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddShippingMethods(shippingMethodCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add shipping methods to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get shipping methods from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncShippingZonesClass
        /// <summary>
        /// Same shape as the shipping method sync, for shipping zones under the ShippingZone bit;
        /// FillShippingZonesClass supplies the list and AddShippingZones writes it.
        /// </summary>
        public bool SyncShippingZonesClass(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ShippingZoneList shippingZoneCollection = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ShippingZone) == LoginSynchronizationCategories.ShippingZone)
            {
                LogSyncMessage("Loading ShippingZonesClass to sync");
                enmReturnCode = m_oRemoteDataAccess.FillShippingZonesClass(ref shippingZoneCollection);
            }
            else
            {
                // Off case: an empty ShippingZoneList replaces the initial null before the local
                // write.
                shippingZoneCollection = new ShippingZoneList();
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (shippingZoneCollection != null && shippingZoneCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ShippingZonesClass");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddShippingZones(shippingZoneCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add shipping zones to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get shipping zones from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncCenterpointViews
        /// <summary>
        /// Syncs centerpoint views under the CenterPointViews bit. Unlike most siblings, the off
        /// branch leaves the collection null, so AddCenterpointViews receives null rather than an
        /// empty list.
        /// </summary>
        public bool SyncCenterpointViews(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            CenterpointViewDBList centerpointViewCollection = null;
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.CenterPointViews) == LoginSynchronizationCategories.CenterPointViews)
            {
                LogSyncMessage("Loading CenterpointViews to sync");
                // GetAllCenterpointViews supplies the list through ref; only this call can make
                // the code non-Success.
                enmReturnCode = m_oRemoteDataAccess.GetAllCenterpointViews(ref centerpointViewCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                // The null check guards the Count access, since the list can be null in the off
                // case.
                if (centerpointViewCollection != null && centerpointViewCollection.Count > 0)
                {
                    LogSyncMessage("Syncing CenterpointViews");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddCenterpointViews(centerpointViewCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add centerpoint views to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get centerpoint views from the remote database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncBusinessSegmentsClass
        /// <summary>
        /// Syncs business segments under the BusinessSegments bit; unlike most list fetches,
        /// FillBusinessSegmentsClass also takes the sync user's ID and password.
        /// </summary>
        public bool SyncBusinessSegmentsClass(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            BusinessSegmentList segmentCollection = new BusinessSegmentList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.BusinessSegments) == LoginSynchronizationCategories.BusinessSegments)
            {
                LogSyncMessage("Loading BusinessSegmentsClass to sync");
                // The credentials come from the shared user object set in the constructor.
                enmReturnCode = m_oRemoteDataAccess.FillBusinessSegmentsClass(ref segmentCollection, m_oSyncUser.UserID, m_oSyncUser.Password);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (segmentCollection != null && segmentCollection.Count > 0)
                {
                    LogSyncMessage("Syncing BusinessSegmentsClass");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddBusinessSegments(segmentCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add business segments to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get business segments from the remote database";
            }
            return (!bErrorCondition);

        }
        #endregion


        #region METHOD: SyncUserToBusinessSegmentsClass
        /// <summary>
        /// Reads the same BusinessSegments bit as SyncBusinessSegmentsClass and syncs the user's
        /// segment membership: FillUserToBusinessSegmentsClass fills an untyped list with the
        /// user's credentials, and AddUserToBusinessSegments writes it for the sync user's ID.
        /// </summary>
        public bool SyncUserToBusinessSegmentsClass(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ArrayList segmentCollection = new ArrayList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.BusinessSegments) == LoginSynchronizationCategories.BusinessSegments)
            {
                LogSyncMessage("Loading UserToBusinessSegmentsClass to sync");
                enmReturnCode = m_oRemoteDataAccess.FillUserToBusinessSegmentsClass(ref segmentCollection, m_oSyncUser.UserID, m_oSyncUser.Password);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (segmentCollection != null && segmentCollection.Count > 0)
                {
                    LogSyncMessage("Syncing UserToBusinessSegmentsClass");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddUserToBusinessSegments(m_oSyncUser.UserID, segmentCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add user business segments to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get user business segments from the remote database";
            }


            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncOrderTypes     
        /// <summary>
        /// retreive order types from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncOrderTypes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Syncs order types under the OrderTypes bit: FillOrderTypes fills the list through
            // ref and SaveOrderTypes writes it. Both failure branches share one message.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            OrderTypeList orderTypeCollection = new OrderTypeList();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.OrderTypes) == LoginSynchronizationCategories.OrderTypes)
            {
                LogSyncMessage("Loading OrderTypes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillOrderTypes(ref orderTypeCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (orderTypeCollection != null && orderTypeCollection.Count > 0)
                {
                    LogSyncMessage("Syncing OrderTypes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveOrderTypes(orderTypeCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add order types to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add order types to the local database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncPricingProfiles   
        /// <summary>
        /// retrieve PricingProfiles from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncPricingProfiles(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Syncs pricing profiles under the PricingProfile bit. GetAllPricingProfiles returns
            // the list through out for the sync user's ID, and SavePricingProfiles writes it keyed
            // by that ID without a connection argument.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            PricingProfiles oPricingProfilesList = new PricingProfiles();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PricingProfile) == LoginSynchronizationCategories.PricingProfile)
            {
                LogSyncMessage("Loading PricingProfiles to sync");
                enmReturnCode = m_oRemoteDataAccess.GetAllPricingProfiles(m_oSyncUser.UserID, out oPricingProfilesList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oPricingProfilesList != null && oPricingProfilesList.Count > 0)
                {
                    LogSyncMessage("Syncing PricingProfiles");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SavePricingProfiles(oPricingProfilesList, m_oSyncUser.UserID))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add pricing profiles to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add pricing profiles to the local database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncWorkflowGroups   
        /// <summary>
        /// retrieve list of workflow groups from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncWorkflowGroups(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Syncs workflow groups under the WorkflowGroups bit, which is separate from the
            // WorkflowGroup bit used by SyncWorkflowGrps; GetAllWorkflowGroups fills the list and
            // SaveWorkflowGroups writes it.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            WorkflowGroupList oWorkflowGroups = new WorkflowGroupList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.WorkflowGroups) == LoginSynchronizationCategories.WorkflowGroups)
            {
                LogSyncMessage("Loading WorkflowGroups to sync");
                enmReturnCode = m_oRemoteDataAccess.GetAllWorkflowGroups(ref oWorkflowGroups);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oWorkflowGroups != null && oWorkflowGroups.Count > 0)
                {
                    LogSyncMessage("Syncing WorkflowGroups");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveWorkflowGroups(oWorkflowGroups, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add workflow groups to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add workflow groups to the local database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncWorkflowUnavailableDates   
        /// <summary>
        /// retrieve list of workflow unavailable dates from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncWorkflowUnavailableDates(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // Syncs unavailable dates for one license under the WorkflowUnavailableDates bit;
            // licenseID goes to both the download and SaveWorkflowUnavailableDates, so the local
            // write is scoped to the same license.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            List<DateTime> oUnavailableDates = new List<DateTime>();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.WorkflowUnavailableDates) == LoginSynchronizationCategories.WorkflowUnavailableDates)
            {
                LogSyncMessage("Loading WorkflowUnavailableDates to sync");
                enmReturnCode = m_oRemoteDataAccess.GetWorkflowUnavailableDates(licenseID, ref oUnavailableDates);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oUnavailableDates != null && oUnavailableDates.Count > 0)
                {
                    LogSyncMessage("Syncing WorkflowUnavailableDates");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveWorkflowUnavailableDates(oUnavailableDates, licenseID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add workflow unavailable dates to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add workflow unavailable dates to the local database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncLicenses
        public bool SyncLicenses(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // GetLicenses fills a GuidIntList through ref and SaveLicenses writes it on the sync
            // connection.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Created before the gate so the off case saves an empty GuidIntList.
            GuidIntList workflowLicenses = new GuidIntList();

            // Licenses share their bit with the licensed applications, so they turn on and off together with
            // the licensed application list and the client-to-license links.
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.Licenses) == LoginSynchronizationCategories.Licenses)
            {
                LogSyncMessage("Loading Licenses to sync");
                enmReturnCode = m_oRemoteDataAccess.GetLicenses(ref workflowLicenses);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (workflowLicenses != null && workflowLicenses.Count > 0)
                {
                    LogSyncMessage("Syncing Licenses");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveLicenses(workflowLicenses, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add licenses to the local database";
                }
            }

            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add licenses to the local database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncClientsToLicenses
        public bool SyncClientsToLicenses(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Third method on the Licenses bit: downloads the client-to-license links for the sync
            // user's ID and writes them with SaveClientsToLicenses.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            GuidIntList clientLicenses = new GuidIntList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.Licenses) == LoginSynchronizationCategories.Licenses)
            {
                LogSyncMessage("Loading ClientsToLicenses to sync");
                // The user ID scopes the download; the local write takes only the list and the
                // connection.
                enmReturnCode = m_oRemoteDataAccess.GetClientsToLicenses(m_oSyncUser.UserID, ref clientLicenses);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (clientLicenses != null && clientLicenses.Count > 0)
                {
                    LogSyncMessage("Syncing ClientsToLicenses");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveClientsToLicenses(clientLicenses, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add clients to licenses to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add clients to licenses to the local database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncTouchTimes   
        /// <summary>
        /// retrieve touchtime rules from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>

        public bool SyncTouchTimes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // Syncs touch-time rules for one license under the TouchTimes bit; licenseID goes to
            // both GetAllTouchTimes and SaveTouchTimes.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Created before the gate so the off case saves an empty TouchTimeList for the
            // license.
            TouchTimeList oTouchTimes = new TouchTimeList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TouchTimes) == LoginSynchronizationCategories.TouchTimes)
            {
                LogSyncMessage("Loading TouchTimes to sync");
                enmReturnCode = m_oRemoteDataAccess.GetAllTouchTimes(licenseID, ref oTouchTimes);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oTouchTimes != null && oTouchTimes.Count > 0)
                {
                    LogSyncMessage("Syncing TouchTimes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveTouchTimes(oTouchTimes, licenseID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add touch times to the local database";
                }


            }

            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add touch times to the local database";
            }


            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncTouchTimeComponents   
        /// <summary>
        /// retrieve touchtime components from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>

        public bool SyncTouchTimeComponents(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // TouchTimes-gated; uses the generic GetAllTouchTimeData and SaveTouchTimeData with
            // the TouchTimeComponents context, so the same list type serves components, services
            // and problems, told apart only by the context value.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            TouchTimeDataList oTouchTimeComponents = new TouchTimeDataList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TouchTimes) == LoginSynchronizationCategories.TouchTimes)
            {
                LogSyncMessage("Loading TouchTimeComponents to sync");
                // The context value selects what the generic call returns; the same value must go
                // to the save below.
                enmReturnCode = m_oRemoteDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeComponents, licenseID, ref oTouchTimeComponents);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oTouchTimeComponents != null && oTouchTimeComponents.Count > 0)
                {
                    LogSyncMessage("Syncing TouchTimeComponents");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveTouchTimeData(TouchTimesContext.TouchTimeComponents, oTouchTimeComponents, licenseID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add touch time components to the local database";
                }

            }

            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add touch time components to the local database";
            }


            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncTouchTimeServices   
        /// <summary>
        /// retrieve touchtime services from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>

        public bool SyncTouchTimeServices(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // Same generic touch-time call as the components sync, with the TouchTimeServices
            // context on both download and save.
            bool bErrorCondition = false;
            APIC enmReturnCode;


            TouchTimeDataList oTouchTimeServices = new TouchTimeDataList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TouchTimes) == LoginSynchronizationCategories.TouchTimes)
            {
                LogSyncMessage("Loading TouchTimeServices to sync");
                // Context, license and list all go to the download; the save below repeats the
                // context and license.
                enmReturnCode = m_oRemoteDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeServices, licenseID, ref oTouchTimeServices);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oTouchTimeServices != null && oTouchTimeServices.Count > 0)
                {
                    LogSyncMessage("Syncing TouchTimeServices");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveTouchTimeData(TouchTimesContext.TouchTimeServices, oTouchTimeServices, licenseID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add touch time services to the local database";
                }
            }

            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add touch time services to the local database";
            }
            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncTouchTimeProblems    
        /// <summary>
        /// retrieve touchtime problems from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>

        public bool SyncTouchTimeProblems(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // Same generic touch-time call with the TouchTimeProblems context on both download and
            // save.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            TouchTimeDataList oTouchTimeProblems = new TouchTimeDataList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TouchTimes) == LoginSynchronizationCategories.TouchTimes)
            {
                LogSyncMessage("Loading TouchTimeProblems to sync");
                // The TouchTimeProblems context here must match the one passed to
                // SaveTouchTimeData below.
                enmReturnCode = m_oRemoteDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeProblems, licenseID, ref oTouchTimeProblems);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oTouchTimeProblems != null && oTouchTimeProblems.Count > 0)
                {
                    LogSyncMessage("Syncing TouchTimeProblems");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveTouchTimeData(TouchTimesContext.TouchTimeProblems, oTouchTimeProblems, licenseID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add touch time problems to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add touch time problems to the local database";
            }


            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncTouchTimeRelationships    
        /// <summary>
        /// retrieve touch time relationships from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncTouchTimeRelationships(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // TouchTimes-gated sync of touch-time relationships. licenseID scopes the download,
            // but SaveTouchTimeRelationships takes only the list and the connection.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            // Created before the gate so the off case saves an empty TouchTimeRelationshipList.
            TouchTimeRelationshipList oTTRelationships = new TouchTimeRelationshipList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TouchTimes) == LoginSynchronizationCategories.TouchTimes)
            {
                LogSyncMessage("Loading TouchTimeRelationships to sync");
                enmReturnCode = m_oRemoteDataAccess.GetAllTouchTimeRelationships(licenseID, ref oTTRelationships);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oTTRelationships != null && oTTRelationships.Count > 0)
                {
                    LogSyncMessage("Syncing TouchTimeRelationships");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveTouchTimeRelationships(oTTRelationships, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add touch time relationships to the local database";
                }
            }

            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add touch time relationships to the local database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncTouchTimePricing   
        /// <summary>
        /// retrieve touchtime pricing from hostserver
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>

        public bool SyncTouchTimePricing(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, int licenseID)
        {
            // TouchTimes-gated sync of touch-time pricing for one license; GetTouchTimePricing is
            // called with two null arguments and the license ID, and SaveTouchTimePricing writes
            // the result for that license.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            TouchTimePricingList oTouchTimePricing = new TouchTimePricingList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TouchTimes) == LoginSynchronizationCategories.TouchTimes)
            {
                LogSyncMessage("Loading TouchTimePricing to sync");
                // The two nulls are passed as they stand; only licenseID scopes this request.
                enmReturnCode = m_oRemoteDataAccess.GetTouchTimePricing(null, null, licenseID, ref oTouchTimePricing);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oTouchTimePricing != null && oTouchTimePricing.Count > 0)
                {
                    LogSyncMessage("Syncing TouchTimePricing");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.SaveTouchTimePricing(oTouchTimePricing, licenseID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add touch time pricing to the local database";
                }
            }

            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add touch time pricing to the local database";
            }


            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncCustomLineTypes
        /// <summary>
        /// Syncs custom line types under the CustomLineTypes bit; FillCustomLineTypesClass takes
        /// the sync user's credentials and fills an untyped list, which AddCustomLineTypes writes.
        /// </summary>
        public bool SyncCustomLineTypes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ArrayList customLineCollection = new ArrayList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.CustomLineTypes) == LoginSynchronizationCategories.CustomLineTypes)
            {
                LogSyncMessage("Loading CustomLineTypes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillCustomLineTypesClass(ref customLineCollection, m_oSyncUser.UserID, m_oSyncUser.Password);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (customLineCollection != null && customLineCollection.Count > 0)
                {
                    LogSyncMessage("Syncing CustomLineTypes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddCustomLineTypes(customLineCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add custom line types to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get custom line types from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncReasonCodes
        /// <summary>
        /// make a webservice call to retrieve all reason codes from the server
        /// then save them to the local database.
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncReasonCodes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // Syncs reason codes under the ReasonCodes bit: FillReasonCodes fills the list through
            // ref and AddReasonCodes writes it on the sync connection.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            ReasonCodeList oReasonCodeList = new ReasonCodeList();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ReasonCodes) == LoginSynchronizationCategories.ReasonCodes)
            {
                LogSyncMessage("Loading ReasonCodes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillReasonCodes(ref oReasonCodeList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oReasonCodeList != null && oReasonCodeList.Count > 0)
                {
                    LogSyncMessage("Syncing ReasonCodes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddReasonCodes(oReasonCodeList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add reason codes to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get reason codes from the remote database";

            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncResponsibilityCodes
        /// <summary>
        /// Syncs responsibility codes under the ResponsibilityCodes bit with
        /// FillResponsibilityCodes and AddResponsibilityCodes.
        /// </summary>
        public bool SyncResponsibilityCodes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            ResponsibilityCodeList oResponsibilityCodeList = new ResponsibilityCodeList();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ResponsibilityCodes) == LoginSynchronizationCategories.ResponsibilityCodes)
            {
                LogSyncMessage("Loading ResponsibilityCodes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillResponsibilityCodes(ref oResponsibilityCodeList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oResponsibilityCodeList != null && oResponsibilityCodeList.Count > 0)
                {
                    LogSyncMessage("Syncing ResponsibilityCodes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddResponsibilityCodes(oResponsibilityCodeList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add responsibility codes to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get responsibility codes from the remote database";

            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncClientNoteTypes
        /// <summary>
        /// Syncs client note types under the ClientNoteTypes bit with FillClientNoteTypes and
        /// AddClientNoteTypes.
        /// </summary>
        public bool SyncClientNoteTypes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            ClientNoteTypeList oClientNoteTypeList = new ClientNoteTypeList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ClientNoteTypes) == LoginSynchronizationCategories.ClientNoteTypes)
            {
                LogSyncMessage("Loading ClientNoteTypes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillClientNoteTypes(ref oClientNoteTypeList);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oClientNoteTypeList != null && oClientNoteTypeList.Count > 0)
                {
                    LogSyncMessage("Syncing ClientNoteTypes");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddClientNoteTypes(oClientNoteTypeList, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add client note types to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get client note types from the remote database";

            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncCustomSetupCharges  
        /// <summary>
        /// make a webservice call to retrieve all custom setup charges from hostserver
        /// save them to the local database.
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncCustomSetupCharges(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // FillCustomSetupCharges fills the list through ref when the CustomSetupCharges bit is
            // set, and AddCustomSetupCharges writes it on the sync connection.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            CustomSetupChargeList customSetupChargeCollection = new CustomSetupChargeList();


            if ((loginSynchronizationCategories & LoginSynchronizationCategories.CustomSetupCharges) == LoginSynchronizationCategories.CustomSetupCharges)
            {
                LogSyncMessage("Loading CustomSetupCharges to sync");
                enmReturnCode = m_oRemoteDataAccess.FillCustomSetupCharges(ref customSetupChargeCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (customSetupChargeCollection != null && customSetupChargeCollection.Count > 0)
                {
                    LogSyncMessage("Syncing CustomSetupCharges");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddCustomSetupCharges(customSetupChargeCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add custom setup charges to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get custom setup charges from the remote database";

            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncQuoteHeaderExpandableFields   
        /// <summary>
        /// make a webservice call to retrieve all quote header expandable fields from hostserver
        /// then save them to the local database.
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="loginSynchronizationCategories"></param>
        /// <returns></returns>
        public bool SyncQuoteHeaderExpandableFields(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // FillQuoteHeaderExpandableFields fills the list through ref under the
            // QuoteHeaderExpandableFields bit, and AddQuoteHeaderExpandableFields writes it.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            QuoteHeaderExpandableFieldList quoteHeaderExpandableFieldCollection = new QuoteHeaderExpandableFieldList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.QuoteHeaderExpandableFields) == LoginSynchronizationCategories.QuoteHeaderExpandableFields)
            {
                LogSyncMessage("Loading QuoteHeaderExpandableFields to sync");
                enmReturnCode = m_oRemoteDataAccess.FillQuoteHeaderExpandableFields(ref quoteHeaderExpandableFieldCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (quoteHeaderExpandableFieldCollection != null && quoteHeaderExpandableFieldCollection.Count > 0)
                {
                    LogSyncMessage("Syncing QuoteHeaderExpandableFields");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddQuoteHeaderExpandableFields(quoteHeaderExpandableFieldCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add quote header expandable fields to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get list of all quote header expandable fields from the remote database";

            }

            return (!bErrorCondition);

        }

        #endregion
        #region METHOD: SyncUserQuotePrintHeader
        /// <summary>
        /// Downloads print headers only when the server's last-update stamp is later than the local
        /// one. With the UserQuotePrintHeaders bit off, or when the local stamp is equal or later,
        /// nothing runs and the method returns true. The local stamp is advanced only after the
        /// headers were saved, so a failed save is retried next time.
        /// </summary>
        public bool SyncUserQuotePrintHeaders(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;

            QuotePrintHeaderList quotePrintHeaderCollection = new QuotePrintHeaderList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.UserQuotePrintHeaders) == LoginSynchronizationCategories.UserQuotePrintHeaders)
            {
                // The local stamp is read by UserName, while the update below is written by
                // UserID; both come from the same sync user.
                DateTime dtCurrentLastUpdate = m_oLocalDataAccess.GetUserQuotePrintHeaderLastUpdate(m_oSyncUser.UserName);
                // The remote stamp is read with no arguments, and this value is what gets stored
                // locally after success.
                DateTime dtRemoteLastUpdate = m_oRemoteDataAccess.GetUserQuotePrintHeaderLastUpdate();

                //if server has later time stamp for print header, re-download them
                if (dtRemoteLastUpdate > dtCurrentLastUpdate)
                {
                    LogSyncMessage("Loading UserQuotePrintHeaders to sync");
                    // A failed download leaves both the headers and the local stamp unchanged.
                    if (m_oRemoteDataAccess.FillQuotePrintHeaders(ref quotePrintHeaderCollection) == APIC.Success)
                    {
                        if (quotePrintHeaderCollection != null && quotePrintHeaderCollection.Count > 0)
                        {
                            LogSyncMessage("Syncing UserQuotePrintHeaders");
                        }
                        // AddQuoteHeaders writes on the shared sync connection; the stamp update
                        // below depends on its result.
                        if (!m_oLocalDataAccess.AddQuoteHeaders(quotePrintHeaderCollection, m_oSyncConnection))
                        {
                            bErrorCondition = true;
                            errorMessage = "Failed to add quote print headers to the local database";

                        }
                        else
                        {
                            //only update if sync is complete
                            m_oLocalDataAccess.UpdateUserQuotePrintHeaderLastUpdatedTime(m_oSyncUser.UserID, dtRemoteLastUpdate);
                        }
                    }
                    else
                    {
                        bErrorCondition = true;
                        errorMessage = "Failed to get quote print headers from the remote database";
                    }
                }
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncGlobalSettings
        /// <summary>
        /// Syncs global settings under the GlobalSettings bit with FillGlobalSettings and
        /// AddGlobalSettings. Both failure branches share one message.
        /// </summary>
        public bool SyncGlobalSettings(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            ZALDETIA.CommonLibrary.GlobalSettings oGlobalSettings = new ZALDETIA.CommonLibrary.GlobalSettings();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.GlobalSettings) == LoginSynchronizationCategories.GlobalSettings)
            {
                LogSyncMessage("Loading GlobalSettings to sync");
                enmReturnCode = m_oRemoteDataAccess.FillGlobalSettings(ref oGlobalSettings);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oGlobalSettings != null && oGlobalSettings.Count > 0)
                {
                    LogSyncMessage("Syncing GlobalSettings");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddGlobalSettings(oGlobalSettings, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add Global Settings to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add Global Settings to the local database";

            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncInstallationCategories
        /// <summary>
        /// Syncs installation categories under the InstallationCategories bit. clientIDFilters goes
        /// to both the download and AddInstallationCategories, so the local write is scoped the
        /// same way as the request.
        /// </summary>
        public bool SyncInstallationCategories(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, List<System.Guid> clientIDFilters)
        {
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for return codes
            InstallationCategoryList oInstallationCategoryList = new InstallationCategoryList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.InstallationCategories) == LoginSynchronizationCategories.InstallationCategories)
            {
                LogSyncMessage("Loading InstallationCategories to sync");
                // The literal arguments true, -1, false and null are passed as they stand; only
                // the list and clientIDFilters vary between calls.
                enmReturnCode = m_oRemoteDataAccess.GetInstallationCategories(ref oInstallationCategoryList, true, -1, false, clientIDFilters, null);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (oInstallationCategoryList != null && oInstallationCategoryList.Count > 0)
                {
                    LogSyncMessage("Syncing InstallationCategories");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddInstallationCategories(oInstallationCategoryList, clientIDFilters, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add installation categories and installation charges from autoloader webservice to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add installation categories and installation charges from autoloader webservice to the local database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncAttributeSignOffDisclaimer
        /// <summary>
        /// Ungated. Fetches the attribute sign-off disclaimer text through out and saves it with
        /// SaveAttributeSignOffDisclaimer.
        /// </summary>
        public bool SyncAttributeSignOffDisclaimer(ref string errorMessage)
        {
            LogSyncMessage("Loading AttributeSignOffDisclaimer string to sync");
            bool bErrorCondition = false;

            string disclaimer;
            if (m_oRemoteDataAccess.GetAttributeSignOffDisclaimer(out disclaimer) == APIC.Success)
            {
                // Logged on every successful fetch, even for an empty or null string, since no
                // content check is made.
                LogSyncMessage("Syncing AttributeSignOffDisclaimer string");
                // The string goes to the local store unchanged on the shared sync connection.
                if (!m_oLocalDataAccess.SaveAttributeSignOffDisclaimer(disclaimer, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add attribute sign-off disclaimer to the local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get attribute sign-off disclaimer from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncDeferredConversions
        /// <summary>
        /// Ungated. Downloads deferred conversion data through ref and saves it with
        /// SaveDeferredConversionData, which takes no connection. Despite its name, result is an
        /// error flag: true means failure, and the method returns its negation.
        /// </summary>
        public bool SyncDeferredConversions(ref string errorMessage)
        {
            LogSyncMessage("Loading DeferredConversions string to sync");
            
            bool result = false;
            // Filled by the remote call through ref; empty when the server has nothing.
            DeferredConversionDataList list = new DeferredConversionDataList();
            if (m_oRemoteDataAccess.GetDeferredConversionData(ref list) == APIC.Success)
            {
                if (list != null && list.Count > 0)
                {
                    LogSyncMessage("Syncing DeferredConversions");
                }
                // No connection is passed, so this write does not use m_oSyncConnection.
                if (!m_oLocalDataAccess.SaveDeferredConversionData(list))
                {
                    result = true;
                    errorMessage = "Failed to save the deferred conversion data to the local database.";
                }
            }
            else
            {
                result = true;
                errorMessage = "Failed to obtain the deferred conversion data from the remote database.";
            }

            return (!result);
        }
        #endregion

        #region METHOD: UpdateLocalUser
        /// <summary>
        /// needs to update the security for the local user.
        /// this was split off from the UpdateUserPreferences code.
        /// </summary>
        public bool UpdateLocalUser(bool skipUserLastUpdated)
        {
            // Here bErrorCondition becomes true on success: when AddUser returns true, the user's
            // SecurityXML is reloaded from the local database, and the flag is returned as is, so
            // true means the user was written and refreshed.
            bool bErrorCondition = false;

            // The true argument is passed as it stands; skipUserLastUpdated is forwarded from the
            // caller.
            if (m_oLocalDataAccess.AddUser(m_oSyncUser, m_oSyncConnection, true, skipUserLastUpdated))
            {
                // Refreshes the shared user's SecurityXML, which SyncGroups later merges with
                // group security to compute skipClientSync.
                m_oSyncUser.SecurityXML = m_oLocalDataAccess.GetUserSecurity(m_oSyncConnection);
                bErrorCondition = true;
            }

            return (bErrorCondition);
        }
        #endregion

        #region METHOD: UpdateLastClientSync
        /// <summary>
        /// need to update the lastclientsync to the current date time of the client.
        /// </summary>
        public void UpdateLastClientSync(List<Guid> clientIDs, DateTime lastUpdateDate)
        {
            // Stamps the given client IDs with one date on the shared sync connection; any result
            // of the local call is not passed back.
            m_oLocalDataAccess.UpdateLastClientSync(clientIDs, lastUpdateDate, m_oSyncConnection);
        }

        /// <summary>
        /// Overload for the map SyncClients returns: the date keys are ignored and every client
        /// list is stamped with the same lastUpdateDate, one local call per key. A null map does
        /// nothing.
        /// </summary>
        public void UpdateLastClientSync(Dictionary<DateTime, List<Guid>> lastClientSyncDates, DateTime lastUpdateDate)
        {
            if (lastClientSyncDates != null)
            {
                foreach (List<Guid> oClientIDs in lastClientSyncDates.Values)
                {
                    this.UpdateLastClientSync(oClientIDs, lastUpdateDate);
                }
            }
        }
        #endregion

        #region METHOD: UpdateUserLastUpdated
        /// <summary>
        /// Writes lastUpdateDate for the sync user's ID on the shared connection and returns the
        /// local call's result directly.
        /// </summary>
        public bool UpdateUserLastUpdated(DateTime lastUpdateDate)
        {
            return m_oLocalDataAccess.UpdateUserLastUpdated(m_oSyncUser.UserID, lastUpdateDate, m_oSyncConnection);
        }
        #endregion

        #region METHOD : SyncDiscounts
        /// <summary>
        /// result is an error flag: true means failure. With the DiscountsAndDistributors bit off,
        /// the empty DiscountsList is still written via AddDiscounts with its second argument true,
        /// so the local write runs with zero rows.
        /// </summary>
        public bool SyncDiscounts(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, PKVendor vendor)
        {

            bool result = false;
            DiscountsList oDCList = new DiscountsList();
            // 2048 --> OR_Disc_Dist import on (Global discounts loaded via security at user level)
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.DiscountsAndDistributors) == LoginSynchronizationCategories.DiscountsAndDistributors)
            {
                LogSyncMessage("Loading Discounts to sync");
                // The sync user's credentials, Guid.Empty and the vendor scope the download; the
                // list is filled through ref.
                if (m_oRemoteDataAccess.FillDiscountsClass(ref oDCList, m_oSyncUser.UserID, m_oSyncUser.Password, Guid.Empty, vendor) != APIC.Success)
                {
                    result = true;
                    errorMessage = "Failed to get collection of discounts";
                }
            }

            // Skips the local write only after a failed download.
            if (!result)
            {
                if (oDCList != null && oDCList.Count > 0)
                {
                    LogSyncMessage("Syncing Discounts");
                }
                // The second argument true is passed as it stands; the write uses the shared sync
                // connection.
                if (!m_oLocalDataAccess.AddDiscounts(oDCList,true, m_oSyncConnection))
                {
                    errorMessage = "Failed to add discounts from local database";
                    result = true;
                }
            }
            return (!result);
        }
        #endregion

        #region METHOD : SyncUserDiscounts
        /// <summary>
        /// One remote call fills three lists (client discounts, ship-address discounts and discount
        /// buckets). The three local writes then run independently, so a failure in one does not
        /// stop the next, and the message of the last failure is the one left in errorMessage.
        /// </summary>
        public bool SyncUserDiscounts(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients, PKVendor vendor)
        {
            bool result = false;
            UserDiscountsList udList = new UserDiscountsList();
            ClientShipAddrDiscountsList csAddrDiscList = new ClientShipAddrDiscountsList();
            DiscountBucketList bucketList = new DiscountBucketList();
            // 2048 --> OR_Disc_Dist import on (Global discounts loaded via security at user level)
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.DiscountsAndDistributors) == LoginSynchronizationCategories.DiscountsAndDistributors)
            {
                LogSyncMessage("Loading UserDiscounts to sync");
                // A single call fills all three lists through ref, so they succeed or fail
                // together at the download stage.
                if (m_oRemoteDataAccess.FillUserDiscountsClass(ref udList, ref csAddrDiscList, ref bucketList, m_oSyncUser.UserID, m_oSyncUser.Password, Guid.Empty, vendor) != APIC.Success)
                {
                    result = true;
                    errorMessage = "Failed to get the clients to discounts collection, client ship address to discounts collection, and discount buckets collection";
                }
            }

            if (!result)
            {
                // Only the client discount count decides whether the Syncing line appears.
                if (udList != null && udList.Count > 0)
                {
                    LogSyncMessage("Syncing UserDiscounts");
                }
                // Only this write receives the clients list; the next one gets null in that
                // position.
                if (!m_oLocalDataAccess.AddClientDiscounts(udList, clients, m_oSyncConnection))
                {
                    errorMessage = "Failed to add user discounts from local database";
                    result = true;
                }

                if (!m_oLocalDataAccess.AddClientShipAddrDiscounts(csAddrDiscList, null, m_oSyncConnection))
                {
                    errorMessage = "Failed to add client shipping address discounts from local database";
                    result = true;
                }

                // AddDiscountBuckets gets true as its second argument, passed as it stands.
                if (!m_oLocalDataAccess.AddDiscountBuckets(bucketList, true, m_oSyncConnection))
                {
                    errorMessage = "Failed to add discount buckets from local database";
                    result = true;
                }
            }

            return (!result);
        }
        #endregion

        #region METHOD: SyncPromotionsForClient
        /// <summary>
        /// Syncs client promotions under the PromotionsClientOverride bit, the same bit
        /// SyncPromotions reads. The clients list scopes both the download and AddPromotionClients,
        /// and with the bit off the empty list is written for those clients.
        /// </summary>
        public bool SyncPromotionsForClient(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients, PKVendor vendor)
        {
            bool result = false;
            // Created before the gate, so the off case writes an empty PromotionClientList.
            PromotionClientList pList = new PromotionClientList();

            // 2097152 --> Promotions_ClientPromotionOverride [61676] (CP_PromAllowClientOverride)
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PromotionsClientOverride) == LoginSynchronizationCategories.PromotionsClientOverride)
            {
                LogSyncMessage("Loading PromotionsForClient to sync");
                if (m_oRemoteDataAccess.FillPromotionsForClients(ref pList, clients, vendor) != APIC.Success)
                {
                    result = true;
                    errorMessage = "Failed to get promotion clients from the remote database.";
                }
            }

            if (!result)
            {
                if (pList != null && pList.Count > 0)
                {
                    LogSyncMessage("Syncing PromotionsForClient");
                }
                // clients goes to the local write as well as to the download.
                if (!m_oLocalDataAccess.AddPromotionClients(pList, clients, m_oSyncConnection))
                {
                    result = true;
                    errorMessage = "Failed to save promotion clients to local database.";
                }
            }
            return (!result);
        }
        #endregion

        #region METHOD: SyncPromotionDiscountOverridesForClients

        /// <summary>
        /// Syncs promotion discount overrides for clients under the PromotionsDistributorOverride
        /// bit, the same bit SyncPromotionDiscounts reads. clients scopes both the download and
        /// AddPromotionClientDiscountOverrides.
        /// </summary>
        public bool SyncPromotionDiscountOverridesForClients(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients, PKVendor vendor)
        {
            bool result = false;
            // Created before the gate, so the off case writes an empty
            // PromotionClientDiscountOverrideList.
            PromotionClientDiscountOverrideList pList = new PromotionClientDiscountOverrideList();

            // 2099200 --> Promotions_DistributorClientOverride [61715] (CP_PD_CL) (Requires [61711] PromotionOverridesEnable and CP_Promo_Distrib_enable)
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PromotionsDistributorOverride) == LoginSynchronizationCategories.PromotionsDistributorOverride)
            {
                LogSyncMessage("Loading PromotionDiscountOverridesForClients to sync");
                if (m_oRemoteDataAccess.FillPromotionDiscountOverridesForClients(ref pList, clients, vendor) != APIC.Success)
                {
                    result = true;
                    errorMessage = "Failed to get promotion discount client overrides from the remote database.";
                }
            }

            if (!result)
            {
                if (pList != null && pList.Count > 0)
                {
                    LogSyncMessage("Syncing PromotionDiscountOverridesForClients");
                }
                // clients goes to the local write as well as to the download.
                if (!m_oLocalDataAccess.AddPromotionClientDiscountOverrides(pList, clients, m_oSyncConnection))
                {
                    result = true;
                    errorMessage = "Failed to save promotion client discount overrides to local database.";
                }
            }
            return (!result);
        }
        #endregion

        #region METHOD: SyncTwoStepCompany
        public bool SyncTwoStepCompany(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // An exception anywhere in the try is discarded, and the method returns based on
            // bErrorCondition as it stood before the throw; a throw from the remote or local call
            // therefore yields true with errorMessage unchanged.
            bool bErrorCondition = false;
            TwoStepCompanyDataList oTwoStepCoList = new TwoStepCompanyDataList();
            try
            {
                APIC enmReturnCode;

                if ((loginSynchronizationCategories & LoginSynchronizationCategories.TwoStepCompany) == LoginSynchronizationCategories.TwoStepCompany)
                {
                    LogSyncMessage("Loading TwoStepCompany to sync");
                    // The clients list scopes the download; FillTwoStepCompanyClass fills the list
                    // through ref.
                    enmReturnCode = m_oRemoteDataAccess.FillTwoStepCompanyClass(ref oTwoStepCoList, clients);
                }
                else
                {
                    enmReturnCode = APIC.Success;
                }

                if (enmReturnCode == APIC.Success)
                {
                    if (oTwoStepCoList != null && oTwoStepCoList.Count > 0)
                    {
                        LogSyncMessage("Syncing TwoStepCompany");
                    }

                    // clients also goes to the local write, so the stored companies are scoped to
                    // the same client set.
                    if (!m_oLocalDataAccess.AddTwoStepCompanies(oTwoStepCoList, clients, m_oSyncConnection))
                    {
                        bErrorCondition = true;
                        errorMessage = "Failed to add 2 step companies from local database";
                    }
                }
                else
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to get a list of all 2 step companies for the passed in clients";
                }
            }
            catch
            {
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncPayTerms
        public bool SyncPayTerms(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // PayTerms-gated sync of pay terms for the given clients; FillPayTermsClass fills the
            // list and AddPayTerms writes it with false as its second argument.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            PayTermsList payTermsCollection = new PayTermsList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PayTerms) == LoginSynchronizationCategories.PayTerms)
            {
                LogSyncMessage("Loading PayTerms to sync");
                // The clients list scopes the download; the local write below does not receive it.
                enmReturnCode = m_oRemoteDataAccess.FillPayTermsClass(ref payTermsCollection, clients);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (payTermsCollection != null && payTermsCollection.Count > 0)
                {
                    LogSyncMessage("Syncing PayTerms");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddPayTerms(payTermsCollection, false, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add pay terms";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get the pay terms collection";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncTaxCodeForBillingList
        public bool SyncTaxCodeForBillingList(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, DateTime lastClientSync)
        {
            // TaxCode2-gated sync of the client-to-billing-tax-code links; Guid.Empty goes to both
            // FillTaxCodeForBillingList and AddTaxCodeForBillingList, and lastClientSync limits
            // only the download.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            GuidIntList billCollection = new GuidIntList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.TaxCode2) == LoginSynchronizationCategories.TaxCode2)
            {
                LogSyncMessage("Loading TaxCodeForBillingList to sync");
                enmReturnCode = m_oRemoteDataAccess.FillTaxCodeForBillingList(ref billCollection, Guid.Empty, lastClientSync);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (billCollection != null && billCollection.Count > 0)
                {
                    LogSyncMessage("Syncing TaxCodeForBillingList");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddTaxCodeForBillingList(billCollection, Guid.Empty, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add tax code for billing list to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get client/tax code relationship for billing list from the remote database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncClientsPayTerms
        public bool SyncClientsPayTerms(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // Reads the PayTerms bit, shared with SyncPayTerms, and syncs the clients-to-pay-terms
            // link as an XML string; the string goes unchanged to AddClientsPayTerms with
            // Guid.Empty.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            string sClientsPayTerms = string.Empty;

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PayTerms) == LoginSynchronizationCategories.PayTerms)
            {
                LogSyncMessage("Loading ClientsPayTerms xml to sync");
                // The clients list scopes the download; the string is filled through ref.
                enmReturnCode = m_oRemoteDataAccess.FillClientsPayTermsClass(ref sClientsPayTerms, clients);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                // Empty or null only suppresses the Syncing line; the local write still runs.
                if (!String.IsNullOrEmpty(sClientsPayTerms))
                {
                    LogSyncMessage("Syncing ClientsPayTerms xml");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddClientsPayTerms(sClientsPayTerms, Guid.Empty, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add clients pay terms to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get clients to pay terms the local database";
            }


            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncSalesRep
        public bool SyncSalesRep(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // SalesRep-gated sync of sales reps for the given clients; FillSalesRepClass fills the
            // list and AddSalesRep writes it with false as its second argument.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            SalesRepList salesRepCollection = new SalesRepList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.SalesRep) == LoginSynchronizationCategories.SalesRep)
            {
                LogSyncMessage("Loading SalesRep to sync");
                // The clients list scopes the download; AddSalesRep does not receive it.
                enmReturnCode = m_oRemoteDataAccess.FillSalesRepClass(ref salesRepCollection, clients);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (salesRepCollection != null && salesRepCollection.Count > 0)
                {
                    LogSyncMessage("Syncing SalesRep");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddSalesRep(salesRepCollection, false, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add sales rep to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get sales rep collection from the remote database";

            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncClientsSalesRep
        public bool SyncClientsSalesRep(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // Reads the SalesRep bit, shared with SyncSalesRep, and syncs the clients-to-sales-rep
            // link as an XML string; unlike SyncClientsPayTerms, the local write receives the
            // clients list.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            string sClientsSalesRep = string.Empty;

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.SalesRep) == LoginSynchronizationCategories.SalesRep)
            {
                LogSyncMessage("Loading ClientsSalesRep xml to sync");
                enmReturnCode = m_oRemoteDataAccess.FillClientsSalesRepClass(ref sClientsSalesRep, clients);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (!String.IsNullOrEmpty(sClientsSalesRep))
                {
                    LogSyncMessage("Syncing ClientsSalesRep xml");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddClientsSalesRep(sClientsSalesRep, clients, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add clients to sales rep to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get clients to sales rep collection from the remote database";
            }

            return (!bErrorCondition);

        }
        #endregion

        #region METHOD: SyncSalesTerritories
        /// <summary>
        /// Ungated. Fetches sales territories through out with Guid.Empty and true, and writes them
        /// with AddSalesTerritories, which takes no connection. Both failure branches share one
        /// message.
        /// </summary>
        public bool SyncSalesTerritories(ref string errorMessage)
        {
            bool bErrorCondition = false;
            // Replaced by the out call, so this instance is never what gets saved.
            SalesTerritoryList salesTerCollection = new SalesTerritoryList();
            LogSyncMessage("Loading SalesTerritory to sync");
            if (m_oRemoteDataAccess.GetSalesTerritoriesForUser(Guid.Empty, true, out salesTerCollection) == APIC.Success)
            {
                if (salesTerCollection != null && salesTerCollection.Count > 0)
                {
                    LogSyncMessage("Syncing SalesTerritory");
                }
                // No connection is passed, so this write does not use m_oSyncConnection.
                if (!m_oLocalDataAccess.AddSalesTerritories(salesTerCollection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add sales territory collection from the remote database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to add sales territory collection from the remote database.";
            }

            return (!bErrorCondition);

        }
        #endregion    

        #region METHOD: SyncClientInstallers
        public bool SyncClientInstallers(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // ClientInstallers-gated sync of installers for the given clients. Its
            // download-failure message ends with the return code name, unlike most siblings.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ClientInstallersList clientInstallerCollection = new ClientInstallersList();

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ClientInstallers) == LoginSynchronizationCategories.ClientInstallers)
            {
                LogSyncMessage("Loading ClientInstallers to sync");
                // Argument order differs from most fills here: clients comes first, the ref list
                // second.
                enmReturnCode = m_oRemoteDataAccess.FillClientInstallersClass(clients, ref clientInstallerCollection);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (clientInstallerCollection != null && clientInstallerCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ClientInstallers");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddClientInstallers(clientInstallerCollection, clients, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to save client installers to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                // enmReturnCode.ToString gives the enum member name, or the number when no member
                // matches.
                errorMessage = "Failed to get the client to installers from the remote database. ReturnCode " + enmReturnCode.ToString();
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncClientDisclaimersForUser
        public bool SyncClientDisclaimersForUser(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // ClientDisclaimers-gated sync of client disclaimers for the sync user; the download
            // takes the user ID and Guid.Empty, and AddClientDisclaimers writes with Guid.Empty
            // too.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ClientDisclaimerList clientDisclaimerCollection = new ClientDisclaimerList();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ClientDisclaimers) == LoginSynchronizationCategories.ClientDisclaimers)
            {
                LogSyncMessage("Loading ClientDisclaimersForUser to sync");
                enmReturnCode = m_oRemoteDataAccess.GetClientDisclaimersForUser(out clientDisclaimerCollection, m_oSyncUser.UserID, Guid.Empty);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (clientDisclaimerCollection != null && clientDisclaimerCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ClientDisclaimersForUser");
                }
                if (!m_oLocalDataAccess.AddClientDisclaimers(clientDisclaimerCollection, Guid.Empty, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add ClientDisclaimers to the local database";

                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get ClientDisclaimers from the remote server";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncClientNotes
        public bool SyncClientNotes(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories)
        {
            // ClientNotes-gated sync of client notes for the sync user; FillClientNotes takes the
            // user ID and Guid.Empty, and AddClientNotes writes with Guid.Empty.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            ClientNoteList clientNoteCollection = new ClientNoteList();

            //only call when its checked
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.ClientNotes) == LoginSynchronizationCategories.ClientNotes)
            {
                LogSyncMessage("Loading ClientNotes to sync");
                enmReturnCode = m_oRemoteDataAccess.FillClientNotes(ref clientNoteCollection, m_oSyncUser.UserID, Guid.Empty);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }


            if (enmReturnCode == APIC.Success)
            {
                if (clientNoteCollection != null && clientNoteCollection.Count > 0)
                {
                    LogSyncMessage("Syncing ClientNotes");
                }
                if (!m_oLocalDataAccess.AddClientNotes(clientNoteCollection, Guid.Empty, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add client notes to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get client notes from the remote database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncPriceBooks
        public bool SyncPriceBooks(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            // PriceBooks-gated sync of price books and their client associations; one
            // FillPriceBooks call returns both through ref, and AddPriceBooks writes both with
            // Guid.Empty.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            clsPriceBookList pricebookCollection = new clsPriceBookList();
            // Null until FillPriceBooks supplies it or the off branch creates an empty list, so
            // the local write does not get this initial null from either path.
            PriceBookClientAssociationList association = null;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PriceBooks) == LoginSynchronizationCategories.PriceBooks)
            {
                LogSyncMessage("Loading PriceBooks to sync");
                enmReturnCode = m_oRemoteDataAccess.FillPriceBooks(ref pricebookCollection, clients, ref association);
            }
            else
            {
                // Off case: the association list is created here, while the price book list was
                // already created empty above.
                association = new PriceBookClientAssociationList();
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                // Only the price book count decides the Syncing line; the association count is not
                // checked.
                if (pricebookCollection != null && pricebookCollection.Count > 0)
                {
                    LogSyncMessage("Syncing PriceBooks");
                }
                //put the list into the local database
                if (!m_oLocalDataAccess.AddPriceBooks(pricebookCollection, association, Guid.Empty, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add price book records from autoloader webservice to the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get list of price book objects from the remote database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncTemplates
        public bool SyncTemplates(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, WeltaRia.DaltaRix.QuoteDownloadBusinessLogic oQuoteDownloadBusinessLogic, DateTime lastClientSyncDate, List<Guid> clientIDs, LogUtility oLogUtility = null)
        {
            // Templates-gated. Downloads templates for the given clients since lastClientSyncDate,
            // saves them, and then downloads each template's quote through the
            // QuoteDownloadBusinessLogic argument. Progress goes to oLogUtility if given,
            // otherwise to the class log.
            bool bErrorCondition = false;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.Templates) == LoginSynchronizationCategories.Templates)
            {
                string sMessage = "Loading Templates to sync";
                if (oLogUtility != null)
                    LogSyncThreadMessage(oLogUtility, sMessage);
                else
                    LogSyncMessage(sMessage);
                
                clsTemplateList czTemplates = new clsTemplateList();

                // clientIDs is converted to an array for the call, so it must not be null when the
                // bit is set.
                if (m_oRemoteDataAccess.FillTemplates(ref czTemplates, clientIDs.ToArray(), lastClientSyncDate) == APIC.Success)
                {
                    sMessage = "Syncing Templates records";
                    if (oLogUtility != null)
                        LogSyncThreadMessage(oLogUtility, sMessage);
                    else
                        LogSyncMessage(sMessage);
                    
                    // The quote downloads below run only after the templates were saved.
                    if (!m_oLocalDataAccess.AddTemplates(czTemplates, m_oSyncConnection))
                    {
                        bErrorCondition = true;
                        errorMessage = "Failed to add templates to the local database";
                    }
                    else
                    {
                        sMessage = "Syncing Quote Templates";
                        if (oLogUtility != null)
                            LogSyncThreadMessage(oLogUtility, sMessage);
                        else
                            LogSyncMessage(sMessage);

                        // One DownloadTemplateQuote call per template, by its QuoteID; return
                        // values are not checked, so a failed quote download does not change this
                        // method's result.
                        foreach (clsTemplate oTemplate in czTemplates)
                        {
                            oQuoteDownloadBusinessLogic.DownloadTemplateQuote(oTemplate.QuoteID);
                        }
                    }

                }
                else
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to get list of template objects from the remote database.";
                }
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncBrandVersionFilterRule
        /// <summary>
        /// Syncs brand version filtering rules for the given clients. The local write runs when the
        /// download returns either Success or NotEnoughParameters; any other code is a failure.
        /// </summary>
        public bool SyncBrandVersionFilterRule(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, ClientsList clients)
        {
            bool bErrorCondition = false;
            // Null until FillBrandVersionFilteringRules supplies it or the off branch creates an
            // empty list.
            BrandVersionFilteringRuleList filteringRuleCollection = null;
            APIC enmReturnCode;

            if ((loginSynchronizationCategories & LoginSynchronizationCategories.BrandVersionFilterRule) == LoginSynchronizationCategories.BrandVersionFilterRule)
            {
                LogSyncMessage("Loading BrandVersionFilterRule to sync");
                // Argument order puts clients first and the ref list second.
                enmReturnCode = m_oRemoteDataAccess.FillBrandVersionFilteringRules(clients, ref filteringRuleCollection);
            }
            else
            {
                filteringRuleCollection = new BrandVersionFilteringRuleList();
                enmReturnCode = APIC.Success;
            }

            // NotEnoughParameters is accepted alongside Success, so in that case the rule list the
            // call left, possibly null, is still written.
            if (enmReturnCode == APIC.Success || enmReturnCode == APIC.NotEnoughParameters)
            {
                if (filteringRuleCollection != null && filteringRuleCollection.Count > 0)
                {
                    LogSyncMessage("Syncing BrandVersionFilterRule");
                }
                // clients also scopes the local write.
                if (!m_oLocalDataAccess.AddBrandVersionFilteringRules(filteringRuleCollection, clients, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add brand version filtering rule records to the local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get list of brand version filtering rule records from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncPromotions
        public bool SyncPromotions(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, PKVendor vendor)
        {
            // Downloads promotions for the vendor with FillPromotionsClass and writes them with
            // AddPromotions on the sync connection.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            PromotionList promotionCollection = new PromotionList();

            // 2097152  Promotions_ClientPromotionOverride [61676] (CP_PromAllowClientOverride)
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PromotionsClientOverride) == LoginSynchronizationCategories.PromotionsClientOverride)
            {
                LogSyncMessage("Loading Promotions to sync");
                enmReturnCode = m_oRemoteDataAccess.FillPromotionsClass(ref promotionCollection, vendor);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (promotionCollection != null && promotionCollection.Count > 0)
                {
                    LogSyncMessage("Syncing Promotions");
                }
                if (!m_oLocalDataAccess.AddPromotions(promotionCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to save promotions to local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get promotions from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncPromotionDiscounts

        public bool SyncPromotionDiscounts(ref string errorMessage, LoginSynchronizationCategories loginSynchronizationCategories, PKVendor vendor)
        {
            // Downloads promotion discounts for the vendor with FillPromotionDiscountsClass and
            // writes them with AddPromotionDiscounts.
            bool bErrorCondition = false;
            APIC enmReturnCode;

            //place holder for user info
            PromotionDiscountList promotionCollection = new PromotionDiscountList();

            //2099200 --> Promotions_DistributorClientOverride [61715] (CP_PD_CL) (Requires [61711] PromotionOverridesEnable and CP_Promo_Distrib_enable)
            if ((loginSynchronizationCategories & LoginSynchronizationCategories.PromotionsDistributorOverride) == LoginSynchronizationCategories.PromotionsDistributorOverride)
            {
                LogSyncMessage("Loading PromotionDiscounts to sync");
                enmReturnCode = m_oRemoteDataAccess.FillPromotionDiscountsClass(ref promotionCollection, vendor);
            }
            else
            {
                enmReturnCode = APIC.Success;
            }

            if (enmReturnCode == APIC.Success)
            {
                if (promotionCollection != null && promotionCollection.Count > 0)
                {
                    LogSyncMessage("Syncing PromotionDiscounts");
                }
                if (!m_oLocalDataAccess.AddPromotionDiscounts(promotionCollection, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to save promotion discounts to local database.";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get promotion discounts from the remote database.";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: SyncClients
        /// <summary>
        /// Downloads the user's clients into the caller's oCD, returns the local last-sync
        /// information for them, and replaces the local client records. Without a vendor, the
        /// user's local clients are deleted first and an empty result throws
        /// NoClientsForUserException; with a vendor, clients are only added. Skipped entirely for a
        /// vendor that does not use a client database.
        /// </summary>
        public bool SyncClients(ref string errorMessage, ref ClientsList oCD, PKVendor vendor,
                                    ref DateTime dtLastClientSync, out Dictionary<DateTime, List<Guid>> lastClientSyncDates)
        {
            bool bErrorCondition = false;
            // Assigned first so the out parameter holds an empty map on every return path,
            // including the early vendor return and a failed download.
            lastClientSyncDates = new Dictionary<DateTime, List<Guid>>();
            
            // A vendor with UsesClientDatabase false returns true before any logging or remote
            // call; dtLastClientSync and oCD are left as the caller passed them.
            if (vendor != null && vendor.UsesClientDatabase == false)
            {
                return (!bErrorCondition);
            }
            
            string sMessage = "Loading Clients to sync";
            // The vendor's BackendName is appended only when both the vendor and the name are
            // non-null.
            if (vendor != null && vendor.BackendName != null)
                sMessage += " for vendor : " + vendor.BackendName;
            
            LogSyncMessage(sMessage);
            // oCD is filled in place, not reassigned; Guid.Empty and the vendor go as the last two
            // arguments.
            if (m_oRemoteDataAccess.FillClientsClass(oCD, m_oSyncUser.UserID, m_oSyncUser.Password, Guid.Empty, vendor) == APIC.Success)
            {
                if (oCD != null && oCD.Count > 0)
                    LogSyncMessage("Syncing Clients");
                else
                    LogSyncMessage("No Clients found.");

                //must capture the lastclientsync beforehand because the clients may be getting deleted and adding
                dtLastClientSync = m_oLocalDataAccess.GetLastClientSync(oCD, m_oSyncConnection);
                // Per-client dates grouped by date value, read before the delete below; the
                // UpdateLastClientSync overload that takes this map stamps each group later.
                lastClientSyncDates = m_oLocalDataAccess.GetLastClientSyncDates(oCD, m_oSyncConnection);

                //local needs to remove clients which user no longer has on server
                if (vendor == null)
                {
                    // With no vendor, the user's local clients are deleted first and the
                    // downloaded list is then added for this user; the add runs even if the delete
                    // failed, and its message replaces the delete message.
                    if (!m_oLocalDataAccess.DeleteClientsForUser(m_oSyncUser.UserID, m_oSyncUser.Manufacturer, Guid.Empty, m_oSyncConnection))
                    {
                        bErrorCondition = true;
                        errorMessage = "Failed to delete all clients for user in the local database";
                    }
                    if (!m_oLocalDataAccess.AddUserClients(oCD, m_oSyncUser.UserID, true, m_oSyncConnection))
                    {
                        bErrorCondition = true;
                        errorMessage = "Failed to add/update users to client table on the local database";
                    }
                }
                else if (!m_oLocalDataAccess.AddUserClients(oCD, Guid.Empty, true, m_oSyncConnection))
                {
                    // With a vendor, clients are added with Guid.Empty in place of the user ID and
                    // nothing is deleted first.
                    bErrorCondition = true;
                    errorMessage = "Failed to add/update users to client table on the local database";
                }

            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get a collection of clients from the remote database";
            }

            // Only the no-vendor path treats an empty client list as exceptional, and the delete
            // has already run by then. Example: vendor null, download and writes succeed,
            // oCD.Count is 0, so NoClientsForUserException is thrown instead of returning.
            if (!bErrorCondition && oCD.Count == 0 && vendor == null)
            {
                throw new NoClientsForUserException();
            }


            return (!bErrorCondition);
        }
        #endregion

        #region EXCEPTION: NoClientsForUserException
        /// <summary>
        /// Thrown when user has no clients setup for them.
        /// </summary>
        public class NoClientsForUserException : Exception
        {
        }
        #endregion

        #region METHOD: SyncUsersToClients
        /// <summary>
        /// sync users to clients association to local database
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        public bool SyncUsersToClients(ref string errorMessage)
        {
            // Ungated. Gets the client GUIDs for the user through out and writes them with the
            // AddUserClients overload that takes a List<Guid> and the user ID, a different
            // overload from the one SyncClients uses.
            LogSyncMessage("Loading UsersToClients to sync");
            bool bErrorCondition = false;
            // Assigned by the out call; a Success with a null list still reaches the local write.
            List<Guid> clientList = null;

            if (m_oRemoteDataAccess.GetUsersToClients(out clientList, m_oSyncUser.UserID) == APIC.Success)
            {
                if (clientList != null && clientList.Count > 0)
                    LogSyncMessage("Syncing UsersToClients");
                // The local write runs even for an empty list.
                if (!m_oLocalDataAccess.AddUserClients(clientList, m_oSyncUser.UserID, m_oSyncConnection))
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to update client table and users to clients on the local database";
                }
            }
            else
            {
                bErrorCondition = true;
                errorMessage = "Failed to get the users to clients data from the remote database";
            }

            return (!bErrorCondition);
        }
        #endregion

        #region METHOD: GetTranslatedPreferencesGlobalChanges
        /// <summary>
        /// For each configurator whose local copy is older than the server's, or has no local
        /// stamp, builds a map from piece number to translated text, separately for preferences and
        /// global changes. It reads local last-update stamps, drops configurators whose local stamp
        /// is not older, then asks the server for each listed piece; pieces whose call fails are
        /// left out.
        /// </summary>
        public void GetTranslatedPreferencesGlobalChanges(Dictionary<Guid, List<int>> prefs, Dictionary<Guid, List<int>> globalChanges,
                                                          Dictionary<Guid, DateTime> prefsLastUpdated, Dictionary<Guid, DateTime> globalChangesLastUpdated,
                                                          out Dictionary<Guid, Dictionary<int, string>> configIDTranslatedPreferences,
                                                          out Dictionary<Guid, Dictionary<int, string>> configIDTranslatedGlobalChanges)
        {
            // Both outputs are assigned at the start, so they are non-null even when nothing needs
            // translating.
            configIDTranslatedPreferences = new Dictionary<Guid, Dictionary<int, string>>();
            configIDTranslatedGlobalChanges = new Dictionary<Guid, Dictionary<int, string>>();
            //get the local prefs global last updated dates
            Dictionary<Guid, DateTime> localPrefsGlobalChangesLastUpdated = m_oLocalDataAccess.GetPrefsGlobalChangesLastUpdateDate(true);

            Dictionary<Guid, DateTime> localGlobalChangesLastUpdated = m_oLocalDataAccess.GetPrefsGlobalChangesLastUpdateDate(false);

            // One slot per server key, written by loop position; slots for kept keys keep their
            // default value.
            Guid[] guidsToRemove = new Guid[prefsLastUpdated.Count];
            int index = 0;
            DateTime dt;

            foreach (Guid prefsTableKey in prefsLastUpdated.Keys)
            {
                if (localPrefsGlobalChangesLastUpdated.ContainsKey(prefsTableKey))
                {
                    dt = localPrefsGlobalChangesLastUpdated[prefsTableKey];

                    // CompareTo >= 0 means the local stamp is equal to or later than the server
                    // stamp, so no preference translation is needed. Example: equal stamps give 0
                    // and the configurator is queued for removal; a server stamp one tick later
                    // gives -1 and it stays.
                    if (dt.CompareTo(prefsLastUpdated[prefsTableKey]) >= 0)
                    {
                        guidsToRemove[index] = prefsTableKey;
                    }
                }
                else
                {
                    // A configurator the local store has no stamp for is added with the server's
                    // stamp, so it is kept and translated.
                    localPrefsGlobalChangesLastUpdated.Add(prefsTableKey, prefsLastUpdated[prefsTableKey]);
                }
                // index advances for every key, kept or not, so each server key has its own slot.
                index++;
            }

            //remove guids of configurators that don't need sync
            foreach (Guid g in guidsToRemove)
            {
                // Local keys the server did not list are not queued in the loop above and stay in
                // the map, so they are considered below if prefs contains them.
                localPrefsGlobalChangesLastUpdated.Remove(g);
            }

            // The same filtering repeated for global changes, with their own stamps and a fresh
            // removal array sized to the server's global-change keys.
            guidsToRemove = new Guid[globalChangesLastUpdated.Count];
            index = 0;
            foreach (Guid globalChangesTableKey in globalChangesLastUpdated.Keys)
            {
                if (localGlobalChangesLastUpdated.ContainsKey(globalChangesTableKey))
                {
                    dt = localGlobalChangesLastUpdated[globalChangesTableKey];
                    if (dt.CompareTo(globalChangesLastUpdated[globalChangesTableKey]) >= 0)
                    {
                        guidsToRemove[index] = globalChangesTableKey;
                    }
                }
                else
                {
                    localGlobalChangesLastUpdated.Add(globalChangesTableKey, globalChangesLastUpdated[globalChangesTableKey]);
                }
                index++;
            }

            //remove guids of configurators that don't need sync
            foreach (Guid g in guidsToRemove)
            {
                localGlobalChangesLastUpdated.Remove(g);
            }

            string translatedPreference = null;
            // Iterates the filtered local map, not prefs, so only configurators that passed the
            // stamp check and appear in prefs are translated.
            foreach (Guid cfgID in localPrefsGlobalChangesLastUpdated.Keys)
            {
                if (prefs.ContainsKey(cfgID))
                {
                    // One remote call per piece number; the true argument requests the preference
                    // translation.
                    foreach (int pieceNumber in prefs[cfgID])
                    {
                        // A piece whose translation call does not return Success is skipped without a
                        // message. The caller then receives a map with that piece missing, not an
                        // error.
                        if (m_oRemoteDataAccess.GetTranslatedPrefsGlobalChanges(cfgID, pieceNumber, true, out translatedPreference) == APIC.Success)
                        {
                            Dictionary<int, string> piecesToPref;
                            if (configIDTranslatedPreferences.ContainsKey(cfgID))
                            {
                                // Dictionary.Add throws on a duplicate key, so a piece number
                                // listed twice for one configurator raises ArgumentException out
                                // of this method.
                                configIDTranslatedPreferences[cfgID].Add(pieceNumber, translatedPreference);
                            }
                            else
                            {
                                piecesToPref = new Dictionary<int, string>();
                                piecesToPref.Add(pieceNumber, translatedPreference);
                                configIDTranslatedPreferences.Add(cfgID, piecesToPref);
                            }
                        }
                    }
                }
            }

            string translatedGlobalChange = null;
            foreach (Guid cfgID in localGlobalChangesLastUpdated.Keys)
            {
                if (globalChanges.ContainsKey(cfgID))
                {
                    foreach (int pieceNumber in globalChanges[cfgID])
                    {
                        // A new inner dictionary is made for each piece but kept only when the
                        // configurator has no entry yet; otherwise the piece goes into the
                        // existing entry and this one is dropped.
                        Dictionary<int, string> piecesToPref = new Dictionary<int, string>();
                        // The false argument requests the global-change translation.
                        if (m_oRemoteDataAccess.GetTranslatedPrefsGlobalChanges(cfgID, pieceNumber, false, out translatedGlobalChange) == APIC.Success)
                        {
                            if (configIDTranslatedGlobalChanges.ContainsKey(cfgID))
                            {
                                configIDTranslatedGlobalChanges[cfgID].Add(pieceNumber, translatedGlobalChange);
                            }
                            else
                            {
                                piecesToPref.Add(pieceNumber, translatedGlobalChange);
                                configIDTranslatedGlobalChanges.Add(cfgID, piecesToPref);
                            }
                        }
                    }
                }
            }
        }
        #endregion
        #region METHOD: SyncProductTreeImageOverlayData
        /// <summary>
        /// Syncs the product tree overlay rules and overlay images when the
        /// ProductTreeNodeOverlayImages bit is set. It returns true only if both table syncs
        /// succeed.
        /// </summary>
        public bool SyncProductTreeImageOverlayData(LoginSynchronizationCategories categoriesToSynchronize, ref string errorMessage)
        {
            // Collects failure text from both table syncs so one errorMessage can report both.
            StringBuilder sbError = new StringBuilder();
            
            // If ProductTreeNodeOverlayImages is not requested, the method returns true and leaves
            // errorMessage untouched.
            if ((categoriesToSynchronize & LoginSynchronizationCategories.ProductTreeNodeOverlayImages) != LoginSynchronizationCategories.ProductTreeNodeOverlayImages)
            {
                return true; //check selected no work to do
            }
            
            // Rules are synced before images. The &= on bool does not short-circuit, so the image
            // sync runs even when the rule sync failed, and both failure texts build up in
            // sbError.
            bool bSuccess = SyncProductTreeImageOverlayRulesTable(categoriesToSynchronize, ref sbError);
            bSuccess &= SyncProductTreeImagesTable(categoriesToSynchronize, ref sbError);
            // errorMessage is replaced, not appended: after a fully successful run it becomes an
            // empty string, overwriting any text the caller passed in.
            errorMessage = sbError.ToString();
            return bSuccess;
        }

        /// <summary>
        /// Sync ProductTreeOverlayImageRules table
        /// </summary>
        /// <param name="categoriesToSynchronize"></param>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        private bool SyncProductTreeImageOverlayRulesTable(LoginSynchronizationCategories categoriesToSynchronize, ref StringBuilder errorMessage)
        {
            // Not gated here; the caller checks the bit. A non-Success code returns false before
            // any local change; otherwise AddProductTreeImageOverlayRules is called without a
            // connection and any exception it throws becomes text in the shared StringBuilder.
            LogSyncMessage("Loading ProductTreeOverlayImageRules to sync");
            ProductTreeOverlayImageRuleEntityList productTreeOverlayImageRuleEntities;
            //call web method to get the data
            WeltaRia.WebCommon.ReturnCodes oReturnCode = m_oRemoteDataAccess.GetProductTreeNodeOverlayImages(out productTreeOverlayImageRuleEntities);
            //check return code
            if (oReturnCode != WeltaRia.WebCommon.ReturnCodes.Success)
            {
                // The return code is formatted into the text by its enum name.
                errorMessage.Append(string.Format("Error occurred while synchronizing data to ProductTreeOverlayImageRules table. Webservice returned error code: {0}.", oReturnCode));
                return false;
            }
            //write the data into local table
            try
            {
                if (productTreeOverlayImageRuleEntities != null && productTreeOverlayImageRuleEntities.Count > 0)
                {
                    LogSyncMessage("Syncing ProductTreeOverlayImageRules");
                }
                // No connection is passed, so this write does not use m_oSyncConnection; it runs
                // even when the list is empty or null.
                m_oLocalDataAccess.AddProductTreeImageOverlayRules(productTreeOverlayImageRuleEntities);
            }
            catch (Exception ex)
            {
                // Exception details from ToString, including the stack trace, are appended rather
                // than rethrown.
                errorMessage.Append(string.Format("Following error occurred while synchronizing data to ProductTreeOverlayImageRules table. \r\n                      Data could not be added or cleaned up in Local database ProductTreeOverlayImageRules table.\r\n                      {0}", ex.ToString()));
                return false;
            }
            return true;
        }

        /// <summary>
        /// Sync ProductTreeImages
        /// </summary>
        /// <param name="categoriesToSynchronize"></param>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        private bool SyncProductTreeImagesTable(LoginSynchronizationCategories categoriesToSynchronize, ref StringBuilder errorMessage)
        {
            // Same shape as the rule sync, for the overlay-image-to-file-path list written by
            // AddProductTreeOverlayImages; it runs after the rule sync whatever that returned.
            LogSyncMessage("Loading ProductTreeNodeOverlayImages to sync");
            ProductTreeOverlayImageToFilePathEntityList productTreeOverlayImageToFilePathEntities = null;
            //call web method to get the data
            WeltaRia.WebCommon.ReturnCodes oReturnCode = m_oRemoteDataAccess.GetProductTreeOverlayImageToFilePaths(out productTreeOverlayImageToFilePathEntities);
            //check return code
            if (oReturnCode != WeltaRia.WebCommon.ReturnCodes.Success)
            {
                // A failed download returns false before any local change to the image table.
                errorMessage.Append(string.Format("Error occurred while synchronizing data to ProductTreeOverlayImage table. Webservice returned error code: {0}.", oReturnCode));
                return false;
            }
            //write the data into local table
            try
            {
                if (productTreeOverlayImageToFilePathEntities != null && productTreeOverlayImageToFilePathEntities.Count > 0)
                {
                    LogSyncMessage("Syncing ProductTreeNodeOverlayImages");
                }
                // No connection is passed; the write runs even for an empty or null list.
                m_oLocalDataAccess.AddProductTreeOverlayImages(productTreeOverlayImageToFilePathEntities);
            }
            catch (Exception ex)
            {
                errorMessage.Append(string.Format("Following error occurred while synchronizing data to ProductTreeOverlayImage table. \r\n                      Data could not be added or cleaned up in Local database ProductTreeOverlayImageRules table.\r\n                      {0}", ex.ToString()));
                return false;
            }
            return true;
        }
        #endregion

        #region METHOD: SyncABTests

        /// <summary>
        /// When the ABTests bit is set, downloads AB test definitions and replaces the local set
        /// with UpdateLocalABTests. Errors are appended to errorMessage, and any failure returns
        /// false at once.
        /// </summary>
        public bool SyncABTests(LoginSynchronizationCategories categoriesToSynchronize, ref string errorMessage)
        {
            if ((categoriesToSynchronize & LoginSynchronizationCategories.ABTests) == LoginSynchronizationCategories.ABTests)
            {
                LogSyncMessage("Loading ABTests to sync");

                // Pull down the AB Test definitions from the configuration.
                CommonLibrary.ABTesting.ABTestDefinitionCollection testDefinitions;
                // testDefinitions is assigned through out; the type is referenced through the
                // CommonLibrary namespace.
                ReturnCodes oReturnCode = m_oRemoteDataAccess.GetAllABTests(out testDefinitions);

                // Check for an error pulling down the AB test definitions.
                if (oReturnCode != WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    // Appends with +=, so text already in errorMessage is kept.
                    errorMessage += string.Format("Error occurred while synchronizing data to the ABTests table. Webservice returned error code: {0}.", oReturnCode);
                    return false;
                }

                // Validate the remote data.
                if (testDefinitions == null)
                {
                    // A Success code with a null collection is still treated as a failure.
                    errorMessage += "Error occurred while synchronizing data to the ABTests table. Webservice did not return valid AB test definitions.";
                    return false;
                }

                // It is possible the configuration contains no definitions.
                if (testDefinitions.Count > 0)
                {

                    // Entered only with at least one definition; an empty set skips
                    // UpdateLocalABTests, so existing local AB tests stay unchanged and the method
                    // returns true.
                    try
                    {
                        if (testDefinitions != null && testDefinitions.Count > 0)
                        {
                            LogSyncMessage("Syncing ABTests");
                        }
                        // Save the ab tests.
                        m_oLocalDataAccess.UpdateLocalABTests(testDefinitions);
                    }
                    catch (Exception e)
                    {
                        // The verbatim string keeps its line breaks and leading spaces in the
                        // message.
                        errorMessage += string.Format(@"Following error occurred while synchronizing data to the ABTests table. 
                      Data could not be added or cleaned up in Local database ABTests table.
                      {0}", e.ToString());
                        return false;
                    }
                }
            }

            // Also reached when the ABTests bit is off, with no remote or local call made.
            return true;
        }

        #endregion

        #region METHOD: SyncTouchQuoteForWindowsOSData

        /// <summary>
        /// Synchronizes the TouchQuote for Windows OS application data (such as the presentations) with the central database,
        /// and the client in use. The presentations which are returned by the webservice are applied immediately to the Local database.
        /// 
        /// Current Policy/Rule/Implementation: Presentation level design allows for customization in only the "home" view for TouchQuote.
        /// The application will return a translated presentation (for that specific application) that has navigation links internally replaced.
        /// Therefore there are a series of presentations returned from central db which the client must resynchronize.
        /// </summary>
        public bool SyncTouchQuoteForWindowsOSData(ref string errorMessage) {
            
            // Runs two stages in order, presentations then UI configuration. Any failure returns
            // false at once, so a presentation failure means the UI configuration is not fetched.
            // Messages are appended to errorMessage.
            LogSyncMessage("Loading TouchQuote for Windows OS data to sync");

            // Obtain TouchQuote for Windows OS presentations for user, group and client.
            List<ZALDETIA.WCF.WBCPresentation> oPresentations;
            // The user ID, group ID and default client ID all come from the shared sync user; the
            // presentations arrive through out.
            ReturnCodes oReturnCode = m_oRemoteDataAccess.GetTouchQuotePresentations(
                                                                                        m_oSyncUser.UserID
                                                                                        , m_oSyncUser.GroupID
                                                                                        , m_oSyncUser.ClientDefaultID
                                                                                        , out oPresentations
                                                                                        );

            // Check for an error pulling down the TouchQuote presentations.
            if (oReturnCode != WeltaRia.WebCommon.ReturnCodes.Success)
            {
                // Appended with +=, so earlier text in errorMessage is kept.
                errorMessage += (string.Format("Error occurred while synchronizing TouchQuote presentations. Webservice returned error code: {0}.", oReturnCode));
                return false;
            }

            //sync presentation data for the touchquote application
            try
            {

                // Prior to applying the ones returned from the central database, we need the existing, as there are some presentations that can
                // exist which the client dropped (for instance, due to a client change from "bed sheets" to "window treatments"). 
                List<ZALDETIA.WCF.WBCPresentation> oExistingPresentations = m_oLocalDataAccess.GetTouchQuotePresentations(System.Guid.Empty);

                // Save the TouchQuote presentations.
                m_oLocalDataAccess.SaveTouchQuotePresentations(oPresentations, oExistingPresentations, m_oSyncUser.UserID);
            }
            catch (Exception e)
            {
                // Covers both reading existing presentations and saving new ones, since both sit
                // in the same try.
                errorMessage += (string.Format(@"The following error occurred while synchronizing TouchQuote presentations: {0}", e.ToString()));
                return false;
            }

            //Now do the TouchQuote UI Configuration
            ZALDETIA.WCF.UpdateUserUIConfigParams uiConfig;
            // The UI configuration request uses the user ID and default client ID but not the
            // group ID, unlike the presentation request.
            oReturnCode = m_oRemoteDataAccess.GetTouchQuoteUIConfiguration(m_oSyncUser.UserID, m_oSyncUser.ClientDefaultID, out uiConfig );
                
            // Check for an error pulling down the TouchQuote config.
            if (oReturnCode != WeltaRia.WebCommon.ReturnCodes.Success)
            {
                errorMessage += (string.Format("Error occurred while synchronizing TouchQuote UI configuration. Webservice returned error code: {0}.", oReturnCode));
                return false;
            }

            //sync UI Config data for the touchquote application
            try
            {
                // Save the UI configuration.
                m_oLocalDataAccess.SaveTouchQuoteUIConfiguration(m_oSyncUser.UserID, uiConfig);
            }
            catch (Exception e)
            {
                // A save failure here comes after the presentations were already saved, so they
                // are not rolled back by this method.
                errorMessage += (string.Format(@"The following error occurred while synchronizing TouchQuote UI configuration: {0}", e.ToString()));
                return false;
            }

            // True only after both stages downloaded and saved without error.
            return true;
        }

        #endregion
        #region METHOD: SyncLeadTimeCodes
        /// <summary>
        /// Ungated. Downloads lead time codes through out, writes them with
        /// UpdateLocalLeadTimesCodes, and on success records the table's synchronization time
        /// through UpdateTableSynchronizationRecord.
        /// </summary>
        public bool SyncLeadTimeCodes(SynchronizationTable syncTable, ref string errorMessage)
        {
            bool bErrorCondition = false;
            LeadTimeCodeList leadTimeCodes = null;
            LogSyncMessage("Loading LeadTimeCodes to sync");
            // Only this remote failure overwrites errorMessage; the other failure paths below
            // append to it.
            if (m_oRemoteDataAccess.GetLeadTimeCodes(out leadTimeCodes) == APIC.Success)
            {
                try
                {
                    if (leadTimeCodes != null && leadTimeCodes.Count > 0)
                    {
                        LogSyncMessage("Syncing LeadTimeCodes");
                    }
                    // The record update below runs only after this write returned true.
                    if (!m_oLocalDataAccess.UpdateLocalLeadTimesCodes(leadTimeCodes, m_oSyncConnection))
                    {
                        bErrorCondition = true;
                        errorMessage += "Failed to update lead time codes data in the local database";
                    }
                    else
                    {
                        // UpdateTableSynchronizationRecord returns an error flag (true on
                        // failure), so its value goes straight to bErrorCondition; with a null
                        // syncTable it returns false and nothing is recorded.
                        bErrorCondition = UpdateTableSynchronizationRecord(syncTable, ref errorMessage);
                    }
                }
                catch (Exception ex)
                {
                    // Covers exceptions from the local write and the progress log; the record
                    // update catches its own.
                    bErrorCondition = true;
                    errorMessage += string.Format(@"Following error occurred while synchronizing data to the LeadTimeCodes table. 
                      Data could not be added or cleaned up in Local database LeadTimeCodes table.
                      {0}", ex.ToString());
                }
            }
            else
            {
                bErrorCondition = true;
                // This path overwrites errorMessage, while the other failure paths in this method
                // append.
                errorMessage = "Failed to get the lead time codes data from the remote database";
            }

            return (!bErrorCondition);
        }

        #endregion

        #region METHOD: SyncUsersToTwoStepCompanies

        /// <summary>
        /// sync users to two step companies association to local database
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="categoriesToSynchronize"></param>
        /// <returns></returns>
        public bool SyncUsersToTwoStepCompanies(ref string errorMessage, LoginSynchronizationCategories categoriesToSynchronize, ClientsList clientList)
        {
            // Downloads the user's links to two-step companies for the given clients and writes
            // them with AddUsersToTwoStepCompanies, which takes no connection.
            bool bErrorCondition = false;

            // With UserToTwoStepCompany off, this returns true without remote calls.
            if ((categoriesToSynchronize & LoginSynchronizationCategories.UserToTwoStepCompany) == LoginSynchronizationCategories.UserToTwoStepCompany)
            {
                // Replaced by the out call, so this instance is never what gets written.
                UserToTwoStepCompanyList twoStepCompanyList = new UserToTwoStepCompanyList();

                LogSyncMessage("Loading UserToTwoStepCompany to sync");
                if (m_oRemoteDataAccess.GetUsersToTwoStepCompanies(m_oSyncUser.UserID, clientList, out twoStepCompanyList) == APIC.Success)
                {
                    if (twoStepCompanyList != null && twoStepCompanyList.Count > 0)
                    {
                        LogSyncMessage("Syncing UserToTwoStepCompany");
                    }
                    // The local write receives errorMessage by reference and sets its own text;
                    // this method only sets the flag when it returns false.
                    if (!m_oLocalDataAccess.AddUsersToTwoStepCompanies(m_oSyncUser.UserID, twoStepCompanyList, ref errorMessage))
                    {
                        bErrorCondition = true;
                    }
                }
                else
                {
                    bErrorCondition = true;
                    errorMessage = "Failed to add UserToTwoStepCompany list from the remote database.";
                }
            }

            return (!bErrorCondition);
        }

        #endregion

        #region METHOD: UpdateTableSynchronizationRecord
        /// <summary>
        /// Returns an error flag, the reverse of the public methods: false after a successful
        /// update or with a null syncTable, true when the local update threw, with the exception
        /// text appended to errorMessage.
        /// </summary>
        private bool UpdateTableSynchronizationRecord(SynchronizationTable syncTable, ref string errorMessage)
        {
            bool bErrorCondition = false;
            try
            {
                if (syncTable != null)
                {
                    // TableType's string form names the table in the log line and in any error
                    // text.
                    LogSyncMessage("Update LocalSynchronizationTables record for " + syncTable.TableType.ToString());
                    //update the last update of the synchronization table record
                    m_oLocalDataAccess.UpdateTableSynchronizationRecord(syncTable);
                }
            }
            catch (Exception ex)
            {
                bErrorCondition = true;
                // The table type is concatenated into the format string before formatting, and the
                // exception text fills the single placeholder.
                errorMessage += string.Format(@"Following error occurred while updating the LocalSynchronizationTables record for the " + syncTable.TableType.ToString() + @" table type.
                      Data could not be added or updated up in the local database LocalSynchronizationTables table.
                      {0}", ex.ToString());
            }
            return bErrorCondition;
        }
        #endregion


        #region METHOD: LogSyncThreadMessage

        /// <summary>
        /// Posts to a log supplied by the caller rather than the class log; SyncMyFavorites and
        /// SyncTemplates use it when they get a LogUtility argument. A null log is ignored.
        /// </summary>
        private void LogSyncThreadMessage(LogUtility oLU, string Message)
        {
            if (oLU != null)
            {
                oLU.PostMessage(Message);
            }
        }

        #endregion

        #region METHOD: LogSyncMessage

        /// <summary>
        /// Public, so callers can add lines to the same sync log; with no log given to the
        /// constructor it does nothing.
        /// </summary>
        public void LogSyncMessage(string sMessage)
        {
            if (m_oLogUtility != null)
            {
                m_oLogUtility.PostMessage(sMessage);
            }
        }
        #endregion

        #region EXCEPTION: LocalDatabaseCorruptException
        /// <summary>
        /// Thrown when local database is corrupt and needs to be replaced.
        /// </summary>
        public class LocalDatabaseCorruptException : Exception
        {
            /// <summary>
            /// Three constructors forward to the matching Exception constructors: none, a message,
            /// or a message with an inner exception.
            /// </summary>
            public LocalDatabaseCorruptException()
                : base()
            {
            }

            public LocalDatabaseCorruptException(string message)
                : base(message)
            {
            }

            public LocalDatabaseCorruptException(string message, Exception innerException)
                : base(message, innerException)
            {
            }
        }
        #endregion        

    }
    #endregion

}
