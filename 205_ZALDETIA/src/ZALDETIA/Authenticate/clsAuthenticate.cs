/*
 * Logs a user in against the remote service or the local database, then brings the local database
 * up to date with the server. AuthenticateUser settles the LoginStatus and falls back to a local
 * check when the server cannot be reached. SyncronizeUser then compares server and local
 * timestamps and, when they differ, drives GetUserFromServerAndUpdateLocal and its many category
 * steps through LocalSynchronizationBusinessLogic. SyncAllInternalUsers copies shared data and
 * every user in one pass over a single connection and reports failures as combined bit flags. The
 * sync methods share m_sErrorMessage and the log writer, and only SyncronizeUser creates that
 * writer, so messages logged before it runs are dropped.
 */
using System;
using System.Data.Common;
using System.IO;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;
using System.Management;
using System.Diagnostics;
using System.Security.Principal;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.Errorhandler;
using ZALDETIA.IDataAccess;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using WeltaRia.DaltaRix;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;
namespace ZALDETIA.Authenticate
{
    /// <summary>
    /// Holds the data access objects handed in by its creator. NetworkFailed means something only
    /// after AuthenticateUser has run. SyncronizeUser replaces the remote access object with the
    /// application object's one, so every later call uses that one.
    /// </summary>
    public class clsAuthenticate	    
    {
		#region ErrorCodes enum
	    /// <summary>
	    /// Bit flags, so one SyncAllInternalUsers run can report several failures at once. For
	    /// example, a failed security group save (4) and a missing clients-to-reports download (32)
	    /// come back as 36. Success is 0, meaning no bit is set.
	    /// </summary>
	    [Flags]
		public enum SyncAllInternalUsersExitCodes : int
	    {
		    Success                           = 0,
		    AuthenticationFailed              = (int)1 << 0,
		    NoRemoteDataAccessSQL             = (int)1 << 1,
		    AddUpdateSecurityGroupsFailed     = (int)1 << 2,
		    GetGlobalPreferencesChangesFailed = (int)1 << 3,
            AddUpdateGlobalPreferencesChangesFailed = (int)1<<4,
		    GetClientsToReportsFailed         = (int)1 << 5,
		    AddUpdateClientsToReportsFailed   = (int)1 << 6,
		    GetReportingAssociationSettingFailed = (int)1 << 7,
		    AddUpdateReportingAssociationSettingFailed = (int)1 << 8,
		    AddUpdateAccessoryManagementRecordsFailed = (int)1 << 9,
		    AddUpdateDiscountCodesFailed      = (int)1 << 10,
		    AddUpdateLicensedApplicationsFailed = (int)1 << 11,
		    AddUpdateShippingBranches         = (int)1 << 12,
		    AddUpdateTrainingDataFailed       = (int)1 << 13,
		    AddUpdateDeferredConversionDataFailed = (int)1 << 14,
		    /// <summary>
		    /// Set from the catch blocks of SyncAllInternalUsers; when this or UnknownException
		    /// appears, the steps after the one that threw did not run.
		    /// </summary>
		    NoClientsForUsersException        = (int)1 << 15,
		    UnknownException                  = (int)1 << 16,
		    UserDeclinedEULA                  = (int)1 << 17
	    }
	    #endregion
        #region Private Members

        /// <summary>
        /// True only when the last AuthenticateUser call got NetworkProblems or SystemError from
        /// the server. It turns a plain local Success into ForcedLocalLogin and is read back
        /// through NetworkFailed.
        /// </summary>
        private bool m_bNetworkProblems;
		/// <summary>
		/// Local database access. AuthenticateUser tolerates null here and then skips all local
		/// checks, but the sync methods need it to be set.
		/// </summary>
		private LocalDataAccess.clsDataAccess oDA;
		/// <summary>
		/// Remote service used for login; SyncronizeUser overwrites it with the application
		/// object's remote access before syncing.
		/// </summary>
		private IRemoteDataAccess oRC;
		private ApplicationConfiguration.ILoginConfiguration AppConfig;
        /// <summary>
        /// Set through SkipSync; when true, SyncronizeUser skips every sync step and reports
        /// Success as a local login.
        /// </summary>
        private bool m_bSkipSync = false;

        #endregion

	    /// <summary>
	    /// Shared buffer passed by ref to every sync step. After a failure it holds the newest
	    /// step's message, which is shown through progress and logged. SyncAllInternalUsers writes
	    /// its own failure texts here too.
	    /// </summary>
	    public string m_sErrorMessage;
        /// <summary>
        /// Direct server access, used by SyncAllInternalUsers and the translated preferences
        /// lookup; SyncAllInternalUsers returns NoRemoteDataAccessSQL at once when it is null.
        /// </summary>
        private ARemoteDataAccessSQL oRDASQL;
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// Required by SyncronizeUser, which throws when it is null. It supplies the remote access,
        /// the configuration read by every sync step and the folder for the log files.
        /// </summary>
        private clsApplicationObject m_oAppObject = null;
        const string USER_SYNC_FILENAME = "UserSync.log";
        /// <summary>
        /// Writer for the sync log in the application folder. LogUserSyncMessage drops messages
        /// while it is null, which holds until SyncronizeUser creates it.
        /// </summary>
        private LogUtility m_oLogWriter;

        #region Constructor
        
        /// <summary>
        /// Only stores the collaborators and checks nothing, so each method handles null on its
        /// own: AuthenticateUser copes with a null local access, and SyncronizeUser rejects a null
        /// application object.
        /// </summary>
        public clsAuthenticate(IRemoteDataAccess rda,
                                LocalDataAccess.clsDataAccess da,
                                ApplicationConfiguration.ILoginConfiguration appConfig,
                                ARemoteDataAccessSQL remoteDataAccessSQL,
                                clsApplicationObject appObject,
                                AProgrammingPoints programmingPoints)
        {
            oRC = rda;
            oDA = da;
            AppConfig = appConfig;
            oRDASQL = remoteDataAccessSQL;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
        }

        #endregion

