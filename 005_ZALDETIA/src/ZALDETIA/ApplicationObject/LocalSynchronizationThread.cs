using System;
using System.Collections.Generic;
using WeltaRia.DaltaRix;
using WeltaRia.Log;
using WeltaRia.WebCommon;

namespace ZALDETIA.ApplicationObject
{
    /// <summary>
    /// After a successful login user synchronization a thread is started in the application in order to synchronize categories of data that the user is able to synchronize.
    /// </summary>
    internal class LocalSynchronizationThread
	{
		#region Fields

        /// <summary>Synchronize up to ten errors are allowed in this thread before aborting.</summary>
        private const int c_iMaxErrorsAllowed = 10;
        /// <summary>Synchronize interval is set to five minutes.</summary>
        private const int c_iThreadInterval = 300000;
        /// <summary>Thread sychronize here.</summary>
        private string m_oLocker = "locker";
        /// <summary>The application object.</summary>
		private clsApplicationObject m_oAppObject;
        /// <summary>This thread object.</summary>
		private System.Threading.Thread m_oThread;
        /// <summary>Flag used to stop the thread.</summary>
        private bool m_bStopThread;
        /// <summary>The log utility.</summary>
		private LogUtility m_oLU;
        /// <summary>The path the application is running in.</summary>
		private string m_sAppPath;
        /// <summary>Indicator of whether the synchronization was successful.</summary>
        private bool m_bLocalSynchronizationComplete;
        /// <summary>Thread interval timer.</summary>
        private System.Timers.Timer m_oTimer;
        /// <summary>Thread interval ManualResetEvent.</summary>
        private System.Threading.ManualResetEvent m_eMRE;
        #endregion

		#region Constructors
        /// <summary>
        /// Constructs a new instance of LocalSynchronizationThread.
        /// </summary>
        /// <param name="appObject">The current application object.</param>
		public LocalSynchronizationThread(clsApplicationObject appObject)
		{
			// Cleared before the thread exists so readers polling LocalSynchronizationComplete see
			// false until a full pass of SyncData succeeds.
			LocalSynchronizationCompletePrivate = false;

            m_oAppObject = appObject;
			m_sAppPath = appObject.AppPath;
            m_oTimer = new System.Timers.Timer();
            m_oTimer.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedEvent);
            m_oTimer.Interval = c_iThreadInterval;
			// The timer stays off until Cycle enables it after a pass that did not finish; each
			// elapse then sets m_eMRE to release the wait.
			m_oTimer.Enabled = false;
			m_eMRE = new System.Threading.ManualResetEvent(false);
		}
        #endregion

        #region Methods
        /// <summary>
        /// Starts the thread.
        /// </summary>
        public void Start()
		{
			WriteMessage("Re/Starting Thread");

            // Restarting first joins any running cycle so two threads never sync the same options
            // at once; Stop blocks until that thread leaves its loop.
            if (m_oThread != null)
            {
                Stop();
            }
 
			m_bStopThread = false;
			m_oThread = new System.Threading.Thread(Cycle);
			m_oThread.Name = "LocalSynchronizationThread";

			// Set the threads culture to what this thread was started with in an effort to make it like application run with 
			// include the runtime culture for server applications.
			if (m_oThread.CurrentCulture != System.Threading.Thread.CurrentThread.CurrentCulture)
				m_oThread.CurrentCulture = System.Threading.Thread.CurrentThread.CurrentCulture;

			if (m_oThread.CurrentUICulture != System.Threading.Thread.CurrentThread.CurrentUICulture)
				m_oThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;
			
			// Reset on every start so a restart reports incomplete until its own pass succeeds.
			LocalSynchronizationCompletePrivate = false;
			m_oThread.Start();
		}

        /// <summary>
        /// Stops the thread.
        /// </summary>
        public void Stop()
        {
            WriteMessage("Stopping Thread");
            
            // The flag is set before m_eMRE.Set so a cycle woken from WaitOne sees the stop
            // request when it rechecks the loop condition.
            m_bStopThread = true;
			m_eMRE.Set();

            if (m_oThread != null)
            {
                WriteMessage("Performing join on thread");
                // Join waits for the current SyncData call to return, which can take as long as
                // the server and database calls inside it.
                m_oThread.Join();
                m_oThread = null;
                WriteMessage("Thread Stopped");
            }
        }