        static void GetDomainAndUserName(out string DomainName, out string UserName)
        {
            string[] s = System.Security.Principal.WindowsIdentity.GetCurrent().Name.Split(System.Convert.ToChar(@"\"));
            if (s.Length > 1)
            {
                DomainName = s[0];
                UserName = s[1];
            }
            else
            {
                DomainName = string.Empty;
                UserName = string.Empty;
            }
            
        }

        #region AuthenticateUser
		/// <summary>
		/// Works in two stages. Unless the user chose local mode, it asks the server first. The
		/// local database is checked only when local mode was chosen, or when the server could not
		/// be reached and the application allows a fallback. The resulting status then gates
		/// loading security, the single-session check and saving the user name for autocomplete.
		/// Callers can read NetworkFailed afterwards.
		/// </summary>
		public LoginStatus AuthenticateUser(clsUser userin, CommonLibrary.IASIProgressCallback2 progress, AuthApplications Appl)
        {        
	        // SystemError is the fallback: any path that never assigns a status returns it.
	        LoginStatus status = LoginStatus.SystemError;
	        // Read once up front. The remote failure branch may switch this copy to true to force
	        // the local stage, while userin.LocalMode keeps the caller's choice.
	        bool localMode = userin.LocalMode;
            m_bNetworkProblems = false;

			// The machine ID is set before either stage, so both the server and the local checks
			// see it.
			if(oDA != null)
			{userin.MachineID = oDA.GetMID();}

	        if (localMode == false)
	        {
				Progress.SetText(progress, AuthenticateResources.Strings.AttemptingRemoteLoginProcess);

				ReturnCodes webStatus = ReturnCodes.Success;

	            // The server result picks one of five branches below; only NetworkProblems and
	            // SystemError can lead on to the local stage.
	            webStatus = oRC.AuthenticateUser(progress, AppConfig.WebAuthenticationKey, Appl);

				if(webStatus == ReturnCodes.Success)
	            {
	                if(oDA != null)
	                {
	                    oDA.UserID = userin.UserID;
	                }
	                // When ValidateSecurity fails for TurnOffPerformanceData, the error handler is
	                // given this user's ID.
	                if(!userin.ValidateSecurity("TurnOffPerformanceData"))
	                {
	                    ErrorHandler.UserID = userin.UserID;
	                }
	                userin.LocalMode = false;
					status = LoginStatus.Success;
	            }
				else if(webStatus == ReturnCodes.NetworkProblems  || webStatus == ReturnCodes.SystemError)
	            {
                    if(webStatus == ReturnCodes.NetworkProblems)
		                Progress.SetText(progress, AuthenticateResources.Strings.FailedRemoteLoginNetworkProblems);
		            else
		                Progress.SetText(progress, AuthenticateResources.Strings.FailedRemoteLoginSystemError);
					
					// Remembered so that a later local Success becomes ForcedLocalLogin and
					// NetworkFailed reports true.
					m_bNetworkProblems = true;

	                // The logging-in application decides the fallback. B5 always goes on to the
	                // local stage, and PAR does so only when a local database exists; any other
	                // application stops with NetworkProblems. For PAR without a local database
	                // nothing sets the status, so it stays SystemError.
	                switch(Appl)
	                {
	                    case AuthApplications.B5:
                            localMode = true;	                        
                            break;
	                    case AuthApplications.PAR:
							localMode = oDA != null;
						    break;
                        default:
	                        status = LoginStatus.NetworkProblems;
	                        break;
                    }
	            }
                else if(webStatus == ReturnCodes.SuccessButPasswordAboutToExpire)
	            {
	                // The server accepted the credentials, so the user is bound to the local
	                // database just as on Success; only the status differs, and the caller must
	                // act on it.
	                Progress.SetText(progress, AuthenticateResources.Strings.AuthenticationSuccessPasswordAboutToExpire);
	                if(oDA != null)
	                {
	                    oDA.UserID = userin.UserID;
	                }
	                userin.LocalMode = false;
	                status = LoginStatus.SuccessButPasswordAboutToExpire;
	            }
                else if(webStatus == ReturnCodes.PasswordExpired)
	            {
	                // An expired password is still bound to the local user and leaves local mode
	                // off. The local stage below does not run, so the caller must handle the
	                // change.
	                Progress.SetText(progress, AuthenticateResources.Strings.PasswordExpired);
	                if(oDA != null)
	                {
	                    oDA.UserID = userin.UserID;
	                }
	                userin.LocalMode = false;
	                status = LoginStatus.PasswordExpired;
	            }
	            else
	            {
	                // Every other server code is treated as a bad user name or password; the code
	                // is shown in the message, after the user and the application refused.
	                Progress.SetText(progress, String.Format(AuthenticateResources.Strings.AccessDeniedWithErrorMessage, userin.UserName, Appl, webStatus.ToString()));
	                status = LoginStatus.BadUserNameOrPassword;
	            }
	        }

	        if(localMode && oDA != null)	//Set this after the above; it might have been changed
	        {
	            // The day limit is turned into the earliest accepted date for the last server
	            // login: with a limit of 30 and today being the 31st, minDateAllowed is the 1st.
	            // If the limit is so large that the date would fall before DateTime.MinValue,
	            // AddDays throws, and the catch then accepts any date.
	            int temp = AppConfig.LastLoginDayLimit *-1;
	            DateTime minDateAllowed;

	            try
	            {
	                minDateAllowed = DateTime.Today.AddDays(temp);
	            }
	            catch(ArgumentOutOfRangeException)
	            {
	                minDateAllowed = DateTime.MinValue;
	            }

	            // Both dates come from the local database. One is the machine's last server
	            // timestamp; the other is the last day SyncronizeUser recorded a successful sync
	            // for this user.
	            DateTime LastServerTimeStamp = oDA.GetLastServerTimeStamp();
	            DateTime UserLastServerLoginTime = oDA.GetUserLastServerLoginTime(userin.UserName);

	            // The checks run in order and the first match wins. A user whose last server login
	            // is too old gets LastLoginTooOld even if this machine never connected.
	            if (UserLastServerLoginTime < minDateAllowed)
	            {
	                Progress.SetText(progress, String.Format(AuthenticateResources.Strings.YouHaveNotLoggedInToServerNumberDays, AppConfig.LastLoginDayLimit.ToString()));
	                Progress.SetText(progress, String.Format(AuthenticateResources.Strings.PleaseLoginRemoteLastLoginDate, UserLastServerLoginTime.ToShortDateString()));
	                status = LoginStatus.LastLoginTooOld;
	            }
	            else if (LastServerTimeStamp == DateTime.MinValue)
	            {
	                Progress.SetText(progress, AuthenticateResources.Strings.ThisMachineNeverConnected);
	                Progress.SetText(progress, AuthenticateResources.Strings.YouMustLogInToServerOnceBeforeUsingApplication);
	                // When the user chose local mode the status is NoSessionBasedLogin; after a
	                // network fallback it is NeverLoggedIn.
	                status = userin.LocalMode ? LoginStatus.NoSessionBasedLogin : LoginStatus.NeverLoggedIn;
	            }
	            else if (DateTime.Today.Date < LastServerTimeStamp.AddDays(-1).Date)
	            {
	                Progress.SetText(progress, AuthenticateResources.Strings.UnableLogInTimeSyncIssue);
	                Progress.SetText(progress, string.Format(AuthenticateResources.Strings.LastServerDate, LastServerTimeStamp.ToString()));
	                Progress.SetText(progress, AuthenticateResources.Strings.CheckComputerDateTimeSettings);
	                status = LoginStatus.ServerTimeSyncIssue;
	            }
				else
				{
	                // From here on the user object is in local mode, whatever the outcome of the
	                // local check.
	                userin.LocalMode = true;
					Progress.SetText(progress, AuthenticateResources.Strings.AttemptingLocalLoginProcess);
					
					// Checks the credentials against the locally stored copy; the password expiry
					// rules below apply only when that check passes.
					if(oDA.AuthenticateUser(userin))
					{
						if(!userin.ValidateSecurity("TurnOffPerformanceData"))
						{
							ErrorHandler.UserID = userin.UserID;
						}

						if(userin.PasswordExpirationDate != DateTime.MinValue) //field not initialized so it won't fail on normal password
						{
							// Expiry cases, with DaysToWarnBeforePasswordExpiration at 7. A
							// password that expired yesterday, with the disallow flag set, gives
							// PasswordExpired. One expiring in 3 days gives
							// SuccessButPasswordAboutToExpire, and one expiring in 30 days gives
							// Success. An expired password without the disallow flag has a
							// negative day count, so it also lands on the warning status.
							if(userin.PasswordExpirationDate < DateTime.Today && AppConfig.PasswordExpirationDisallowsLocalLogon == true)
							{
								Progress.SetText(progress, AuthenticateResources.Strings.AuthorizationFailedPasswordExpired);
								status = LoginStatus.PasswordExpired;
							}
							else if((userin.PasswordExpirationDate - System.DateTime.Today).Days <= AppConfig.DaysToWarnBeforePasswordExpiration)
							{
								//this is an informational message.  It will show the 'normals' messages
								Progress.SetText(progress, AuthenticateResources.Strings.AuthenticationSuccessPasswordAboutToExpire);
								status = LoginStatus.SuccessButPasswordAboutToExpire;
							}		
	                        else if(userin.PasswordExpirationDate > DateTime.Today)
						    {
						        status = LoginStatus.Success;
						    }		
						}
						else
						{
							status = LoginStatus.Success;
						}

						// Only a plain Success is converted; a warning or expired status after a
						// network fallback is returned as it is.
						if(m_bNetworkProblems && status == LoginStatus.Success)
						{
							status = LoginStatus.ForcedLocalLogin;
						}

						// Set only after a passing local check, so a failed check leaves
						// oDA.UserID untouched.
						oDA.UserID = userin.UserID;
					}
					else
					{
                        // A failed check with an expiry date in the past is reported as an expired
                        // password rather than a bad one. DateTime.MinValue counts as no expiry
                        // date.
                        if(userin.PasswordExpirationDate != DateTime.MinValue && userin.PasswordExpirationDate < DateTime.Today)
                        {
                            Progress.SetText(progress, AuthenticateResources.Strings.FailedLocalLoginPasswordExpired);
                            status = LoginStatus.PasswordExpired;
                        }
                        else
                        {
                            Progress.SetText(progress, AuthenticateResources.Strings.FailedLocalLogin);
                            status = LoginStatus.BadUserNameOrPassword;
                        }
					}
	            }
	        }

	        // Security settings are loaded from the local database for both Success and
	        // ForcedLocalLogin. This covers remote logins too, as long as a local database exists;
	        // warning and expired statuses do not get them here.
	        if(status == LoginStatus.Success || status == LoginStatus.ForcedLocalLogin)
	        {
		        if(oDA != null)
		        {
			        userin.SecurityXML = oDA.GetUserSecurity();
		        }
	        }

            // Runs after the status is settled and can replace any status, including a failure,
            // with AlreadyLoggedIn. Manufacturer users skip it, as do configurations that allow
            // several sessions.
            if(!userin.Manufacturer && !AppConfig.AllowMultipleSessions)
            {
                IsAnotherSessionRunning(ref status);
            }

            // Only a plain Success outside retail mode adds the user name to the stored
            // autocomplete list, and only once. ForcedLocalLogin and warning statuses do not add
            // it.
            if(!AppConfig.RunInRetailMode && status == LoginStatus.Success)
            {
                //save user for username combobox
                AutoCompleteStringCollection oUserEntries = new AutoCompleteStringCollection();
                // The list is reloaded from the file, replacing the empty collection made on the
                // line above.
                oUserEntries = AutoCompleteHelper.LoadData("UserEntries.xml");
                if(!oUserEntries.Contains(userin.UserName))
                {
                    oUserEntries.Add(userin.UserName);
                }
                AutoCompleteHelper.SaveData("UserEntries.xml", oUserEntries);
            }

            return status;

        }
        #endregion


        #region SyncronizeUser
		/// <summary>
		/// Brings the user's local data in line with the server after a login. It reads local and
		/// server timestamps and runs whichever of the user sync, message of the day and extra
		/// table steps are out of date, then uploads locally changed quotes when allowed. A Success
		/// result records today as the user's last server login, which AuthenticateUser's day limit
		/// reads later. When the server cannot be reached, or SkipSync is set, it returns Success
		/// for a local login.
		/// </summary>
		public LoginStatus SyncronizeUser(clsUser userin, CommonLibrary.IASIProgressCallback2 progress, bool backgroundSyncSupported, bool allowQuoteUploadForApp)
        {
            // Checked first, because the remote access, the configuration and the log folder all
            // come from the application object.
            if(m_oAppObject == null)
            {
                throw new ApplicationException("AppObject cannot be null for an application that supports user sync.");
            }

            oRC =  m_oAppObject.RemoteDataAccess;

			// bAnyUpdatesFailed starts true, so an exception caught below leaves it set and the
			// status keeps the error it was given. It is cleared only when the user sync succeeds
			// or is not needed.
			bool bAnyUpdatesFailed = true, bSyncEULAs = true;
	        LoginStatus status = LoginStatus.SystemError;
            DateTime ServerLastUpdate = new DateTime();

            if (null != m_oAppObject)
            {
                m_oLogWriter = new LogUtility(m_oAppObject.AppPath, USER_SYNC_FILENAME, false);
            }


            LogUserSyncMessage("=---------------- BEGIN ----------------=");
            LogUserSyncMessage(string.Format("Getting timestamps for user {0}", userin.UserName));

            // The two user timestamps are compared for equality, not order, so a change on either
            // side triggers a sync.
            DateTime LocalLastUpdate = oDA.GetUserLastUpdate(userin.UserName);
            ReturnCodes webStatus = oRC.GetUserLastUpdate(ref ServerLastUpdate, progress);
            
            // FillUserClass runs only after the timestamp call succeeds; a failure in either call
            // sends the method to the local login branch at the end.
            if(webStatus == ReturnCodes.Success)
                webStatus = oRC.FillUserClass();

	        if(webStatus == ReturnCodes.Success && !m_bSkipSync)
            {
				// Equal user timestamps mark the favorites data as current before anything is
				// synced.
				if(LocalLastUpdate == ServerLastUpdate)
					userin.IsFavoriteLocalDataUpToDate = true;
			    if (null != m_oAppObject)
			    {
				    m_oLogWriter = new LogUtility(m_oAppObject.AppPath, USER_SYNC_FILENAME, false);
			    }

				LogUserSyncMessage("=---------------- BEGIN ----------------=");
                LogUserSyncMessage("Checking for user updates");

		        try
		        {
		            // Verify local password sync logged on before sync to ensure user is configured correctly for local access.
		            bSyncEULAs = oDA.VerifyLocalUserPasswordSync(userin.UserName, userin.Password, userin.Salt, userin.HashedPassword);

		            //Check times to see if we have to read this at all
		            DateTime LocalQuotePrintHeaderLastUpdate = oDA.GetUserQuotePrintHeaderLastUpdate(userin.UserName);
		            // A server quote print header newer than the local one forces the user sync;
		            // an older one does not.
		            DateTime ServerQuotePrintHeaderLastUpdate = oRC.GetUserQuotePrintHeaderLastUpdate();
		            DateTime LocalLastMsgOfTheDayUpdated = oDA.GetLastMsgOfTheDayUpdated(userin.UserID);
		            DateTime ServerLastMsgOfTheDayUpdated = oRC.GetLastMsgOfTheDayUpdated(userin.UserID);

		            // Null when the server check failed, and empty when no extra table is both
		            // newer and allowed; in either case no extra table sync runs.
		            TableSynchronizationCollection dtTableSynchronizationData = GetTableSynchronizationData();

		            // Any one of these differences means there is work to do. When none holds, the
		            // user, the message of the day and the extra tables are all current, and the
		            // else branch reports Success.
		            if (LocalLastUpdate != ServerLastUpdate ||
                        !bSyncEULAs ||
		                LocalLastMsgOfTheDayUpdated != ServerLastMsgOfTheDayUpdated ||
		                ServerQuotePrintHeaderLastUpdate > LocalQuotePrintHeaderLastUpdate ||
		                (dtTableSynchronizationData != null && dtTableSynchronizationData.Count > 0))
		            {
						// Only a user timestamp, EULA or print header difference needs the full
						// user sync; a change limited to the message of the day or to extra tables
						// skips it.
						if(LocalLastUpdate != ServerLastUpdate ||
                            !bSyncEULAs ||
		                    ServerQuotePrintHeaderLastUpdate > LocalQuotePrintHeaderLastUpdate)
						{
							LogUserSyncMessage("Starting user synchronization");

							Progress.SetText(progress, AuthenticateResources.Strings.StatusSyncingLocalAndRemote);

							try
							{				    
							    oDA.ClearCache();
								// Returns false on a failed step without throwing. The two
								// exceptions caught below are thrown by the sync itself.
								if(GetUserFromServerAndUpdateLocal(userin, progress, backgroundSyncSupported)) //do this first
								    bAnyUpdatesFailed = false;
								else
								    LogUserSyncMessage("Error Syncing local and remote user entries");

							}
							catch (LocalSynchronizationBusinessLogic.NoClientsForUserException)
							{
								// These two exceptions become statuses and are not rethrown.
								// bAnyUpdatesFailed stays true, so the status is not replaced by
								// Success later.
								status = LoginStatus.NoClients;
								LogUserSyncMessage("ERROR : No clients for the user");
							}
							catch (LocalSynchronizationBusinessLogic.LocalDatabaseCorruptException)
							{
								status = LoginStatus.LocalDatabaseCorrupt;
								LogUserSyncMessage("ERROR : The local database is corrupt");
							}
							catch (System.Exception ex)
							{
								// Any other exception is written to the sync log one line at a
								// time and then rethrown; the outer finally still writes the END
								// marker.
								foreach (var exLine in ex.ToString().Split(new [] { Environment.NewLine }, StringSplitOptions.None))
								{
									LogUserSyncMessage(exLine);
								}
								throw;
							}
							finally
							{
								if (bAnyUpdatesFailed)
									LogUserSyncMessage("There were errors. User synchronization failed");
								else
									LogUserSyncMessage("User synchronization completed successfully");
							}
						}
						else
						{
							LogUserSyncMessage("User synchronization is not required");
							bAnyUpdatesFailed = false;
						}

						// The message of the day is synced only when its timestamps differ and the
						// configuration enables it. A failure there is logged but does not change
						// bAnyUpdatesFailed.
						if (LocalLastMsgOfTheDayUpdated != ServerLastMsgOfTheDayUpdated)
						{							
	                        //sync motd
							if(m_oAppObject.AppConfig.MessageOfTheDay)
							{
								LogUserSyncMessage("Synchronizing Message of the Day");

								Progress.SetText(progress, AuthenticateResources.Strings.StatusSyncingMotD);								
																
	                            if (GetMOTDFromServerAndUpdateLocal(userin, ServerLastMsgOfTheDayUpdated))
	                                bAnyUpdatesFailed = bAnyUpdatesFailed;
                                else 
		                            LogUserSyncMessage("Error Syncing Message of the Day");
							}
							else
							{
								bAnyUpdatesFailed = bAnyUpdatesFailed;
							}
	                    }

                        if (dtTableSynchronizationData != null && dtTableSynchronizationData.Count > 0)
                        {
                            // A failed extra table sync marks the run as failed. An exception from
                            // it is not caught here and leaves the method after the END marker.
                            bAnyUpdatesFailed |= !SynchronizeAdditionalTables(userin, progress, dtTableSynchronizationData);
                        }

							// Set the user status to Success if there were no timestamp mismatch problems, or if those problems were only for motd, and no update error occurred.
						if (!bAnyUpdatesFailed)
							status = LoginStatus.Success;
	                }
					else //no updates really required!!
					{
					    LogUserSyncMessage("User synchronization is not required" + Environment.NewLine);
						Progress.SetText(progress, AuthenticateResources.Strings.StatusNoSyncNeeded);
						status = LoginStatus.Success;
	                }
                    // Upload to server dirty quotes if allowed by the config.
                    if (allowQuoteUploadForApp &&
                        m_oAppObject.AppConfig.ForceQuoteSynchronizationOnLogin &&
                        !userin.Manufacturer)
                    {
                        // Runs after the sync steps whatever their result, as long as no exception
                        // left the try block, and only for non-manufacturer users when both the
                        // caller and the configuration allow it.
                        List<Guid> dirtyQuotes = oDA.GetDirtyQuotes(1, true, Guid.Empty);
                        if (dirtyQuotes.Count > 0)
                        {
                            Progress.SetText(progress, AuthenticateResources.Strings.StatusDirtyQuoteUploadStarted);
                            LogUserSyncMessage("Starting upload of dirty quotes");
                        }
                        // The counter is shown one-based, so with three quotes the progress reads
                        // 1 of 3, 2 of 3, then 3 of 3.
                        for (UInt16 i = 0; i < dirtyQuotes.Count; i++)
                        {
                            Progress.SetText(progress, String.Format(AuthenticateResources.Strings.StatusUploadingQuote, (i + 1), dirtyQuotes.Count));
                            List<string> uploadMsgs = new List<string>();

                        
                            // A new uploader for each quote, wired to BeforeQuoteUpload and
                            // AfterQuoteUpload so programming points can act around each upload.
                            UploadQuoteToServerShared quoteUpload = new UploadQuoteToServerShared(oDA, null, oRC, userin, BeforeQuoteUpload, AfterQuoteUpload);
                            Guid currentDirtyQuoteID = dirtyQuotes[i];

                            // A quote that cannot be locked is skipped with a progress note. A
                            // locked quote is always unlocked in the finally, even if the upload
                            // throws.
                            bool isLocked = oDA.LockQuoteExclusive(currentDirtyQuoteID, userin.UserID);
                            if (isLocked == false)
                            {
                                Progress.SetText(progress, AuthenticateResources.Strings.StatusUnableToLockQuote);
                            }
                            else
                            {
                                try
                                {
                                    quoteUpload.UploadQuoteToServer(dirtyQuotes[i], true, ref uploadMsgs, m_oAppObject.AppConfig, false);
                                }
                                finally
                                {
                                    oDA.UnlockQuote(currentDirtyQuoteID, userin.UserID);
                                }
                                
                                // Every message the upload collected is shown and is also logged
                                // as an error line.
                                foreach (String sMessage in uploadMsgs)
                                {
                                    Progress.SetText(progress, sMessage);
                                    LogUserSyncMessage("Upload quote Error: " + sMessage);
                                }
                            }
                        }
                    }
                }
		        finally
		        {
					LogUserSyncMessage("=----------------  END  ----------------=\r\n");
		        }

	            // Only a full Success stamps today as the last server login. NoClients, a corrupt
	            // database or a failed step leave the old date, so the local day limit keeps
	            // counting from it.
	            if (status == LoginStatus.Success)
	            {
	                oDA.UpdateUserLastServerLoginTime(userin.UserID, DateTime.Today);
	            }
            }
	        else
	        {
	            // Reached when the server timestamps could not be read or SkipSync is set; no data
	            // is synced and the status is Success.
	            LogUserSyncMessage("Login Locally.\r\n");
				Progress.SetText(progress, AuthenticateResources.Strings.StatusLoginLocally);

				status = LoginStatus.Success;
	        }

            return status;
        }

        /// <summary>
        /// Lets the programming points accept or refuse a quote before upload; when none are
        /// configured, every quote goes ahead.
        /// </summary>
        private bool BeforeQuoteUpload(clsQuotation quote)
        {
            if (m_oProgrammingPoints != null)
            {
                return m_oProgrammingPoints.BeforeQuoteUpload(quote, m_oAppObject);
            }

            return true;
        }
        /// <summary>
        /// Same hook after the upload; with no programming points it reports true.
        /// </summary>
        private bool AfterQuoteUpload(clsQuotation quote)
        {

            if (m_oProgrammingPoints != null)
            {
                return m_oProgrammingPoints.AfterQuoteUpload(quote, m_oAppObject);
            }

            return true;
        }
        #endregion

        #region SyncAllInternalUsers
        /// <summary>
        /// Copies shared data from the server into the local database, then all users, in one pass
        /// over a single connection. The shared data covers security groups, preferences, report
        /// settings, category data and deferred conversions. Each failed step ORs its flag into the
        /// result and the run goes on, but users are added only when no step failed. Its messages
        /// go through LogUserSyncMessage, so they are written only if SyncronizeUser has already
        /// created the log writer.
        /// </summary>
        public clsAuthenticate.SyncAllInternalUsersExitCodes SyncAllInternalUsers()
        {
            if (oRDASQL == null)
            {
                return SyncAllInternalUsersExitCodes.NoRemoteDataAccessSQL;
            }
            DbConnection conn = null;
            SyncAllInternalUsersExitCodes eUpdateExitCode = SyncAllInternalUsersExitCodes.Success;
            bool bSyncError = false;

            try
            {
                ClientsList oClientData = new ClientsList();
                ArrayList oUserData = new ArrayList();
                GroupList oSecurityGroupsData = new GroupList();
                NameGUIDList oLicensedApplicationsData = new NameGUIDList();
                DiscountCodeList oDiscountCodeData = new DiscountCodeList();
                TrainingAreaList oTrainingAreaData = new TrainingAreaList();

                ZALDETIA.CommonLibrary.ReportAssociations oReportAssociations = new ZALDETIA.CommonLibrary.ReportAssociations();
                List<AccessoryManagementInformation> oAccessoryManagementList = new List<AccessoryManagementInformation>();
                string sClientsToReportsXml = string.Empty;
                
                


                // One connection serves every write below; the finally closes it whether the run
                // ends normally or through an exception.
                conn = oDA.GetDBConnection();
                

                LogUserSyncMessage("Checking for SecurityGroups to sync");
                oSecurityGroupsData = oRDASQL.GetAllGroups();
                if (oSecurityGroupsData != null && oSecurityGroupsData.Count > 0)
                {
                    LogUserSyncMessage("Syncing SecurityGroups records");
                }
                // The groups are saved even when the server returned none; the count check above
                // only decides whether the log line is written.
                if (!oDA.AddUserGroups(oSecurityGroupsData, Guid.Empty, conn))
                {
                    bSyncError = true;
                    eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateSecurityGroupsFailed;
                    m_sErrorMessage = "Failed to add/update security groups in local database";
                    LogUserSyncMessage(m_sErrorMessage);
                }

                LogUserSyncMessage("Checking for GlobalPreferences to sync");
                ArrayList oPreferencesGlobalChanges = GetPreferencesGlobalChangesForSync();
                // An empty preferences list counts as a download failure, so a server with no
                // configurator preferences always sets GetGlobalPreferencesChangesFailed.
                if (oPreferencesGlobalChanges != null && oPreferencesGlobalChanges.Count > 0)
                {
                    LogUserSyncMessage("Syncing GlobalPreferences records");
                    Dictionary<Guid, Dictionary<Int32, string>> ConfigIDTranslatedPreferences;
                    Dictionary<Guid, Dictionary<Int32, string>> ConfigIDTranslatedGlobalChanges;
                    // Translations are fetched only for configurators whose server dates are newer
                    // than the saved ones; see GetTranslatedPreferencesGlobalChangesInternal.
                    GetTranslatedPreferencesGlobalChangesInternal(oPreferencesGlobalChanges, out ConfigIDTranslatedPreferences, out ConfigIDTranslatedGlobalChanges);

                    if (!oDA.AddPreferencesGlobalChanges(oPreferencesGlobalChanges, conn, ConfigIDTranslatedPreferences, ConfigIDTranslatedGlobalChanges))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateGlobalPreferencesChangesFailed;
                        m_sErrorMessage = "Failed to add/update global preferences changes in local database";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }
                else
                {
                    bSyncError = true;
                    eUpdateExitCode |= SyncAllInternalUsersExitCodes.GetGlobalPreferencesChangesFailed;
                    m_sErrorMessage = "Failed to get the preferences and global changes XML documents from the server";
                    LogUserSyncMessage(m_sErrorMessage);
                }

                LogUserSyncMessage("Checking for ClientsToReports xml to sync");
                sClientsToReportsXml = oRDASQL.GetClientsToReports(Guid.Empty);
                // A null or empty XML string is treated as a failed download.
                if (!string.IsNullOrEmpty(sClientsToReportsXml))
                {
                    LogUserSyncMessage("Syncing ClientsToReports xml");
                    if (!oDA.AddClientToReports(sClientsToReportsXml, Guid.Empty, conn))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateClientsToReportsFailed;
                        m_sErrorMessage = "Failed to add client to reports in the local database";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }
                else
                {
                    bSyncError = true;
                    eUpdateExitCode |= SyncAllInternalUsersExitCodes.GetClientsToReportsFailed;
                    m_sErrorMessage = "Failed to download the reports to clients collection from the server";
                    LogUserSyncMessage(m_sErrorMessage);
                }

                LogUserSyncMessage("Checking for ClientsToReportsAssociation xml to sync");
                string sReportingAssociationXml = string.Empty;
                sReportingAssociationXml = oRDASQL.GetClientsToReportsAssociationSetting();
                // The XML is loaded into the collection before the check, so an empty setting
                // shows up as a count of zero and is reported as a failed download.
                oReportAssociations.LoadSerialization(sReportingAssociationXml);
                if (oReportAssociations != null && oReportAssociations.Count > 0)
                {
                    LogUserSyncMessage("Syncing ClientsToReportsAssociation records");

                    if (!oDA.UpdateReportAssociationSetting(oReportAssociations))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateReportingAssociationSettingFailed;
                        m_sErrorMessage = "Failed to update the reporting association setting in the local database";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }
                else
                {
                    bSyncError = true;
                    eUpdateExitCode |= SyncAllInternalUsersExitCodes.GetReportingAssociationSettingFailed;
                    m_sErrorMessage = "Failed to download the reporting association setting from the server";
                    LogUserSyncMessage(m_sErrorMessage);
                }

                //do this for all categories in this method at this time
                LoginSynchronizationCategories FullCategoriesToSynchronize = oRDASQL.GetLoginSynchronizationCategories(true, true, false, 0);

                if((FullCategoriesToSynchronize & LoginSynchronizationCategories.AccessoryManagement) != 0)
                {
                    LogUserSyncMessage("Loading AccessoryManagementList to sync");
                    oAccessoryManagementList = oRDASQL.GetAccessoryManagement();
                    if (oAccessoryManagementList != null && oAccessoryManagementList.Count > 0)
                    {
                        LogUserSyncMessage("Syncing AccessoryManagementList records");
                        if (!oDA.AddAccessoryManagementList(oAccessoryManagementList, conn))
                        {
                            bSyncError = true;
                            eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateAccessoryManagementRecordsFailed;
                            m_sErrorMessage = "Failed to add all of the accessory management records to the local database";
                            LogUserSyncMessage(m_sErrorMessage);
                        }
                    }
                }
                if((FullCategoriesToSynchronize & LoginSynchronizationCategories.DiscountCodes) != 0)
                {
                    LogUserSyncMessage("Loading DiscountCodes to sync");
                    oDiscountCodeData = oRDASQL.GetDiscountCodes();
                    if (oDiscountCodeData != null && oDiscountCodeData.Count > 0)
                    {
                        LogUserSyncMessage("Syncing DiscountCodes records");
                        if (!oDA.AddDiscountCodes(oDiscountCodeData, conn))
                        {
                            bSyncError = true;
                            eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateDiscountCodesFailed;
                            m_sErrorMessage = "Failed to add discount codes to the local database";
                            LogUserSyncMessage(m_sErrorMessage);
                        }
                    }
                }
                if((FullCategoriesToSynchronize & LoginSynchronizationCategories.Licenses) != 0)
                {
                    LogUserSyncMessage("Loading Licenses to sync");
                    oLicensedApplicationsData = oRDASQL.GetLicensedApplications();
                }
                // The save runs on the initial empty list when the Licenses category is off,
                // which the count check then skips.
                if (oLicensedApplicationsData != null && oLicensedApplicationsData.Count > 0)
                {
                    if (!oDA.SaveLicensedApplications(oLicensedApplicationsData, conn))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateLicensedApplicationsFailed;
                        m_sErrorMessage = "Failed to add licensed applications to the local database";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }

                // As with licenses, the list starts empty, so a category that is switched off
                // leaves nothing to save.
                ShippingBranchList oShippingBranches = new ShippingBranchList();
                if((FullCategoriesToSynchronize & LoginSynchronizationCategories.ShippingBranch) != 0)
                {
                    LogUserSyncMessage("Syncing ShippingBranches records");
                    oShippingBranches = oRDASQL.GetShippingBranches();
                }
                if (oShippingBranches != null && oShippingBranches.Count > 0)
                {
                    if (!oDA.AddShippingBranches(oShippingBranches, conn))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateShippingBranches;
                        m_sErrorMessage = "Failed to add shipping branches to the local database";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }
                if((FullCategoriesToSynchronize & LoginSynchronizationCategories.TrainingData) != 0)
                {
                    LogUserSyncMessage("Loading TrainingData to sync");
                    oTrainingAreaData = oRDASQL.GetTrainingDataCombined();
                }
                if(oTrainingAreaData != null && oTrainingAreaData.Count > 0)
                {
                    if(!oDA.AddTrainingData(oTrainingAreaData, conn))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateTrainingDataFailed;
                        m_sErrorMessage = "Failed to add training data to the local database";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }

                //retrieve and save the deferred conversion data
                LogUserSyncMessage("Loading DeferredConversionData to sync");
                // Deferred conversion data is not gated by a category, and it is saved without the
                // shared connection.
                DeferredConversionDataList dConversionDataList = new DeferredConversionDataList();
                dConversionDataList = oRDASQL.GetDeferredConversionData();
                if ((dConversionDataList != null) && (dConversionDataList.Count > 0))
                {
                    if (!oDA.SaveDeferredConversionData(dConversionDataList))
                    {
                        bSyncError = true;
                        eUpdateExitCode |= SyncAllInternalUsersExitCodes.AddUpdateDeferredConversionDataFailed;
                        m_sErrorMessage = "Failed to save the deferred conversion data to the local database.";
                        LogUserSyncMessage(m_sErrorMessage);
                    }
                }

                // Users are added only when every step above succeeded. Each user that is added
                // gets today as their last server login, so they pass AuthenticateUser's day limit
                // on this machine.
                if (!bSyncError)
                {
                    LogUserSyncMessage("Syncing AllUsers and updating LastServer login time");
                    List<clsUser> usersList = new List<clsUser>(oRDASQL.GetAllUsersForSync());
                    foreach (clsUser user in usersList)
                    {
                        if (oDA.AddUser(user, conn, false))
                        {
                            oDA.UpdateUserLastServerLoginTime(user.UserID, DateTime.Today);
                        }
                    }
                }
            }
            catch (LocalSynchronizationBusinessLogic.NoClientsForUserException)
            {
                // Sets its flag and ends the run; the steps after the one that threw are not done.
                eUpdateExitCode |= SyncAllInternalUsersExitCodes.NoClientsForUsersException;
            }
            catch (System.Exception e)
            {
                // Other exceptions are written to Error.log and reported as UnknownException. The
                // log goes in the application folder, or next to the executing assembly when there
                // is no application object.
                LogUtility LogWriter;
                if (null != m_oAppObject)
                {
                    LogWriter = new LogUtility(m_oAppObject.AppPath, "Error.log", false);
                }
                else
                {
                    LogWriter = new LogUtility(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Error.log", false);
                }
                LogWriter.PostMessage(e.Message, e.Source, e.StackTrace);
                eUpdateExitCode |= SyncAllInternalUsersExitCodes.UnknownException;
            }
            finally
            {
                oDA.CloseDBConnection(conn);
            }

            return eUpdateExitCode;
        }

        /// <summary>
        /// Turns the server's parallel arrays into one PreferencesGlobalChanges item per
        /// configurator that has preferences, global changes or global changes series text. Index i
        /// of every array belongs to configurator g[i], so every array must be at least as long as
        /// g. The two LCID arrays are not per configurator: every item gets the same two arrays.
        /// </summary>
        private ArrayList GetPreferencesGlobalChangesForSync()
        {
            ArrayList ReturnList = new ArrayList();

            Guid[] g = null;
            string[] preferences = null, globalChanges = null, globalChangesSeries = null;
            DateTime[] preferencesLastUpdated = null, globalChangesLastUpdated = null, globalChangesSeriesLastUpdated = null;
            int[] preferencesLCIDs = null, globalChangesLCIDs = null;

            oRDASQL.GetPreferencesGlobalChangesTranslation(out g, out preferences, out globalChanges, out globalChangesSeries, out preferencesLastUpdated, out globalChangesLastUpdated, out globalChangesSeriesLastUpdated, out preferencesLCIDs, out globalChangesLCIDs);
            Boolean HasData;
            for (int i = 0; i < g.Length; i++)
            {
                HasData = false;
                string _p = preferences[i];
                if (!string.IsNullOrEmpty(_p))
                {
                    HasData = true;
                }
                string _g = globalChanges[i];
                if (!string.IsNullOrEmpty(_g))
                {
                    HasData = true;
                }
                string _gs = globalChangesSeries[i];
                if (!string.IsNullOrEmpty(_gs))
                {
                    HasData = true;
                }
                // A configurator whose three texts are all null or empty gives no item, so it is
                // neither saved nor translated.
                if (HasData)
                {
                    PreferencesGlobalChanges item = new PreferencesGlobalChanges();
                    item.ConfiguratorID = g[i];
                    item.Preferences = _p;
                    item.GlobalChanges = _g;
                    item.GlobalChangesSeries = _gs;
                    item.PreferencesLastUpdated = preferencesLastUpdated[i];
                    item.GlobalChangesLastUpdated = globalChangesLastUpdated[i];
                    item.GlobalChangesSeriesLastUpdated = globalChangesSeriesLastUpdated[i];
                    item.PreferencesLCIDs = preferencesLCIDs;
                    item.GlobalChangesLCIDs = globalChangesLCIDs;
                    ReturnList.Add(item);
                }
            }

            return ReturnList;
            
        }
        #endregion
        #region GetUserFromServerAndUpdateLocal
        /// <summary>
        /// Runs the per-user sync steps in a fixed order on one connection and returns true only if
        /// none failed. Groups come first because they may set bSkipClientSync, which then turns
        /// off the client-based steps. The category steps use the categories fetched midway. The
        /// final local user update, the orphan cleanup and the client sync date are each done only
        /// when everything before them succeeded.
        /// </summary>
        bool GetUserFromServerAndUpdateLocal(clsUser userin, CommonLibrary.IASIProgressCallback2 progress, bool backgroundSyncSupported)
        {
            DbConnection syncConnection = null;
            LocalSynchronizationBusinessLogic oLocalSynchronizationBusinessLogic = null;
            // New background options are made for every sync, so categories queued by an earlier
            // run are dropped. The steps below may queue categories here instead of syncing them
            // now.
            LocalSyncThreadOptions = new LocalSynchronizationThreadOptions();
            LocalSyncThreadOptions.ResetSyncOptions(backgroundSyncSupported);

            try
            {
                bool bAnyUpdatesFailed = false;
                ClientsList dtClientInfo = new ClientsList();
                
                bool bSkipClientSync = false;

              syncConnection = oDA.GetDBConnection();

              oLocalSynchronizationBusinessLogic = new LocalSynchronizationBusinessLogic(userin, oRC, oDA, m_oAppObject.AppConfig, syncConnection, m_oLogWriter);

              // Each step returns false on failure, with its text in m_sErrorMessage. The text is
              // shown when not empty and is logged, and the remaining steps still run.
              if (!oLocalSynchronizationBusinessLogic.SyncGroups(ref m_sErrorMessage, ref bSkipClientSync))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);                    
                }
                if (!oLocalSynchronizationBusinessLogic.SyncPreferencesGlobalChanges(ref m_sErrorMessage, m_oAppObject.AppConfig.EnableConfiguratorPreferencesHashcodeLogging))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);	                    
                }

                // When the group sync asked to skip client sync, the clients-to-reports step is
                // left out.
                if (!bSkipClientSync)
                {
                    if (!oLocalSynchronizationBusinessLogic.SyncClientsToReports(ref m_sErrorMessage))
                    {
                        bAnyUpdatesFailed = true;
                        if (!string.IsNullOrEmpty(m_sErrorMessage))
                        {
                            Progress.SetText(progress, m_sErrorMessage);
                        }
                        LogUserSyncMessage(m_sErrorMessage);                        
                    }	                                        
                }
                if (!oLocalSynchronizationBusinessLogic.SyncClientsToReportsAssociationSetting(ref m_sErrorMessage))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);                    
                }