        /// <summary>
        /// Aborts the thread.
        /// </summary>
        public void Abort()
        {
            WriteMessage("Aborting Thread");

            // Unlike Stop this does not wait; the abort exception is raised inside the cycle, and
            // any exception from Abort itself is swallowed.
            m_bStopThread = true;
			m_eMRE.Set();

            if (m_oThread != null)
            {
                WriteMessage("Performing abort on thread");
                try
                {
                    m_oThread.Abort();
                }
                catch { }
            
                m_oThread = null;
                WriteMessage("Thread Aborted");
				WriteMessage("\t");
            }
        }
		#endregion

		#region Properties

		/// <summary>Flag to indicatie that local synchronization is complete.</summary>
		public bool LocalSynchronizationComplete
		{
			get
			{
				lock (m_oLocker)
				{
					return m_bLocalSynchronizationComplete;
				}
			}
		}
        /// <summary>Flag to indicatie that local synchronization is complete.</summary>
        private bool LocalSynchronizationCompletePrivate
        {
            get
            {
                lock (m_oLocker)
                {
                    return m_bLocalSynchronizationComplete;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_bLocalSynchronizationComplete = value;
                }
            }
        }
		#endregion

		#region Private Methods

		/// <summary>
        /// Main execution for the thread.
        /// </summary>
        private void Cycle()
        {
            // The log is created on the cycle thread, so messages written by Start before the
            // first cycle runs are dropped because m_oLU is still null.
            m_oLU = new LogUtility(m_sAppPath, "LocalSynchronization.log", false);
            WriteMessage(@"=---------------- BEGIN ----------------=");
            WriteMessage(string.Format("Local Synchronization Background Process started for user {0}", m_oAppObject.User.UserName));
            int iNumErrors = 0;
            while (!m_bStopThread)
            {
                try
                {
                    // While the network is down no attempt is made and no error is counted; the
                    // loop just waits another interval.
                    if (m_oAppObject.NetworkIsAvailable)
                    {
                        if (SyncData())
                        {
                            WriteMessage("Local Synchronization Background Process complete");
                            WriteMessage(@"=----------------  END  ----------------=");
							WriteMessage("\t");
                            LocalSynchronizationCompletePrivate = true;
                            // A successful pass ends the thread for good; it is only run again by
                            // calling Start.
                            m_bStopThread = true;
                        }
                    }
                }
                catch (Exception e)
                {
                    // The eleventh exception stops the thread: the count is incremented before the
                    // compare, so ten failures are tolerated.
                    if (++iNumErrors > c_iMaxErrorsAllowed)
                    {
                        m_bStopThread = true;
                    }
                    WriteMessage(e);

                }
                // Waits one timer interval (five minutes) before retrying; Reset re-arms the event
                // so the next WaitOne blocks again.
                if ((!m_bStopThread) && (!LocalSynchronizationCompletePrivate))
                {
                    m_oTimer.Enabled = true;
                    m_eMRE.WaitOne();
                    m_eMRE.Reset();
                }
            }
        }

        /// <summary>
        /// Synchronizes the user's data from a successful login synchronization.
        /// </summary>
        private bool SyncData()
        {
            // One local connection is shared by every category in this pass and disposed when the
            // pass ends, success or not.
            using (System.Data.Common.DbConnection conn = m_oAppObject.LocalDataAccess.GetDBConnection())
            {
                LocalSynchronizationBusinessLogic localSyncLogic = new LocalSynchronizationBusinessLogic(m_oAppObject.User, m_oAppObject.RemoteDataAccess, m_oAppObject.LocalDataAccess, m_oAppObject.AppConfig, conn);
                return SyncCategories(localSyncLogic, m_oAppObject.LocalSyncThreadOptions);
            }
        }

        /// <summary>
        /// Performs the synchronization for the categories that were enabled.
        /// </summary>
        private bool SyncCategories(LocalSynchronizationBusinessLogic localSyncLogic, LocalSynchronizationThreadOptions localSyncOptions)
        {
            string oErrorMsg = string.Empty;
            bool bError = false;

            // Templates needs to have client data sync performed for each user.
            if ((localSyncOptions.LocalSyncCategories & LoginSynchronizationCategories.Templates) != LoginSynchronizationCategories.None)
            {
                if (localSyncOptions.LastClientSyncDates.Keys.Count > 0)
                {
                    WriteMessage("Preparing for Quote Templates syncing");
                }

                // The processing lock ID is always released in the finally block, even when a
                // template sync throws.
                var iProcessListID = this.m_oAppObject.ObtainProcessingLockID();
                bool bError2 = false;
                try
                {
                    QuoteDownloadBusinessLogic qdob = new QuoteDownloadBusinessLogic(m_oAppObject.AppConfig, m_oAppObject.User, m_oAppObject.LocalDataAccess, iProcessListID);

                    // Each distinct last-sync date keeps its own client list, so templates sync
                    // once per date group; the first failure stops the remaining groups.
                    foreach (DateTime dt in localSyncOptions.LastClientSyncDates.Keys)
                    {
                        List<Guid> clientIDs = localSyncOptions.LastClientSyncDates[dt];

                        if (!localSyncLogic.SyncTemplates(ref oErrorMsg, localSyncOptions.LocalSyncCategories, qdob, dt, clientIDs, m_oLU))
                        {
                            bError = true;
                            bError2 = true;
                            WriteMessage(oErrorMsg);
                            break;
                        }
                    }
                }
                finally
                {
                    m_oAppObject.RemoveProcessingLockID(iProcessListID);
                }

                // If no error occurred...
                if (!bError2)
                {
                    // Templates are only removed from the pending categories when every date group
                    // succeeded, so a retry repeats all groups.
                    localSyncOptions.RemoveSynchronizationCategory(LoginSynchronizationCategories.Templates);
                }
            }

            // My Favorites have one client data sync performed after all data synchorinzation has completed.
            if ((localSyncOptions.LocalSyncCategories & LoginSynchronizationCategories.MyFavorites) != LoginSynchronizationCategories.None)
            {
                // Favourites run after templates and still run when templates failed; only a
                // successful favourites sync marks the user's favourite data current.
                if (localSyncLogic.SyncMyFavorites(ref oErrorMsg, localSyncOptions.LocalSyncCategories, m_oLU))
                {
                    localSyncOptions.RemoveSynchronizationCategory(LoginSynchronizationCategories.MyFavorites);
                    m_oAppObject.User.IsFavoriteLocalDataUpToDate = true;
                }
                else
                {
                    bError = true;
                    WriteMessage(oErrorMsg);
                }
            }

            // The last client sync dates advance only when the whole pass had no errors, the login
            // client sync succeeded and client sync was not skipped, so a failure keeps the old
            // dates for the next retry.
            if (!bError && localSyncOptions.LoginClientSyncSuccessful && !localSyncOptions.SkipClientSync)
            {
                localSyncLogic.UpdateLastClientSync(localSyncOptions.LastClientSyncDates, localSyncOptions.SyncStartTime);
            }

            // The user's last-updated date moves forward only on an error-free pass after a
            // successful login sync.
            if (!bError && localSyncOptions.LoginSyncSuccessful)
            {
                localSyncLogic.UpdateUserLastUpdated(localSyncOptions.UserLastUpdatedServerDate);
            }

            // False sends the cycle back to wait and retry with only the categories still pending.
            return !bError;
        }


		/// <summary>
		/// Reports a category as complete when there is nothing to sync for it: no app object, no
		/// options, background sync unsupported, or the category bit already cleared.
		/// </summary>
		public bool GetCompletedStatus( LoginSynchronizationCategories loginSynchronizationCategory )
		{
			return ( ( m_oAppObject == null ) || ( m_oAppObject.LocalSyncThreadOptions == null ) ||
				   ( ! m_oAppObject.LocalSyncThreadOptions.BackgroundSyncSupported  ) ||
				   ( ( m_oAppObject.LocalSyncThreadOptions.LocalSyncCategories & loginSynchronizationCategory ) == LoginSynchronizationCategories.None ) );
		}

        /// <summary>
        /// Event fired when the timer interval expires.
        /// </summary>
        /// <param name="source"></param>
        /// <param name="e"></param>
        private void OnTimedEvent(object source, System.Timers.ElapsedEventArgs e)
        {
            // Runs on a timer thread pool thread; it only releases the cycle and does no work
            // itself.
            m_eMRE.Set();
        }

        /// <summary>
        /// Used to write a message to the log file.
        /// </summary>
        /// <param name="Message">The message to log.</param>
        private void WriteMessage( string Message )
        {
            // Logging failures are swallowed so a log problem never ends the sync cycle.
            if( m_oLU != null )
            {
                try
                {
                    m_oLU.PostMessage(Message);
                }
				catch{}
            }
        }

        /// <summary>
        /// Used to write a message to the log file.
        /// </summary>
        /// <param name="error">The <see cref="Exception"/> to log.</param>
        private void WriteMessage(Exception error)
        {
            if (m_oLU != null)
            {
                try
				{
                	m_oLU.PostMessage(error);
				}
				catch{}
            }
        }
		#endregion
	}
}