				LogUserSyncMessage("Loading LoginSynchronizationCategories - we will sync all categories which have data in the remote database");
                LoginSynchronizationCategories syncCategories = 0;
                // A failed category lookup is not counted as a failure; the run falls back to
                // client synchronization alone.
                if( !oLocalSynchronizationBusinessLogic.GetLoginSynchronizationCategories(ref m_sErrorMessage, bSkipClientSync, false, null, ref syncCategories))
                {
                    syncCategories = LoginSynchronizationCategories.ClientSynchronization;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }

                if (!oLocalSynchronizationBusinessLogic.SyncAccessoryManagementList(ref m_sErrorMessage, syncCategories))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);                    
                }
                                
                if (!oLocalSynchronizationBusinessLogic.SyncDiscountCodes(ref m_sErrorMessage, syncCategories))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);                    
                }
                if (!oLocalSynchronizationBusinessLogic.SyncCustomerPriceItems(ref m_sErrorMessage, syncCategories))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }

                if (!oLocalSynchronizationBusinessLogic.SyncLicensedApplications(ref m_sErrorMessage, syncCategories))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);                    
                }
                if (!oLocalSynchronizationBusinessLogic.SyncShippingBranch(ref m_sErrorMessage, syncCategories))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                if (!oLocalSynchronizationBusinessLogic.SyncTrainingData(ref m_sErrorMessage, syncCategories))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);                    
                }
                if (!oLocalSynchronizationBusinessLogic.SyncDeferredConversions(ref m_sErrorMessage))
                {
                    bAnyUpdatesFailed = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }

                // The server's time is used as the sync date recorded below; the local clock is
                // used only when the server call fails.
                DateTime currentDate = DateTime.Now;
                if (oRC.GetServerTimeStamp(ref currentDate) != ReturnCodes.Success)
                {
                    currentDate = DateTime.Now;
                }

                if (!userin.Manufacturer)
                {
                    // Non-manufacturer users get the client, pricing and related steps. That
                    // method returns true on failure, so its result is ORed in.
                    bAnyUpdatesFailed |= PerformExternalUserSynchronization(bSkipClientSync, dtClientInfo, userin, syncCategories, syncConnection, oLocalSynchronizationBusinessLogic, progress);
                }

                // True when some categories were queued for the background thread. In that case
                // the local user is updated in that mode, the last client sync date is not written
                // here, and SetGeneralSyncOptions below passes the sync time to the background
                // options.
                bool localItemSyncOnly = LocalSyncThreadOptions != null && LocalSyncThreadOptions.HasDataToSync();

          
                if (!bAnyUpdatesFailed)
                {
                    bAnyUpdatesFailed = !oLocalSynchronizationBusinessLogic.UpdateLocalUser(localItemSyncOnly);
                }
                if (!bAnyUpdatesFailed && bSkipClientSync)	//if it wasn't processed delete orphaned records
                {
                    oDA.ClearOrphanedRecords(syncConnection);
                }
                // The client IDs recorded are the ones held in dtClientInfo after the external
                // sync, stamped with the server time.
                if (!bAnyUpdatesFailed && !localItemSyncOnly && !bSkipClientSync)
                {
                    oLocalSynchronizationBusinessLogic.UpdateLastClientSync(dtClientInfo.ConvertAll<Guid>((Clients c) => c.ClientID), currentDate);
                }

                if (localItemSyncOnly)
                {
                    // Passes the background options the user's last update, the sync time, whether
                    // clients were skipped and whether this part succeeded.
                    LocalSyncThreadOptions.SetGeneralSyncOptions(userin.LastUpdate, currentDate, bSkipClientSync, !bAnyUpdatesFailed);
                }

                
                return !bAnyUpdatesFailed;
            }
            catch (LocalSynchronizationBusinessLogic.NoClientsForUserException)
            {
                // These two are rethrown unchanged, so SyncronizeUser can turn them into NoClients
                // and LocalDatabaseCorrupt.
                throw;
            }
            catch (LocalSynchronizationBusinessLogic.LocalDatabaseCorruptException)
            {
                throw;
            }
            catch (System.Exception ex)
            {
                // Everything else is written to Error.log and rethrown wrapped as "Authenticate
                // Error", which SyncronizeUser logs line by line and rethrows.
                LogUtility LogWriter;
                if (null != m_oAppObject)
                {
                    LogWriter = new LogUtility(m_oAppObject.AppPath, "Error.log", false);
                }
                else
                {
                    LogWriter = new LogUtility(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Error.log", false);
                }
                LogWriter.PostMessage(ex.Message, ex.Source, ex.StackTrace);
                throw new System.Exception("Authenticate Error", ex);
            }
            finally
            {
                // Closed in every case, since the connection was opened inside the try.
                oDA.CloseDBConnection(syncConnection);
            }
        }

        /// <returns>A TableSynchronizationCollection containing the tables to synchronize</returns>
        private TableSynchronizationCollection GetTableSynchronizationData()
        {
            // Builds the list of extra tables whose server copy is newer than the local one, or
            // has no local entry, and that ValidateSynchronizationTable allows. It returns null
            // when the server call fails, when the server data is null, or when anything throws
            // (the error is logged). It returns an empty collection when no table qualifies.
            TableSynchronizationCollection tableSynchronizationCollection = null;

            try
            {
                LogUserSyncMessage("Checking for tables to synchronize");
                TableSynchronizationCollection serverTableSynchronizationData;
                ReturnCodes webstatus = oRC.GetTableSynchronizationData(out serverTableSynchronizationData);

                if (webstatus == ReturnCodes.Success && serverTableSynchronizationData != null)
                {
                    tableSynchronizationCollection = new TableSynchronizationCollection();
                    TableSynchronizationCollection localTableSynchronizationData = oDA.GetTableSynchronizationData();

                    foreach (var serverTableSynchronization in serverTableSynchronizationData.Values)
                    {
                        // A null local collection makes every server table count as new; otherwise
                        // a table is taken when its local entry is missing or has an earlier
                        // LastModified.
                        if (localTableSynchronizationData == null ||
                            !localTableSynchronizationData.ContainsKey(serverTableSynchronization.TableType) ||
                            localTableSynchronizationData[serverTableSynchronization.TableType].LastModified < serverTableSynchronizationData[serverTableSynchronization.TableType].LastModified)
                        {
                            if (this.ValidateSynchronizationTable(serverTableSynchronization))
                            {
                                tableSynchronizationCollection.Add(serverTableSynchronization);
                            }
                        }
                    }                                        
                }
            }
            catch (Exception e)
            {
                this.LogUserSyncMessage("An error occurred getting table synchronization data");
                this.LogUserSyncMessage(e);
            }

            return tableSynchronizationCollection;
        }

        /// <summary>
        /// Only LeadTimeCodes can be synced, and only when the configuration generates lead times
        /// locally; every other type, including Unknown and null, is refused.
        /// </summary>
        private bool ValidateSynchronizationTable(SynchronizationTable syncTable)
        {
            if (syncTable == null)
            {
                return false;
            }

            bool validationResult = false;

            switch (syncTable.TableType)
            {
                case LocalSynchronizationTableType.LeadTimeCodes:
                    validationResult = this.m_oAppObject.AppConfig.GenerateLeadTimesLocally;
                    break;
                case LocalSynchronizationTableType.Unknown:
                default:
                    break;
            }

            return validationResult;
        }
        #endregion
        #region SynchronizeAdditionalTables
        /// <summary>
        /// Syncs each table from GetTableSynchronizationData on its own connection, which the using
        /// block disposes. Returns true when there is nothing to sync or every table synced. A
        /// failed step moves on to the next table, while an exception is logged and rethrown.
        /// </summary>
        private bool SynchronizeAdditionalTables(clsUser userin, CommonLibrary.IASIProgressCallback2 progress, TableSynchronizationCollection syncTables)
        {
            try
            {
                Boolean HasAnError = false;
                if (syncTables != null && syncTables.Count > 0)
                {
                    this.LogUserSyncMessage("Synchronizing the additional tables.");

                    using (var syncConnection = oDA.GetDBConnection())
                    {
                        LocalSynchronizationBusinessLogic oLocalSynchronizationBusinessLogic =
                            new LocalSynchronizationBusinessLogic(
                                userin,
                                oRC,
                                oDA,
                                m_oAppObject.AppConfig,
                                syncConnection,
                                m_oLogWriter);


                        foreach (var syncTable in syncTables.Values)
                        {
                            // Only LeadTimeCodes has a sync step; other table types are passed
                            // over without a message.
                            switch (syncTable.TableType)
                            {
                                case LocalSynchronizationTableType.LeadTimeCodes:

                                    if (!oLocalSynchronizationBusinessLogic.SyncLeadTimeCodes(syncTable, ref m_sErrorMessage))
                                    {
                                        HasAnError = true;
                                        if (!string.IsNullOrEmpty(m_sErrorMessage))
                                        {
                                            Progress.SetText(progress, m_sErrorMessage);
                                        }
                                        LogUserSyncMessage(m_sErrorMessage);
                                    }

                                    break;

                                default:
                                    break;
                            }
                        }
                    }
                }
                return !HasAnError;
            }
            catch (Exception e)
            {
                LogUserSyncMessage("An error occurred synchronizing the additional tables.");
                LogUserSyncMessage(e);
                throw;
            }
        }
        #endregion

        #region Background Sync

        /// <summary>
        /// Logs that a category was handed to the background thread instead of being synced now;
        /// the text points to that thread's own log file.
        /// </summary>
        public void LogUserSyncMessageForBackground(String sCategory)
		{
			string sMessage = String.Format("{0} are syncing in the background thread.  Check the LocalSynchronization.log file.", sCategory);
            LogUserSyncMessage(sMessage);                        
		}

        /// <summary>
        /// Posts only when the writer exists and the text is not empty, so a step that fails
        /// without a message adds no log line.
        /// </summary>
        public void LogUserSyncMessage(string sMessage)
        {
            if (m_oLogWriter != null && !string.IsNullOrEmpty(sMessage))
            {
                m_oLogWriter.PostMessage(sMessage);
            }
        }

        /// <summary>
        /// Writes the whole exception through the writer; like text messages, it is dropped when
        /// there is no writer.
        /// </summary>
        public void LogUserSyncMessage(System.Exception e)
        {
            if (m_oLogWriter != null)
            {
                m_oLogWriter.PostMessage(e);
            }
        }
        #endregion

        #region External user synchronization

        /// <summary>
        /// Runs the non-manufacturer sync steps and returns IsClientGood, which becomes true when
        /// any step fails. Client step one fills oCD and the sync dates, then the category steps
        /// follow. Client step two runs unless clients are skipped, and the two-step company links
        /// need a run with no failure so far. After that, if nothing failed, each product vendor
        /// with its own client database gets the client and promotion steps against that database.
        /// </summary>
        private bool PerformExternalUserSynchronization(bool bSkipClientSync, ClientsList oCD, clsUser userin, LoginSynchronizationCategories CategoriesToSynchronize, DbConnection syncConnection, LocalSynchronizationBusinessLogic oLocalSynchronizationBusinessLogic, CommonLibrary.IASIProgressCallback2 progress)
        {
            // Filled by SyncPKVendors and used at the end to find the vendors that have their own
            // client database.
            PKVendorList oPKVendorList = new PKVendorList(0);
            DateTime tLastClientSyncDate = DateTime.MinValue;
            Dictionary<DateTime, List<Guid>> lastClientSyncDates;

            // A failed client step one is carried in IsClientGood from the start, and its own flag
            // also tells step two whether step one succeeded.
            bool ClientSyncFailed = PerformExternalUserClientSynchronizationStep1(bSkipClientSync, oCD, ref tLastClientSyncDate, null, oLocalSynchronizationBusinessLogic, out lastClientSyncDates, progress);
            bool IsClientGood = ClientSyncFailed;
            // Every category step below runs even after an earlier one failed. A failure shows its
            // message when the message is not empty, logs it and sets IsClientGood.
            if (!oLocalSynchronizationBusinessLogic.SyncProductTypes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncHeldItems(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);                
            }
            // The promotions helper also returns true on failure, so its result is ORed in.
            IsClientGood |= PerformExternalUserPromotionsSynchronization(CategoriesToSynchronize, null, oLocalSynchronizationBusinessLogic, progress);

            if (!oLocalSynchronizationBusinessLogic.SyncWarranties(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);                
            }
            if (!oLocalSynchronizationBusinessLogic.SyncWarrantyLengths(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);                
            }
		
            if (!oLocalSynchronizationBusinessLogic.SyncProjectQuestionsConfig(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncExcludedDates(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if(!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncClientTaxCodes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncDealerVendors(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncPKVendors(ref m_sErrorMessage, CategoriesToSynchronize, ref oPKVendorList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncWorkflowStatuses(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncWorkflowGrps(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            // This step, like the attribute sign-off disclaimer step further down, runs regardless
            // of the category flags.
            if (!oLocalSynchronizationBusinessLogic.SyncBrandEnvironmentInfoMarginSettings(ref m_sErrorMessage))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncDealerCustomerPaymentTerms(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
			// The tax code for billing, tax code group and tax code schedule steps use the last
			// client sync date from step one; when client sync is skipped it stays
			// DateTime.MinValue.
			if(!oLocalSynchronizationBusinessLogic.SyncTaxCodeForBilling(ref m_sErrorMessage, CategoriesToSynchronize, tLastClientSyncDate))
			{
				IsClientGood = true;
				if(!string.IsNullOrEmpty(m_sErrorMessage))
				{
					Progress.SetText(progress, m_sErrorMessage);
				}
				LogUserSyncMessage(m_sErrorMessage);
			}
            if (!oLocalSynchronizationBusinessLogic.SyncTaxCodeGroups(ref m_sErrorMessage, CategoriesToSynchronize, tLastClientSyncDate))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncTaxCodeSchedules(ref m_sErrorMessage, CategoriesToSynchronize, tLastClientSyncDate))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncShippingMethodsClass(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncShippingZonesClass(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncCenterpointViews(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncBusinessSegmentsClass(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncUserToBusinessSegmentsClass(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncOrderTypes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncPricingProfiles(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncWorkflowGroups(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            // License gate for the workflow unavailable dates step. A QSR user needs a CenterPoint
            // license entry, otherwise the ID stays -1 and the step is skipped; other user
            // contexts use 0. int.TryParse sets the ID to 0 when the value does not parse, so an
            // entry with an unreadable value still lets the step run with 0.
            int intLicenseID = -1;
            if (userin.UserContext == UserContexts.QSR)
            {
                if (userin.LicenseIDs[LicensedModules.CenterPoint.ToString()] != null)
                {
                    int.TryParse(userin.LicenseIDs[LicensedModules.CenterPoint.ToString()].Value, out intLicenseID);
                }
            }
            else
            {
                intLicenseID = 0;
            }
            if (intLicenseID > -1)
            {
                if (!oLocalSynchronizationBusinessLogic.SyncWorkflowUnavailableDates(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
            }
            if (!oLocalSynchronizationBusinessLogic.SyncLicenses(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncClientsToLicenses(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            // Same gate for the touch time steps, using the TouchTime license; an ID of -1 skips
            // all six steps together.
            intLicenseID = -1;
            if (userin.UserContext == UserContexts.QSR)
            {
                if (userin.LicenseIDs[LicensedModules.TouchTime.ToString()] != null)
                {
                    int.TryParse(userin.LicenseIDs[LicensedModules.TouchTime.ToString()].Value, out intLicenseID);
                }
            }
            else
            {
                intLicenseID = 0;
            }
            if (intLicenseID > -1)
            {
                if (!oLocalSynchronizationBusinessLogic.SyncTouchTimes(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                if (!oLocalSynchronizationBusinessLogic.SyncTouchTimeComponents(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                if (!oLocalSynchronizationBusinessLogic.SyncTouchTimeServices(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                if (!oLocalSynchronizationBusinessLogic.SyncTouchTimeProblems(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                if (!oLocalSynchronizationBusinessLogic.SyncTouchTimeRelationships(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                if (!oLocalSynchronizationBusinessLogic.SyncTouchTimePricing(ref m_sErrorMessage, CategoriesToSynchronize, intLicenseID))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
            }
            if (!oLocalSynchronizationBusinessLogic.SyncCustomLineTypes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncReasonCodes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncResponsibilityCodes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncClientNoteTypes(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncCustomSetupCharges(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncQuoteHeaderExpandableFields(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncUserQuotePrintHeaders(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!oLocalSynchronizationBusinessLogic.SyncGlobalSettings(ref m_sErrorMessage, CategoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            //--------------product tree overlay category-----------------
			if(!oLocalSynchronizationBusinessLogic.SyncProductTreeImageOverlayData(CategoriesToSynchronize,ref m_sErrorMessage))
			{
				IsClientGood = true;
				if(!string.IsNullOrEmpty(m_sErrorMessage))
				{
					Progress.SetText(progress, m_sErrorMessage);
				}
				LogUserSyncMessage(m_sErrorMessage);
			}
			//----------------------installation method--------------------
            if(m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.TaskVsBOMVendor)
            {
                if (!oLocalSynchronizationBusinessLogic.SyncInstallationCategories(ref m_sErrorMessage, CategoriesToSynchronize, null))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
            }
			if(!oLocalSynchronizationBusinessLogic.SyncAttributeSignOffDisclaimer(ref m_sErrorMessage))
			{
				IsClientGood = true;
				if(!string.IsNullOrEmpty(m_sErrorMessage))
				{
					Progress.SetText(progress, m_sErrorMessage);
				}
				LogUserSyncMessage(m_sErrorMessage);
			}
            if (!oLocalSynchronizationBusinessLogic.SyncABTests(CategoriesToSynchronize, ref m_sErrorMessage))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
            }

            // The manufacturer test here reads the application object's user, not the userin
            // passed in.
            if (m_oAppObject.AppConfig.UseTouchQuoteForWindowsApplication && !m_oAppObject.User.Manufacturer)
            {
                if (!oLocalSynchronizationBusinessLogic.SyncTouchQuoteForWindowsOSData(ref m_sErrorMessage))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
            }

            // Step two also returns true on failure. Its result is kept in ClientSyncFailed for
            // the background options and in IsClientGood for the return value. With
            // allowBackgroundSync true here, it may queue favorites and templates for the
            // background thread.
            if (!bSkipClientSync)
            {
                ClientSyncFailed |= PerformExternalUserClientSynchronizationStep2(oCD, userin, tLastClientSyncDate, CategoriesToSynchronize, null, oLocalSynchronizationBusinessLogic, lastClientSyncDates, progress, true, !ClientSyncFailed);
                IsClientGood |= ClientSyncFailed;
            }

            // Two-step company links are synced only when every step so far succeeded.
            if (!IsClientGood)
            {
                if (!oLocalSynchronizationBusinessLogic.SyncUsersToTwoStepCompanies(ref m_sErrorMessage, CategoriesToSynchronize, oCD))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
            }

            if (LocalSyncThreadOptions != null)
            {
                // The background options get the client dates from step one, which are null when
                // client sync was skipped, and whether client sync succeeded.
                LocalSyncThreadOptions.SetClientSyncOptions(lastClientSyncDates, !ClientSyncFailed);
            }

           
            // Vendor databases are synced only after the main database ran with no failure, and
            // only when SyncPKVendors returned vendors.
            if (!IsClientGood && oPKVendorList != null && oPKVendorList.Count > 0)
            {
                bool PKVendorsWithClientDB = oPKVendorList.Exists(new Predicate<PKVendor>(pkv => pkv.UsesClientDatabase == true));
                if(PKVendorsWithClientDB)
                {
                    LogUserSyncMessage("Syncing PK Vendor Client Databases - PKVendors were previously loaded");

                    List<PKVendor> PKVendors = oPKVendorList.FindAll(new Predicate<PKVendor>(pkv => pkv.UsesClientDatabase == true));
                    foreach (PKVendor v in PKVendors)
                    {
                        LocalDataAccess.clsDataAccess vendorDataAccess = null;
                        LoginSynchronizationCategories vendorSyncCategories = 0;
                        DbConnection vendorSyncConnection = null;
                        string sMessage = "Connecting to PKVendor database";

                        if (v != null && v.BackendName != null)
                        {
                            sMessage = sMessage + " for vendor : " + v.BackendName;
                        }
                        LogUserSyncMessage(sMessage);

                        // Opens the vendor's own data access and connection; when either is
                        // missing, the vendor is logged and skipped. An error while opening throws
                        // out of this method and ends the vendor loop.
                        if (GetPkVendorDataFields(v, out vendorDataAccess, out vendorSyncConnection))
                        {
                            // The using block disposes the vendor connection after that vendor's
                            // steps.
                            using (vendorSyncConnection)
                            {
                                LocalSynchronizationBusinessLogic oLocalVendorSynchronizationBusinessLogic = new
                                    LocalSynchronizationBusinessLogic(userin, oRC, vendorDataAccess, m_oAppObject.AppConfig, vendorSyncConnection, m_oLogWriter);
                                
                                LogUserSyncMessage("Getting LoginSynchronizationCategories for vendor");

                                // As for the main database, a failed category lookup falls back to
                                // client synchronization and is not counted as a failure.
                                if( !oLocalVendorSynchronizationBusinessLogic.GetLoginSynchronizationCategories(ref m_sErrorMessage, bSkipClientSync, false, v, ref vendorSyncCategories))
                                {
                                    vendorSyncCategories = LoginSynchronizationCategories.ClientSynchronization;
                                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                                    {
                                        Progress.SetText(progress, m_sErrorMessage);
                                    }
                                    LogUserSyncMessage(m_sErrorMessage);
                                }

								DateTime localBookEffectiveDate = DateTime.MinValue;
								ClientsList vendorClients = new ClientsList();

								Dictionary<DateTime, List<Guid>> lastClientSyncDatesForADB;
												
								// Step one runs for every vendor. Once any failure has been
								// recorded, the promotion and step two calls are skipped for this
								// vendor and for all later ones.
								bool IsClientInstallerGood = PerformExternalUserClientSynchronizationStep1(bSkipClientSync, vendorClients, ref localBookEffectiveDate, v, oLocalVendorSynchronizationBusinessLogic, out lastClientSyncDatesForADB, progress);
								IsClientGood |= IsClientInstallerGood;

								if (!IsClientGood)
								{
									IsClientGood |= PerformExternalUserPromotionsSynchronization(vendorSyncCategories, v, oLocalVendorSynchronizationBusinessLogic, progress);
								}


								if (!bSkipClientSync && !IsClientGood)
								{
									// Background sync is off for vendors, so favorites and
									// templates are not queued; with a vendor set, step two stops
									// after its first four steps.
									IsClientGood |= PerformExternalUserClientSynchronizationStep2(vendorClients, userin, localBookEffectiveDate, vendorSyncCategories, v, oLocalVendorSynchronizationBusinessLogic, lastClientSyncDatesForADB, progress, false, !IsClientInstallerGood);
								}
							}
                        }
                        else
                        {
                            LogUserSyncMessage(String.Format("Error loading {0} data fields", v.BackendName));
                        }
                    }
                }
            }
            return IsClientGood;
        }

        /// <summary>
        /// Returns true on failure. With client sync on, SyncClients fills clientsList, the last
        /// client sync date and the client IDs grouped by sync date. With it off, the main database
        /// (vendor null) syncs only the user-to-client links, and a vendor does nothing.
        /// lastClientSyncDates stays null whenever SyncClients is not called.
        /// </summary>
        private bool PerformExternalUserClientSynchronizationStep1(bool skipClientSync, ClientsList clientsList, ref DateTime lastClientSyncDate, PKVendor vendor, LocalSynchronizationBusinessLogic localSynchronizationBusinessLogic, out Dictionary<DateTime, List<Guid>> lastClientSyncDates, CommonLibrary.IASIProgressCallback2 progress)
        {
            bool IsClientGood = false;
            lastClientSyncDates = null;

            if (!skipClientSync)
            {
				if (!localSynchronizationBusinessLogic.SyncClients(ref m_sErrorMessage, ref clientsList, vendor, ref lastClientSyncDate, out lastClientSyncDates))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage("ERROR Syncing Clients : " + m_sErrorMessage);
                
                }
            }
            else if (vendor == null)
            {
                if (!localSynchronizationBusinessLogic.SyncUsersToClients(ref m_sErrorMessage))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage("ERROR Syncing UsersToClients: " + m_sErrorMessage);
                }
            }
            return IsClientGood;
        }

        /// <summary>
        /// Runs both promotion steps even when the first fails, and returns true if either failed.
        /// </summary>
        private bool PerformExternalUserPromotionsSynchronization(LoginSynchronizationCategories categoriesToSynchronize, PKVendor vendor, LocalSynchronizationBusinessLogic localSynchronizationBusinessLogic, CommonLibrary.IASIProgressCallback2 progress)
        {
            bool IsClientGood = false;

            if (!localSynchronizationBusinessLogic.SyncPromotions(ref m_sErrorMessage, categoriesToSynchronize, vendor))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncPromotionDiscounts(ref m_sErrorMessage, categoriesToSynchronize, vendor))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }

            return IsClientGood;
        }

        /// <summary>
        /// Returns true when any step failed. The first four steps run for every database. With a
        /// vendor, the method returns after them, so the client, pay term, sales rep, price book,
        /// favorites, templates and installation steps that follow touch only the main database.
        /// </summary>
        private bool PerformExternalUserClientSynchronizationStep2(ClientsList clientsList, clsUser userin, DateTime lastClientSyncDate, LoginSynchronizationCategories categoriesToSynchronize, PKVendor vendor, LocalSynchronizationBusinessLogic localSynchronizationBusinessLogic, Dictionary<DateTime, List<Guid>> lastClientSyncDates, CommonLibrary.IASIProgressCallback2 progress, bool allowBackgroundSync, bool clientSyncStep1Successful)
        {
            bool IsClientGood = false;

            if (!localSynchronizationBusinessLogic.SyncDiscounts(ref m_sErrorMessage, categoriesToSynchronize, vendor))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncUserDiscounts(ref m_sErrorMessage, categoriesToSynchronize, clientsList, vendor))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncPromotionsForClient(ref m_sErrorMessage, categoriesToSynchronize, clientsList, vendor))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncPromotionDiscountOverridesForClients(ref m_sErrorMessage, categoriesToSynchronize, clientsList, vendor))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            // Vendor databases stop here.
            if (vendor != null) { return IsClientGood; }
            if (!localSynchronizationBusinessLogic.SyncTwoStepCompany(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncPayTerms(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
			if(!localSynchronizationBusinessLogic.SyncTaxCodeForBillingList(ref m_sErrorMessage, categoriesToSynchronize, lastClientSyncDate))
			{
				IsClientGood = true;
				if(!string.IsNullOrEmpty(m_sErrorMessage))
				{
					Progress.SetText(progress, m_sErrorMessage);
				}
				LogUserSyncMessage(m_sErrorMessage);
			}
            if (!localSynchronizationBusinessLogic.SyncClientsPayTerms(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncSalesRep(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncClientsSalesRep(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncClientInstallers(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncClientDisclaimersForUser(ref m_sErrorMessage, categoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncClientNotes(ref m_sErrorMessage, categoriesToSynchronize))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncPriceBooks(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            if (!localSynchronizationBusinessLogic.SyncBrandVersionFilterRule(ref m_sErrorMessage, categoriesToSynchronize, clientsList))
            {
                IsClientGood = true;
                if (!string.IsNullOrEmpty(m_sErrorMessage))
                {
                    Progress.SetText(progress, m_sErrorMessage);
                }
                LogUserSyncMessage(m_sErrorMessage);
            }
            // Favorites are queued for the background thread when this is allowed and supported.
            // Otherwise they are synced now, and success marks the user's favorites as current.
            if ((categoriesToSynchronize & LoginSynchronizationCategories.MyFavorites) != 0)
            {
				if(allowBackgroundSync && LocalSyncThreadOptions != null && LocalSyncThreadOptions.BackgroundSyncSupported)
				{
					LogUserSyncMessageForBackground("Favorites");
					LocalSyncThreadOptions.AddSynchronizationCategory(LoginSynchronizationCategories.MyFavorites);
				}
				else if (!localSynchronizationBusinessLogic.SyncMyFavorites(ref m_sErrorMessage, categoriesToSynchronize, null))
                {
                    IsClientGood = true;
                    if (!string.IsNullOrEmpty(m_sErrorMessage))
                    {
                        Progress.SetText(progress, m_sErrorMessage);
                    }
                    LogUserSyncMessage(m_sErrorMessage);
                }
                else
                {
                    userin.IsFavoriteLocalDataUpToDate = true;
                }
            }

            if ((categoriesToSynchronize & LoginSynchronizationCategories.Templates) != 0)
            {
                if (allowBackgroundSync && LocalSyncThreadOptions != null && LocalSyncThreadOptions.BackgroundSyncSupported)
                {
					LogUserSyncMessageForBackground("Templates");
                    LocalSyncThreadOptions.AddSynchronizationCategory(LoginSynchronizationCategories.Templates);
                }
                else
                {
                    // lastClientSyncDates groups client IDs by their last sync date. Templates are
                    // fetched once per group, and the first failing group stops the loop.
                    if (lastClientSyncDates.Keys.Count > 0)
                    {
                        LogUserSyncMessage("Preparing for Quote Templates syncing");
                    }
                    // A processing lock ID is taken for the quote download business logic and
                    // removed once the loop is done.
                    Guid lockID = clsDataAccess.ObtainProcessingLockID(oDA, null);
                    QuoteDownloadBusinessLogic oQuoteDownloadBO = new QuoteDownloadBusinessLogic(m_oAppObject.AppConfig, userin, oDA, lockID);
                    foreach (DateTime dtClient in lastClientSyncDates.Keys)
                    {
                        List<Guid> clientIDs = lastClientSyncDates[dtClient];
                        if (!localSynchronizationBusinessLogic.SyncTemplates(ref m_sErrorMessage, categoriesToSynchronize, oQuoteDownloadBO, dtClient, clientIDs, null))
                        {
                            IsClientGood = true;
                            if (!string.IsNullOrEmpty(m_sErrorMessage))
                            {
                                Progress.SetText(progress, m_sErrorMessage);
                            }
                            LogUserSyncMessage(m_sErrorMessage);
                            break;
                        }
                    }
                    clsDataAccess.RemoveProcessingLockID(lockID, oDA, null);
                }
            }
			// For the TaskVsClient method, installation categories are synced for the IDs of the
			// clients in clientsList.
			if(m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.TaskVsClient)
			{
                List<Guid> clientIDs = new List<Guid>();
                for (int i = 0; i < clientsList.Count; i++)
                {
                    clientIDs.Add(clientsList[i].ClientID);
                }

				if(!localSynchronizationBusinessLogic.SyncInstallationCategories(ref m_sErrorMessage, categoriesToSynchronize, clientIDs))
				{
					IsClientGood = true;
					if(!string.IsNullOrEmpty(m_sErrorMessage))
					{
						Progress.SetText(progress, m_sErrorMessage);
					}
					LogUserSyncMessage(m_sErrorMessage);
				}
            }
            // Sales territories are synced regardless of the category flags.
            if (! localSynchronizationBusinessLogic.SyncSalesTerritories(ref m_sErrorMessage))
		    {
			    IsClientGood = true;
			    if(! string.IsNullOrEmpty(m_sErrorMessage))
			    {
				    Progress.SetText(progress, m_sErrorMessage);
			    }
                LogUserSyncMessage(m_sErrorMessage);
		    }
            return IsClientGood;
        }


        #endregion

        #region Message of the Day
        /// <summary>
        /// Replaces the local messages of the day with the server's and records the server
        /// timestamp for the user. An empty list, or NoMessageOfTheDay, deletes all local messages.
        /// A non-empty list first removes the acknowledgements linked to the listed messages, then
        /// stores the list. The timestamp is written only after the list is stored, so a failure
        /// keeps the timestamps apart and the next sync tries again; any other server result
        /// returns false.
        /// </summary>
        bool GetMOTDFromServerAndUpdateLocal(clsUser userin, DateTime serverLastMsgOfTheDay)
        {
            bool bGet_MOTD_Succeeded = false;
            clsMessageOfTheDayList motdList = new clsMessageOfTheDayList();
            ReturnCodes webstatus = oRC.FillMessageOfTheDay(ref motdList);
            if (webstatus == ReturnCodes.Success)
            {
                if (motdList == null || motdList.Count == 0)
                {
                    bGet_MOTD_Succeeded = true;
                    oDA.DeleteMessageOfTheDay();
                    oDA.UpdateLastMsgOfTheDayUpdated(userin.UserID, serverLastMsgOfTheDay);
                }
                else
                {
                    oDA.DeleteUserToMOTDAcknowledgementsForUpdatedMOTDs(motdList);
                    if (oDA.AddMessageOfTheDay(motdList) &&
                        oDA.UpdateLastMsgOfTheDayUpdated(userin.UserID, serverLastMsgOfTheDay))
                    {
                        bGet_MOTD_Succeeded = true;
                    }
                }
            }
            else if (webstatus == ReturnCodes.NoMessageOfTheDay)
            {
                bGet_MOTD_Succeeded = true;
                oDA.DeleteMessageOfTheDay();
                oDA.UpdateLastMsgOfTheDayUpdated(userin.UserID, serverLastMsgOfTheDay);
            }

            return bGet_MOTD_Succeeded;
        }

        #endregion

		#region Sync MachineID
		/// <summary>
		/// Asks the server to confirm this machine's ID, sending the local ID, the machine name and
		/// a hash of the local database path. When the server answers with a different ID, that ID
		/// is stored locally and on the user. A failed call returns SystemError and leaves the
		/// local ID as it was.
		/// </summary>
		public LoginStatus SyncronizeMachineID(clsUser user, CommonLibrary.IASIProgressCallback2 callback)
		{
			LoginStatus status = LoginStatus.SystemError;
			Progress.SetText(callback, AuthenticateResources.Strings.StatusValidatingMachineID);
	        
			Guid RetGuid = Guid.Empty;
			Guid localMID = oDA.GetMID();

			AutoloaderLib.Shared.clsMachineInfo mInfo = new AutoloaderLib.Shared.clsMachineInfo();
			AutoloaderLib.Shared.MachineInfoFiller.GetComputerSystemInfo(mInfo);
			// Only a hash of the path string is sent, not the path itself.
			int _CenterpointDbPathHashCodeString = oDA.CenterpointDatabasePathHashCodeString.GetHashCode();

			if(oRC.DoAuthenticateMachineID(localMID, mInfo.MachineName, _CenterpointDbPathHashCodeString, out RetGuid, callback) == ReturnCodes.Success)
			{
				if(localMID != RetGuid)
				{
					Progress.SetText(callback, AuthenticateResources.Strings.StatusStoringMachineID);
					oDA.SetMID(RetGuid);
					user.MachineID = RetGuid;
				}

				status = LoginStatus.Success;
			}

			return status;
		}

        /// <summary>
        /// Sets fRet to AlreadyLoggedIn when another process of the same executable runs for the
        /// same Windows user; otherwise fRet is left as passed in. It first asks WMI for processes
        /// by module name and compares their full paths and owners. If anything there throws, it
        /// falls back to Process lookups by name, which compare only paths and do not check the
        /// owner.
        /// </summary>
        public static void IsAnotherSessionRunning(ref LoginStatus fRet)
        {
            //For multi session check, do it based on the executing applications

            string sExecutingFilePath = System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName;
            string sExecutingModuleName = System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName;
            bool bWin32Fails = false;
            //first check the user and process it belongs to
            try
            {
                string sExeNameLoweredCase = sExecutingFilePath.ToLower();
          
                string sDomainName;
                string sUserName;
                GetDomainAndUserName(out sDomainName, out sUserName);
                sDomainName = sDomainName.ToLower();
                sUserName = sUserName.ToLower();
                
                
                // Note: Process.GetProcessesByName gives the file name upto 15 character length.
                // so to compare the process accurately, use a query which returns exe path, domain, and user.
                string sQuery = "SELECT * FROM Win32_Process WHERE Name = '" + sExecutingModuleName.Replace("\\", "\\\\").Replace("'", "\\'") + "'";
                // The module name sits inside a WQL string literal, so backslashes are doubled and
                // single quotes escaped before the query is built.
                System.Management.ObjectQuery oQuery = new System.Management.ObjectQuery(sQuery);
                System.Management.ManagementObjectSearcher oSearcher = new System.Management.ManagementObjectSearcher(oQuery);

                System.Management.ManagementObjectCollection oCollection = oSearcher.Get();
                int iSessionCount = 0;
                foreach (System.Management.ManagementObject obj in oCollection)
                {
                    object oPath = obj.GetPropertyValue("ExecutablePath");
                    // Paths are compared lower-cased, so only differences in case are ignored.
                    if (oPath != null && oPath.ToString().ToLower() == sExeNameLoweredCase)
                    {
                        //executable path matches, we need to check for user domain now.
                        System.Management.ManagementBaseObject iInvokeMethod = obj.InvokeMethod("GetOwner", null, null);

                        // The owner's domain and user come from the WMI GetOwner method, and both
                        // must match, ignoring case.
                        if (sDomainName == iInvokeMethod.GetPropertyValue("Domain").ToString().ToLower() &&
                            sUserName == iInvokeMethod.GetPropertyValue("User").ToString().ToLower())
                        {
                            //session for the same application name and domain, user
                            iSessionCount = iSessionCount + 1;
                            if (iSessionCount > 1)	//one for current and one for the process triggering
                            {
                                break;
                            }
                        }
                    }
                }

                if (iSessionCount > 1)	//the check triggered due to that session
                {
                    fRet = LoginStatus.AlreadyLoggedIn;
                }
            }
            catch
            {
                // Any error in the WMI path, including one while reading an owner, sends the check
                // to the fallback, and a partial count is not used.
                bWin32Fails = true;
            }


            //if query fails go the old way
            if (bWin32Fails)
            {
                //Remove the extension to get the process name.
                sExecutingModuleName = sExecutingModuleName.Substring(0, sExecutingModuleName.LastIndexOf("."));
                // Process names carry no extension, and a name longer than 15 characters is cut to
                // its first 14. For "ReportingConsoleApp", the lookup uses "ReportingConso".
                Process[] p = Process.GetProcessesByName((sExecutingModuleName.Length > 15) ? sExecutingModuleName.Substring(0, 14) : sExecutingModuleName);

                //If there are more than one instance then the below indicates ParadigmPlus is open right now.
                if (p.Length > 1)
                {
                    int iSessionCount = 0;

                    //We have more than one session now, but these sessions must be for different applications
                    //but if the applications are same then return AlreadyLoggedIn

                    foreach (Process proc in p)
                    {
                        try
                        {
                            // Only processes started from the same file path count. The current
                            // process is one of them, so a count of two or more means another
                            // session.
                            if (proc.MainModule.FileName == sExecutingFilePath)
                            {
                                iSessionCount = iSessionCount + 1;
                            }
                        }
                        catch (System.ComponentModel.Win32Exception)
                        {
                            // A process whose main module cannot be read (other owner or other
                            // bitness) is not counted.
                        }
                    }
                    if (iSessionCount > 1)	//the check triggered due to that session
                    {
                        fRet = LoginStatus.AlreadyLoggedIn;
                    }
                }

                // This is a new check due to ParadigmPlus app changes
                // In this case we look to see if ParadigmPlus is open
                if (Process.GetProcessesByName("ParadigmPlus").Length > 1)
                {
                    // Also reports AlreadyLoggedIn when more than one process of that fixed name
                    // is running, whatever the current executable is.
                    fRet = LoginStatus.AlreadyLoggedIn;
                }
            }
        }
		#endregion
        /// <summary>
        /// Works out which configurators need fresh translations and fetches them from the server,
        /// one call per LCID. Server dates are indexed by ConfiguratorID, so a duplicate ID makes
        /// Dictionary.Add throw. A configurator is dropped when its locally saved date is on or
        /// after the server date: saved 7th against server 7th is skipped, while saved 5th against
        /// server 7th is fetched. Configurators with no saved date are always fetched, and
        /// preferences and global changes are decided separately.
        /// </summary>
        private void GetTranslatedPreferencesGlobalChangesInternal(ArrayList PGCList, out Dictionary<Guid, Dictionary<Int32, string>> ConfigIDTranslatedPreferences, out Dictionary<Guid, Dictionary<Int32, string>> ConfigIDTranslatedGlobalChanges)
        {
            Dictionary<Guid, Int32[]> tempPreferencesLCIDs = new Dictionary<Guid, Int32[]>();
            Dictionary<Guid, Int32[]> tempGlobalChangesLCIDs = new Dictionary<Guid, Int32[]>();

            Dictionary<Guid, DateTime> tempPreferencesLastUpdated = new Dictionary<Guid, DateTime>();
            Dictionary<Guid, DateTime> tempGlobalChangesLastUpdated = new Dictionary<Guid, DateTime>();

            PreferencesGlobalChanges PGC;

            for (Int32 j = 0; j < PGCList.Count; j++)
            {
                PGC = (PreferencesGlobalChanges)PGCList[j];
                tempPreferencesLCIDs.Add(PGC.ConfiguratorID, PGC.PreferencesLCIDs);
                tempGlobalChangesLCIDs.Add(PGC.ConfiguratorID, PGC.GlobalChangesLCIDs);
                tempPreferencesLastUpdated.Add(PGC.ConfiguratorID, PGC.PreferencesLastUpdated);
                tempGlobalChangesLastUpdated.Add(PGC.ConfiguratorID, PGC.GlobalChangesLastUpdated);
            }

            ConfigIDTranslatedPreferences = new Dictionary<Guid, Dictionary<int, string>>();
            ConfigIDTranslatedGlobalChanges = new Dictionary<Guid, Dictionary<int, string>>();

            Dictionary<Guid, DateTime> savedPreferencesLastUpdateDate = oDA.GetPrefsGlobalChangesLastUpdateDate(true);
            Dictionary<Guid, DateTime> savedGlobalChangesLastUpdateDate = oDA.GetPrefsGlobalChangesLastUpdateDate(false);

            Guid[] gNotNeededPreferences = new Guid[savedPreferencesLastUpdateDate.Count];
            int x = 0;
            foreach (Guid g in savedPreferencesLastUpdateDate.Keys)
            {
                if (tempPreferencesLastUpdated.ContainsKey(g))
                {
                    DateTime d = savedPreferencesLastUpdateDate[g];
                    // Marks the configurator as not needed when the saved copy is at least as new
                    // as the server's.
                    if (d.CompareTo(tempPreferencesLastUpdated[g]) >= 0)
                    {
                        gNotNeededPreferences[x] = g;
                    }
                }
                x++;
            }
            foreach (Guid g in gNotNeededPreferences)
            {
                tempPreferencesLastUpdated.Remove(g);
            }

            x = 0;
            gNotNeededPreferences = new Guid[savedGlobalChangesLastUpdateDate.Count];
            foreach (Guid g in savedGlobalChangesLastUpdateDate.Keys)
            {
                if (tempGlobalChangesLastUpdated.ContainsKey(g))
                {
                    DateTime d = savedGlobalChangesLastUpdateDate[g];
                    if (d.CompareTo(tempGlobalChangesLastUpdated[g]) >= 0)
                    {
                        gNotNeededPreferences[x] = g;
                    }
                }
                x++;
            }

            foreach (Guid g in gNotNeededPreferences)
            {
                tempGlobalChangesLastUpdated.Remove(g);
            }

            foreach (Guid g in tempPreferencesLastUpdated.Keys)
            {
                Dictionary<Int32, string> temp = new Dictionary<int, string>();
                // One server call per LCID. A missing translation is stored as an empty string, so
                // every LCID gets an entry.
                foreach (Int32 i in tempPreferencesLCIDs[g])
                {
                    string p = oRDASQL.GetTranslatedPrefsGlobalChanges(i, false, g);
                    if (string.IsNullOrEmpty(p))
                    {
                        temp.Add(i, string.Empty);
                    }
                    else
                    {
                        temp.Add(i, p);
                    }
                }
                // A configurator with an empty LCID array gets no entry in the result.
                if (temp.Count > 0)
                {
                    ConfigIDTranslatedPreferences.Add(g, temp);
                }
            }

            foreach (Guid g in tempGlobalChangesLastUpdated.Keys)
            {
                Dictionary<Int32, string> temp = new Dictionary<int, string>();
                foreach (Int32 i in tempGlobalChangesLCIDs[g])
                {
                    // Global changes are fetched with the flag set to true and preferences with
                    // false; otherwise this loop matches the one above.
                    string p = oRDASQL.GetTranslatedPrefsGlobalChanges(i, true, g);
                    if (string.IsNullOrEmpty(p))
                    {
                        temp.Add(i, string.Empty);
                    }
                    else
                    {
                        temp.Add(i, p);
                    }
                }
                if (temp.Count > 0)
                {
                    ConfigIDTranslatedGlobalChanges.Add(g, temp);
                }
            }
        }

        /// <summary>
        /// Checks that a vendor's database can be opened, then disposes the connection at once.
        /// Returns false when the vendor has no data access, and lets the exceptions of
        /// GetPkVendorDataFields through.
        /// </summary>
        public bool VerifyLocalPkVendorDatabase(PKVendor pkVendor)
        {
            bool bSuccess = false;
            ZALDETIA.LocalDataAccess.clsDataAccess vendorDataAccess = null;
            System.Data.Common.DbConnection vendorSyncConnection = null;
            try
            {
                bSuccess = this.GetPkVendorDataFields(pkVendor, out vendorDataAccess, out vendorSyncConnection);
            }
            finally
            {
                if (vendorSyncConnection != null) vendorSyncConnection.Dispose();
            }
            return bSuccess;
        }

        /// <summary>
        /// Opens the vendor's data access and a connection on it, and returns true only when both
        /// exist; the caller then owns the connection. A FileLoadException is rethrown as a plain
        /// Exception carrying only its message. Any other error disposes the connection if one was
        /// opened and becomes a LocalDatabaseCorruptException.
        /// </summary>
        private bool GetPkVendorDataFields(PKVendor pkVendor, out ZALDETIA.LocalDataAccess.clsDataAccess vendorDataAccess, out System.Data.Common.DbConnection vendorConnection)
        {
            vendorConnection = null;
            vendorDataAccess = null;
            try
            {
                vendorDataAccess = (ZALDETIA.LocalDataAccess.clsDataAccess)oDA.GetPKVendorDataAccess(pkVendor);
                if (vendorDataAccess != null)
                {
                    vendorConnection = vendorDataAccess.GetDBConnection();
                }
            }
            catch (System.IO.FileLoadException floe)
            {
                throw new System.Exception(floe.Message);
            }
            catch (System.Exception e)
            {
                if (vendorConnection != null)
                {
                    vendorConnection.Dispose();
                }
                throw new LocalSynchronizationBusinessLogic.LocalDatabaseCorruptException(e.Message, e);
            }

            return vendorDataAccess != null && vendorConnection != null;
        }

		#region Properties
		/// <summary>
		/// Reports m_bNetworkProblems, which AuthenticateUser clears at its start.
		/// </summary>
		public bool NetworkFailed
		{
			// You cannot call this until AFTER you call AuthenticateUser
			get{return m_bNetworkProblems;}
		}

        /// <summary>
        /// Write-only. Set it before SyncronizeUser to skip all syncing and get Success as a local
        /// login.
        /// </summary>
        public bool SkipSync
        {
            set { m_bSkipSync = value; }
        }

        /// <summary>
        /// Null until the first GetUserFromServerAndUpdateLocal call, which replaces it with new
        /// options each time; sync steps queue background categories on it.
        /// </summary>
        public LocalSynchronizationThreadOptions LocalSyncThreadOptions { get; private set; }
        #endregion
    }
}
