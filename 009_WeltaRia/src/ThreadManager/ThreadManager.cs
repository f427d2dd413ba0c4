/*
 * Builds, starts, stops and tears down the application's background workers, and passes their
 * events on through one set of public events. Initialize picks the message data access: remote SQL
 * for manufacturer users, otherwise a local wrapper plus a per-thread local access. Initialize
 * must run before CreateAllThreads, because CreateAllThreads uses the objects Initialize creates.
 * CreateAllThreads builds only the workers that configuration, user role and security checks call
 * for, and returns a flag set naming them. StartThreads starts each worker that was both created
 * and requested. The Stop and Abort methods detach handlers, dispose a worker and null its field,
 * so that every later call skips it.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.TerminalServer;
using WeltaRia.DaltaRix;
using static WeltaRia.DaltaRix.Messages;
using WeltaRia.TalbeNor;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;
using WeltaRia.FENMEROMaintenanceWatcher;

using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccessSQL;
using System;
using System.Collections.Generic;
using System.Threading;
using ZALDETIA.CallOldParadigm;

namespace WeltaRia.ThreadManager
{
    /// <summary>
    /// Manages the creation and maintenance of background threads for applications.
    /// </summary>
    /// <remarks>
    /// <p>
    /// This class is used to maintain a series of background working threads for the
    /// application.
    /// </p>
    /// 
    /// <p>
    /// <ul>Threads For Standard Applications</ul>
    /// <ul>Threads For Manufacturer Applications</ul>
    /// </p>    
    /// </remarks>
    class ThreadManager
    {
        /// <summary>
        /// Used only when an upload quote worker is built in CreateUploadQuoteThread.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Unit constants in milliseconds: SECOND is 1,000, MINUTE is 60,000 and HOUR is 3,600,000.
        /// Every interval handed to a worker in this class is in milliseconds.
        /// </summary>
        private static readonly int SECOND = 1000;
        private static readonly int MINUTE = 60000;
        private static readonly int HOUR = 3600000;

        /// <summary>
        /// Default intervals: 15,000 ms for the process-messages worker and 5,000 ms for the unread
        /// count worker. For manufacturer users with an active remoting config, CreateAllThreads
        /// raises both to 60,000 ms.
        /// </summary>
        private static readonly int ProcessThreadTime = 15 * SECOND;
        private static readonly int DownloadThreadTime = MINUTE;
        private static readonly int MessageCountThreadTime = 5 * SECOND;

        /// <summary>
        /// The performance data worker runs on a one-minute (60,000 ms) interval.
        /// </summary>
        private readonly int m_iPerformanceDataMS = MINUTE;
        /// <summary>
        /// 24 * 3,600,000 = 86,400,000 ms. It is passed to the delete-external-quotes worker
        /// alongside that worker's synchronization interval.
        /// </summary>
        private int m_iDeleteExternalQuotesThreadMS = 24 * HOUR;

        /// <summary>
        /// The delete-external-quotes worker raises this event directly. CreateAllThreads wraps the
        /// event's delegate value as it stands at that moment, so handlers must be attached before
        /// CreateAllThreads runs to be reached.
        /// </summary>
        public delegate void OnContactsChanged(object sender, EventArgs e);
        public event OnContactsChanged ContactsChanged;

        /// <summary>
        /// Wrapped into the delete-external-quotes worker in the same way as ContactsChanged, so
        /// its subscribers must also be attached before CreateAllThreads.
        /// </summary>
        public delegate void OnDownloadQuote(Guid gQuoteID, bool SuppressMessage, bool LoadAllLines, bool UseQuoteCache, bool suppressErrorMessage);
        public event OnDownloadQuote DownloadQuote;

        /// <summary>
        /// Raised through OnMessageCnt with the count reported by the unread message count worker.
        /// </summary>
        public delegate void OnMessageCount(int MessageCount);
        public event OnMessageCount MessageCount;

        /// <summary>
        /// Raised through MessageProcessed by three workers: process-messages, upload-quote and
        /// delete-external-quotes.
        /// </summary>
        public delegate void OnRecieveMessageHandler(bool RefreshLineItemControl, Guid QuoteID);
        public event OnRecieveMessageHandler RecieveMessage;

        /// <summary>
        /// Raised through CertifyMessage when the process-messages worker reports a certified
        /// message for a quote.
        /// </summary>
        public delegate void OnRecieveCertifiedMessage(Guid QuoteID);
        public event OnRecieveCertifiedMessage RecieveCertifiedMessage;

        /// <summary>
        /// Raised through OrderMessage when the process-messages worker reports an order
        /// acknowledgement.
        /// </summary>
        public delegate void OnRecieveOrderAck(Guid QuoteID);
        public event OnRecieveOrderAck RecieveOrderAckMessage;

        /// <summary>
        /// Forwarded through BatchModeSet from the process-messages worker.
        /// </summary>
        public delegate void OnSetMessageBatchMode(bool BatchOn);
        public event OnSetMessageBatchMode SetMessageBatchMode;

        /// <summary>
        /// Forwarded through FinishProjectFolderUpdateHandler with the code the process-messages
        /// worker supplies.
        /// </summary>
        public delegate void OnFinishProjectFolderUpdate(int ModeCode);
        public event OnFinishProjectFolderUpdate FinishProjectFolderUpdate;

        /// <summary>
        /// System object to sync external contacts with.
        /// </summary>
        public IContactSyncable ContactSyncObject { get; set; } = null;

        /// <summary>
        /// Worker fields stay null until CreateAllThreads (or CreateUploadQuoteThread) builds them.
        /// Their Stop or Abort method sets them back to null. Every method here null-checks them
        /// first, so a worker that was never created is silently skipped.
        /// </summary>
        private DownloadMessagesThread mtDownloadMessages;
        private PerformanceDataThread m_oPerformanceData;
        private ProcessMessageThread mtProcessMessages;
        private DisplayUnreadMessageCountThread mtDisplayUnreadMessageCount;
        private UploadQuoteThread mtUploadQuote;
        private CacheQuoteThread mtCache;
        private DeleteExternalQuotesThread mtDeleteExternalQuotes;
        private FENMEROMaintenanceWatcherThread m_tMaintenanceWatcher;

        /// <summary>
        /// The process-messages worker asks for a progress callback per quote through
        /// RetrieveDownloadProgress. It gets null when nothing is subscribed.
        /// </summary>
        public event RetrievesDownloadProgressCallback RetrieveDownloadProgressCallback;
        /// <summary>
        /// Raised through UpdateArchiveRestoreQuoteErrorMessage with the quote ID and error text
        /// from the process-messages worker.
        /// </summary>
        public event UpdateArchiveRestoreError UpdateArchiveRestoreError;

        /// <summary>
        /// Set in Initialize and shared by the process-messages and unread count workers. Exposed
        /// through MessageDataAccess and disposed in Dispose.
        /// </summary>
        private IMessagesDataAccess oMDA;
        /// <summary>
        /// Assigned only for non-manufacturer users, so it stays null for manufacturers and Dispose
        /// skips it.
        /// </summary>
        private clsDataAccess oLA;
        private string m_sAppPath;

        //PK Cache
        private ThreadController m_oConfiguratorCacheThread;

        /// <summary>
        /// Work object handed to the PK cache controller as its state argument. It is created in
        /// Initialize even when the cache thread is never built.
        /// </summary>
        private LoadConfiguratorPKCache m_oConfiguratorCache;
        /// <summary>
        /// Created on first use by GetConfiguratorCacheLog.
        /// </summary>
        private LogUtility m_oConfiguratorCacheLog;

        //Preloader
        private ThreadController m_oPreloadConfiguratorDataThread;

        /// <summary>
        /// State object for the preload controller, passed back into
        /// PreLoadConfiguratorData(ThreadController, object).
        /// </summary>
        private PreloadConfiguratorData m_oPreLoadConfiguratorData;
        /// <summary>
        /// Created on first use by GetPreLoadConfiguratorDataLog.
        /// </summary>
        private LogUtility m_oPreLoadConfiguratorDataLog;

        //Translations
        private ThreadController m_oLoadTranslationsDataThread;

        /// <summary>
        /// State object for the translations controller. Unlike the preload and cache controllers,
        /// that controller is built on every CreateAllThreads call.
        /// </summary>
        private LoadTranslationsData m_oLoadTranslationsData;
        /// <summary>
        /// Created on first use by GetLoadTranslationsDataLog.
        /// </summary>
        private LogUtility m_oLoadTranslationsDataLog;

        private clsApplicationObject oAppObject;

        /// <summary>
        /// Only stores its arguments. No data access, worker or controller exists until Initialize
        /// and CreateAllThreads run.
        /// </summary>
        public ThreadManager(clsApplicationObject AppObject,
                            AProgrammingPoints programmingPoints)
        {
            m_sAppPath = AppObject.AppPath;
            oAppObject = AppObject;
            m_oProgrammingPoints = programmingPoints;
            m_oConfiguratorCacheThread = null;
        }

        

        /// <summary>
        /// Chooses the message data access by user role and creates the three configurator work
        /// objects. CreateAllThreads depends on all of these being set.
        /// </summary>
        public void Initialize()
        {
            if (oAppObject.User.Manufacturer)
            {
                //Assign the access to the database
                oMDA = oAppObject.RemoteDataAccessSQL;
            }
            else
            {
                // Non-manufacturer users read messages through a wrapper around the application's
                // local data access.
                oMDA = new WeltaRia.DaltaRix.LocalDataAccess(oAppObject.LocalDataAccess);

                // CreateThreadLocalDataAccess must run before ThreadDataAccess is read, because
                // oLA takes the object this call creates. The process-messages worker later uses
                // oLA as its data access.
                oAppObject.CreateThreadLocalDataAccess();
                oLA = oAppObject.ThreadDataAccess;
            }

            m_oConfiguratorCache = new LoadConfiguratorPKCache(oAppObject);
            m_oPreLoadConfiguratorData = new PreloadConfiguratorData(oAppObject);
            m_oLoadTranslationsData = new LoadTranslationsData(oAppObject);
        }

        /// <summary>
        /// Creates the PK cache log on first call and reuses it afterwards. The controller's
        /// exception and finished handlers reach this as well as the start routine.
        /// </summary>
        private LogUtility GetConfiguratorCacheLog()
        {
            if (m_oConfiguratorCacheLog == null)
                m_oConfiguratorCacheLog = new LogUtility(m_sAppPath, "PKCache.log", false, 14);

            return m_oConfiguratorCacheLog;
        }

        /// <summary>
        /// Same lazy pattern as GetConfiguratorCacheLog, for the preload log file.
        /// </summary>
        private LogUtility GetPreLoadConfiguratorDataLog()
        {
            if (m_oPreLoadConfiguratorDataLog == null)
                m_oPreLoadConfiguratorDataLog = new LogUtility(m_sAppPath, "Preload.log", false, 14);

            return m_oPreLoadConfiguratorDataLog;
        }

        /// <summary>
        /// Builds each worker the current settings allow without starting it, and ORs its flag into
        /// the returned set. For example, a non-manufacturer user with only AutoUploadQuotes
        /// enabled and no security restrictions gets these flags: LoadTranslationsData,
        /// DownloadMessages, UploadQuotes, ProcessMessages, DisplayUnreadMessageCount and
        /// PerformanceData.
        /// </summary>
        public CenterpointBackgroundThreads CreateAllThreads()
        {

            CenterpointBackgroundThreads eStartedThreads = CenterpointBackgroundThreads.None;

            //Preload Thread
            //If we need to create the cache for configurator lookups then do so.
            if (oAppObject.AppConfig.PreLoadConfiguratorData)
            {
                // The controller calls PreLoadConfiguratorData(c, o) with
                // m_oPreLoadConfiguratorData as o. Its thread priority comes from configuration
                // rather than being fixed.
                m_oPreloadConfiguratorDataThread = new ThreadController(new ControlledThreadStart(this.PreLoadConfiguratorData), m_oPreLoadConfiguratorData);
                m_oPreloadConfiguratorDataThread.Exception += OnPreloadException;
                m_oPreloadConfiguratorDataThread.Finished += OnPreloadFinished;
                m_oPreloadConfiguratorDataThread.ThreadPriority = oAppObject.AppConfig.PreLoadConfiguratorDataThreadPriority;
                // The preload and translations threads run in a single-threaded apartment. The PK
                // cache controller sets no apartment state.
                m_oPreloadConfiguratorDataThread.ApartmentState = ApartmentState.STA;
                m_oPreloadConfiguratorDataThread.ThreadName = "Preload";
                // Copies the calling thread's culture so that formatting on the worker matches the
                // thread that created it.
                m_oPreloadConfiguratorDataThread.ThreadCulture = Thread.CurrentThread.CurrentCulture;
                m_oPreloadConfiguratorDataThread.IsBackground = true;
                eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.Preload;
            }

            //Load Translations
            m_oLoadTranslationsDataThread = new ThreadController(new ControlledThreadStart(this.LoadTranslationsData), m_oLoadTranslationsData);
            // The translations controller is built for every user and configuration, so its flag
            // is always in the returned set.
            m_oLoadTranslationsDataThread.Exception += OnLoadTranslationsException;
            m_oLoadTranslationsDataThread.Finished += OnLoadTranslationsFinished;
            m_oLoadTranslationsDataThread.ThreadPriority = ThreadPriority.BelowNormal;
            m_oLoadTranslationsDataThread.ApartmentState = ApartmentState.STA;
            m_oLoadTranslationsDataThread.ThreadName = "LoadTranslations";
            m_oLoadTranslationsDataThread.ThreadCulture = Thread.CurrentThread.CurrentCulture;
            m_oLoadTranslationsDataThread.IsBackground = true;
            eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.LoadTranslationsData;

            //PK Cache Thread
            //If we need to create the cache for configurator lookups then do so.
            bool bForceLoadAll = oAppObject.AppConfig.PreLoadConfiguratorData &&
                                            !string.IsNullOrWhiteSpace(oAppObject.User.PerformanceProfile);

            // The cache thread needs PKCacheEnabled, no catalog version filtering and no forced
            // full load. For example, with PreLoadConfiguratorData on and PerformanceProfile "A",
            // bForceLoadAll is true and no cache thread is built, even with PKCacheEnabled.
            if (oAppObject.AppConfig.PKCacheEnabled && !oAppObject.DataAccess.CatalogVersionFilteringRulesEnabled && !bForceLoadAll)
            {
                m_oConfiguratorCacheThread = new ThreadController(new ControlledThreadStart(this.StartCache), m_oConfiguratorCache);
                m_oConfiguratorCacheThread.Exception += OnCacheException;
                m_oConfiguratorCacheThread.Finished += OnCacheFinished;
                m_oConfiguratorCacheThread.ThreadPriority = ThreadPriority.BelowNormal;
                m_oConfiguratorCacheThread.ThreadName = "PKCache";
                m_oConfiguratorCacheThread.ThreadCulture = Thread.CurrentThread.CurrentCulture;
                m_oConfiguratorCacheThread.IsBackground = true;
                eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.PKCache;
            }

            // Defaults of 15,000 ms and 5,000 ms. Only the manufacturer-with-remoting branch below
            // changes them.
            int iprocSpeed = ProcessThreadTime;
            int iMsgCountTime = MessageCountThreadTime;
            ZALDETIA.IDataAccess.IDataAccess ProcessThreadDataAccess;

            if (oAppObject.User.Manufacturer)
            {
                ProcessThreadDataAccess = oAppObject.RemoteDataAccessSQL;
                // A manufacturer with an active remoting config slows both the processing and the
                // unread count workers to one minute.
                if (oAppObject.ActiveRemotingConfig != null)
                {
                    iprocSpeed = MINUTE;
                    iMsgCountTime = MINUTE;
                }
            }
            else
            {
                // Non-manufacturers process messages against the per-thread local access created
                // in Initialize.
                ProcessThreadDataAccess = oLA;

                //'Start the download thread.
                mtDownloadMessages = new DownloadMessagesThread(MINUTE, oAppObject, m_sAppPath);
                // The download worker is created for every non-manufacturer user, on a one-minute
                // interval. It must exist before the delete worker below, which receives it.
                eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.DownloadMessages;

                //Start the upload quote thread.
                if (oAppObject.AppConfig.AutoUploadQuotes)
                {
                    // Also sets up ContactSyncObject and the message handler. See
                    // CreateUploadQuoteThread.
                    CreateUploadQuoteThread();
                    eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.UploadQuotes;
                }

                //Start quote caching thread.
                if (oAppObject.AppConfig.AllowDataCaching && oAppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
                {
                    // Needs both the application-level caching switch and the local quote cache
                    // option.
                    mtCache = new CacheQuoteThread(oAppObject, oAppObject.LocalDataAccess);
                    eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.CacheQuotes;
                }


                //Start Delete Quote Thread
                if (oAppObject.AppConfig.DeleteExternalQuotesOnThread)
                {
                    // The first interval is the configured minutes times 60,000. For example, 30
                    // minutes gives 1,800,000 ms, and the int product only holds up to 35,791
                    // minutes. The download worker is passed in as well, so it must already be
                    // built.
                    mtDeleteExternalQuotes = new DeleteExternalQuotesThread(oAppObject.AppConfig.SynchronizeExternalUserDownloadedQuotesIntervalMinutes * MINUTE, m_sAppPath, true, oAppObject, m_iDeleteExternalQuotesThreadMS, mtDownloadMessages);
                    // Messages from this worker reach RecieveMessage through the same relay the
                    // process and upload workers use.
                    mtDeleteExternalQuotes.RecieveMessage += MessageProcessed;
                    // These two lines wrap this class's own events rather than relaying through a
                    // private method. The worker therefore calls whatever handlers were attached
                    // to ContactsChanged and DownloadQuote at this point.
                    mtDeleteExternalQuotes.ContactChanged += new DeleteExternalQuotesThread.OnContactChanged(ContactsChanged);
                    mtDeleteExternalQuotes.DownloadQuote += new DeleteExternalQuotesThread.OnDownloadQuote(DownloadQuote);
                    eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.DeleteLocalQuotes;
                }
            }

            // create the process messages thread           
            mtProcessMessages = new ProcessMessageThread(iprocSpeed, oMDA, ProcessThreadDataAccess, oAppObject, m_sAppPath);
            // The process-messages worker is created for every user. The handlers attached here
            // are removed again in DisposeProcessMessageThread.
            mtProcessMessages.RetrieveDownloadProgressCallback += RetrieveDownloadProgress;
            mtProcessMessages.SetMessageBatchMode += new ProcessMessageThread.OnSetMessageBatchMode(BatchModeSet);
            mtProcessMessages.FinishProjectFolderUpdate += new ProcessMessageThread.OnFinishProjectFolderUpdate(FinishProjectFolderUpdateHandler);
            mtProcessMessages.RecieveMessage += MessageProcessed;
            mtProcessMessages.RecieveCertifiedMessage += new ProcessMessageThread.OnRecieveCertifiedMessage(CertifyMessage);
            mtProcessMessages.RecieveOrderAckMessage += new ProcessMessageThread.OnRecieveOrderAck(OrderMessage);
            mtProcessMessages.UpdateArchiveRestoreQuoteError += UpdateArchiveRestoreQuoteErrorMessage;
            // ProcessMessages is always in the returned set. Manufacturers get it with the remote
            // SQL access, others with oLA.
            eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.ProcessMessages;

            // create the unread message count thread
            if (oAppObject.User.ValidateSecurity("HideMessaging") == false) 
            {
                // Built only when the user does not pass the HideMessaging security check. Its
                // interval may have been raised to one minute above.
                mtDisplayUnreadMessageCount = new DisplayUnreadMessageCountThread(iMsgCountTime, oMDA, oAppObject, m_sAppPath, Thread.CurrentThread.CurrentCulture);
                mtDisplayUnreadMessageCount.MessageCount += new DisplayUnreadMessageCountThread.OnMessageCount(OnMessageCnt);
                eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.DisplayUnreadMessageCount;
            }
            
            // All three conditions must hold: the shared app folder setting, forced terminal
            // services shutdown, and a current terminal session.
            if (oAppObject.AppConfig.UseSharedAppFolderForTerminalServices &&
                oAppObject.AppConfig.ForceTerminalServicesShutdown &&
                TerminalServer.IsTerminalSession())
            {
                // create maintenance watcher thread for FENMERO, needed because PQM will not exit thread when shutting down FENMERO
                m_tMaintenanceWatcher = new FENMEROMaintenanceWatcherThread(oAppObject.AppConfig);
                eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.TerminalServicesMaintenanceWatcher;
            }

            //start the performance thread.
            if (oAppObject.User.ValidateSecurity("TurnOffPerformanceData") == false)
            {
                // Skipped when the user passes the TurnOffPerformanceData security check.
                // AbortPerformanceDataThread and ForceRunPerformanceDataThread repeat that check.
                m_oPerformanceData = new PerformanceDataThread(m_iPerformanceDataMS, m_sAppPath, oAppObject);
                eStartedThreads = eStartedThreads | CenterpointBackgroundThreads.PerformanceData;
            }

            // Callers can pass this set, or any subset of it, straight to StartThreads.
            return eStartedThreads;
        }

        /// <summary>
        /// Starts only workers that exist and whose flag is in eThreadsToStart. A flag for a worker
        /// that was not created is ignored. The three controllers also skip starting when already
        /// Started, but plain workers have no such guard.
        /// </summary>
        public void StartThreads(CenterpointBackgroundThreads eThreadsToStart)
        {
            #region Pre-load
            //Configurator Preload.
            if (m_oPreloadConfiguratorDataThread != null && !m_oPreloadConfiguratorDataThread.Started)
            {
                // Flags are tested with a bitwise AND. For example, a mask holding ProcessMessages
                // and PKCache starts only those two, if they were created.
                if ((eThreadsToStart & CenterpointBackgroundThreads.Preload) != 0)
                    m_oPreloadConfiguratorDataThread.Start();
            }

            if (m_oConfiguratorCacheThread != null && !m_oConfiguratorCacheThread.Started)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.PKCache) != 0)
                    m_oConfiguratorCacheThread.Start();
            }
            #endregion


            // The download worker is started before the delete worker that was given a reference
            // to it.
            if (mtDownloadMessages != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.DownloadMessages) != 0)
                    mtDownloadMessages.Start();
            }

            if (mtUploadQuote != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.UploadQuotes) != 0)
                {
                    mtUploadQuote.Start();
                }
            }

            if (mtCache != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.CacheQuotes) != 0)
                {
                    mtCache.Start();
                }
            }

            if (mtDeleteExternalQuotes != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.DeleteLocalQuotes) != 0)
                {
                    mtDeleteExternalQuotes.Start();
                }
            }

            // Non-null whenever CreateAllThreads has run and no Stop or Abort has cleared it.
            if (mtProcessMessages != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.ProcessMessages) != 0)
                {
                    mtProcessMessages.Start();
                }
            }

            if (mtDisplayUnreadMessageCount != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.DisplayUnreadMessageCount) != 0)
                {
                    mtDisplayUnreadMessageCount.Start();
                }
            }

            if (m_tMaintenanceWatcher != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.TerminalServicesMaintenanceWatcher) != 0)
                {
                    m_tMaintenanceWatcher.Start();
                }
            }

            if (m_oPerformanceData != null)
            {
                if ((eThreadsToStart & CenterpointBackgroundThreads.PerformanceData) != 0)
                {
                    m_oPerformanceData.Start();
                }
            }

            //Start Translations Thread
            if (m_oLoadTranslationsDataThread != null && !m_oLoadTranslationsDataThread.Started)
            {
                // The translations controller is started last, after all message and quote
                // workers.
                if ((eThreadsToStart & CenterpointBackgroundThreads.LoadTranslationsData) != 0)
                    m_oLoadTranslationsDataThread.Start();
            }

        }

        /// <summary>
        /// Aborts every plain worker first, then the preload and cache controllers. Each Abort
        /// method tolerates a field that is already null. The translations controller is not
        /// touched here.
        /// </summary>
        public void AbortAllThreads()
        {
            AbortDownloadMessagesThread();
            AbortProcessMessageThread();
            AbortUploadQuoteThread();
            AbortDisplayUnreadMessageCountThread();
            AbortCacheQuoteThread();
            AbortPerformanceDataThread();
            AbortDeleteExternalQuotesThread();

            // AbortFENMEROMaintenanceWatcherThread repeats this null check itself.
            if (m_tMaintenanceWatcher != null)
            {
                AbortFENMEROMaintenanceWatcherThread();
            }

            // The controllers are aborted and their handlers removed, but their fields are not set
            // to null, unlike the worker fields.
            if (this.m_oPreloadConfiguratorDataThread != null)
            {
                this.m_oPreloadConfiguratorDataThread.Abort();
                this.m_oPreloadConfiguratorDataThread.Exception -= OnPreloadException;
                this.m_oPreloadConfiguratorDataThread.Finished -= OnPreloadFinished;
            }

            if (this.m_oConfiguratorCacheThread != null)
            {
                this.m_oConfiguratorCacheThread.Abort();
                this.m_oConfiguratorCacheThread.Exception -= OnCacheException;
                this.m_oConfiguratorCacheThread.Finished -= OnCacheFinished;
            }
        }

        /// <summary>
        /// Builds and starts a new upload worker for non-manufacturer users with AutoUploadQuotes
        /// on. It replaces whatever mtUploadQuote held without stopping it.
        /// </summary>
        public void CreateAndStartUploadQuoteThread()
        {
            if (!oAppObject.User.Manufacturer && oAppObject.AppConfig.AutoUploadQuotes)
            {
                CreateUploadQuoteThread();
                mtUploadQuote.Start();
            }
        }

        /// <summary>
        /// ContactSyncObject is copied only if it is set at this moment. Setting it later does not
        /// reach an existing worker.
        /// </summary>
        private void CreateUploadQuoteThread()
        {
            mtUploadQuote = new UploadQuoteThread(oAppObject, m_oProgrammingPoints, false);
            if (ContactSyncObject != null)
                mtUploadQuote.ContactSyncObject = ContactSyncObject;

            mtUploadQuote.RecieveMessage += MessageProcessed;
        }

        /// <summary>
        /// The Stop methods call Stop, then Dispose, then null the field. This lets a repeated
        /// call, or AbortAllThreads, skip the worker.
        /// </summary>
        public void StopDownloadMessagesThread()
        {
            if (mtDownloadMessages != null)
            {
                mtDownloadMessages.Stop();
                mtDownloadMessages.Dispose();
                mtDownloadMessages = null;
            }
        }

        /// <summary>
        /// The process-messages worker shares its teardown with AbortProcessMessageThread through
        /// DisposeProcessMessageThread.
        /// </summary>
        public void StopProcessMessageThread()
        {
            if (mtProcessMessages != null)
            {
                mtProcessMessages.Stop();
                DisposeProcessMessageThread();
            }
        }

        /// <summary>
        /// Removes each handler added in CreateAllThreads before disposing the worker. The caller
        /// must have checked mtProcessMessages for null.
        /// </summary>
        private void DisposeProcessMessageThread()
        {
            mtProcessMessages.RetrieveDownloadProgressCallback -= RetrieveDownloadProgress;
            mtProcessMessages.SetMessageBatchMode -= new ProcessMessageThread.OnSetMessageBatchMode(BatchModeSet);
            mtProcessMessages.FinishProjectFolderUpdate -= new ProcessMessageThread.OnFinishProjectFolderUpdate(FinishProjectFolderUpdateHandler);
            mtProcessMessages.RecieveMessage -= MessageProcessed;
            mtProcessMessages.RecieveCertifiedMessage -= new ProcessMessageThread.OnRecieveCertifiedMessage(CertifyMessage);
            mtProcessMessages.RecieveOrderAckMessage -= new ProcessMessageThread.OnRecieveOrderAck(OrderMessage);
            mtProcessMessages.UpdateArchiveRestoreQuoteError -= UpdateArchiveRestoreQuoteErrorMessage;

            mtProcessMessages.Dispose(); //Need to Dispose the OAClient object
            mtProcessMessages = null;
        }

        /// <summary>
        /// Shared teardown for the unread count worker. It assumes mtDisplayUnreadMessageCount is
        /// not null.
        /// </summary>
        private void DisposeDisplayUnreadMessageCountThread()
        {
            mtDisplayUnreadMessageCount.MessageCount -= new DisplayUnreadMessageCountThread.OnMessageCount(OnMessageCnt);

            mtDisplayUnreadMessageCount.Dispose(); //Need to Dispose the oMDA object
            mtDisplayUnreadMessageCount = null;
        }


        /// <summary>
        /// Stops the unread count worker, then releases it through
        /// DisposeDisplayUnreadMessageCountThread.
        /// </summary>
        public void StopDisplayUnreadMessageCountThread()
        {
            if (mtDisplayUnreadMessageCount != null)
            {
                mtDisplayUnreadMessageCount.Stop();
                DisposeDisplayUnreadMessageCountThread();
            }
        }

        /// <summary>
        /// The handler is removed before Stop, so anything the worker raises while stopping no
        /// longer reaches RecieveMessage.
        /// </summary>
        public void StopUploadQuoteThread()
        {
            if (mtUploadQuote != null)
            {
                mtUploadQuote.RecieveMessage -= MessageProcessed;
                mtUploadQuote.Stop();
                mtUploadQuote.Dispose();
                mtUploadQuote = null;
            }
        }

        /// <summary>
        /// Stops, disposes and clears the quote cache worker if it exists.
        /// </summary>
        public void StopCacheQuoteThread()
        {
            if (mtCache != null)
            {
                mtCache.Stop();
                mtCache.Dispose();
                mtCache = null;
            }
        }

        /// <summary>
        /// Stops, disposes and clears the maintenance watcher if it exists.
        /// </summary>
        public void StopFENMEROMaintenanceWatcherThread()
        {
            if (m_tMaintenanceWatcher != null)
            {
                m_tMaintenanceWatcher.Stop();
                m_tMaintenanceWatcher.Dispose();
                m_tMaintenanceWatcher = null;
            }
        }

        /// <summary>
        /// Acts only while DeleteExternalQuotesOnThread is still on. If the setting is off, the
        /// worker is left as it is.
        /// </summary>
        public void StopDeleteExternalQuotesThread()
        {
            if (oAppObject.AppConfig.DeleteExternalQuotesOnThread && mtDeleteExternalQuotes != null)
            {
                mtDeleteExternalQuotes.RecieveMessage -= MessageProcessed;
                mtDeleteExternalQuotes.ContactChanged -= new DeleteExternalQuotesThread.OnContactChanged(ContactsChanged);
                mtDeleteExternalQuotes.DownloadQuote -= new DeleteExternalQuotesThread.OnDownloadQuote(DownloadQuote);
                mtDeleteExternalQuotes.Stop();
                mtDeleteExternalQuotes.Dispose();
                mtDeleteExternalQuotes = null;
            }
        }

        /// <summary>
        /// The Abort methods mirror the Stop methods but call the worker's Abort instead of Stop.
        /// </summary>
        public void AbortDownloadMessagesThread()
        {
            if (mtDownloadMessages != null)
            {
                mtDownloadMessages.Abort();
                mtDownloadMessages.Dispose();
                mtDownloadMessages = null;
            }
        }

        public void AbortProcessMessageThread()
        {
            if (mtProcessMessages != null)
            {
                mtProcessMessages.Abort();
                DisposeProcessMessageThread();
            }
        }

        /// <summary>
        /// Same teardown as StopDisplayUnreadMessageCountThread, with Abort in place of Stop.
        /// </summary>
        public void AbortDisplayUnreadMessageCountThread()
        {
            if (mtDisplayUnreadMessageCount != null)
            {
                mtDisplayUnreadMessageCount.Abort();
                DisposeDisplayUnreadMessageCountThread();
            }
        }

        /// <summary>
        /// Handler removed first, as in StopUploadQuoteThread.
        /// </summary>
        public void AbortUploadQuoteThread()
        {
            if (mtUploadQuote != null)
            {
                mtUploadQuote.RecieveMessage -= MessageProcessed;
                mtUploadQuote.Abort();
                mtUploadQuote.Dispose();
                mtUploadQuote = null;
            }
        }

        public void AbortCacheQuoteThread()
        {
            if (mtCache != null)
            {
                mtCache.Abort();
                mtCache.Dispose();
                mtCache = null;
            }
        }

        public void AbortFENMEROMaintenanceWatcherThread()
        {
            if (m_tMaintenanceWatcher != null)
            {
                m_tMaintenanceWatcher.Abort();
                m_tMaintenanceWatcher.Dispose();
                m_tMaintenanceWatcher = null;
            }
        }

        /// <summary>
        /// Repeats the TurnOffPerformanceData check from creation. A user who passes it never had
        /// this worker, so nothing is done.
        /// </summary>
        public void AbortPerformanceDataThread()
        {
            if (((oAppObject.User.ValidateSecurity("TurnOffPerformanceData")) == false) && (m_oPerformanceData != null))
            {
                m_oPerformanceData.Abort();
                m_oPerformanceData.Dispose();
                m_oPerformanceData = null;
            }
        }

        /// <summary>
        /// Like StopDeleteExternalQuotesThread, it does nothing unless DeleteExternalQuotesOnThread
        /// is on.
        /// </summary>
        public void AbortDeleteExternalQuotesThread()
        {
            if (oAppObject.AppConfig.DeleteExternalQuotesOnThread && mtDeleteExternalQuotes != null)
            {
                mtDeleteExternalQuotes.RecieveMessage -= MessageProcessed;
                mtDeleteExternalQuotes.ContactChanged -= new DeleteExternalQuotesThread.OnContactChanged(ContactsChanged);
                mtDeleteExternalQuotes.DownloadQuote -= new DeleteExternalQuotesThread.OnDownloadQuote(DownloadQuote);
                mtDeleteExternalQuotes.Abort();
                mtDeleteExternalQuotes.Dispose();
                mtDeleteExternalQuotes = null;
            }
        }

        /// <summary>
        /// Passes the open quote set to each quote-aware worker that exists. The upload worker gets
        /// only the IDs collected here, so Quotes is enumerated more than once and must be
        /// re-enumerable.
        /// </summary>
        public void  SetOpenQuotes(IEnumerable<CommonLibrary.Quotation.clsQuotation> Quotes)
        {
            List<Guid> lstQuoteIDs = new List<Guid>();

            foreach (CommonLibrary.Quotation.clsQuotation q in Quotes)
            {
                lstQuoteIDs.Add(q.QuotationID);
            }

            if (mtProcessMessages != null)
            {
                mtProcessMessages.SetOpenQuotes(Quotes);
            }

            if (mtUploadQuote != null)
            {
                mtUploadQuote.SetOpenQuotes(lstQuoteIDs);
            }

            if (mtCache != null)
            {
                mtCache.SetOpenQuotes(Quotes);
            }

            if (mtDeleteExternalQuotes != null)
            {
                mtDeleteExternalQuotes.SetOpenQuotes(Quotes);
            }
        }

        /// <summary>
        /// Removes one quote ID from each quote-aware worker that exists. The unread count,
        /// download and performance workers keep no quote list.
        /// </summary>
        public void RemoveOpenQuote(Guid QuoteID)
        {
            if (mtProcessMessages != null)
            {
                mtProcessMessages.RemoveOpenQuote(QuoteID);
            }
            if (mtUploadQuote != null)
            {
                mtUploadQuote.RemoveOpenQuote(QuoteID);
            }
            if (mtCache != null)
            {
                mtCache.RemoveOpenQuote(QuoteID);
            }
            if (mtDeleteExternalQuotes != null)
            {
                mtDeleteExternalQuotes.RemoveOpenQuote(QuoteID);
            }
        }

        /// <summary>
        /// Clears the open-quote lists of the same four workers SetOpenQuotes feeds.
        /// </summary>
        public void ClearQuoteLists()
        {
            if (mtProcessMessages != null)
            {
                mtProcessMessages.ClearQuoteList();
            }

            if (mtUploadQuote != null)
            {
                mtUploadQuote.ClearQuoteList();
            }

            if (mtCache != null)
            {
                mtCache.ClearQuoteList();
            }

            if (mtDeleteExternalQuotes != null)
            {
                mtDeleteExternalQuotes.ClearQuoteList();
            }
        }

        /// <summary>
        /// Adds one quote to each of the four quote-aware workers. Unlike SetOpenQuotes, the upload
        /// worker receives the whole quote object.
        /// </summary>
        public void AddOpenQuote(clsQuotation q)
        {
            if (mtProcessMessages != null)
            {
                mtProcessMessages.AddOpenQuote(q);
            }

            if (mtUploadQuote != null)
            {
                mtUploadQuote.AddOpenQuote(q);
            }

            if (mtCache != null)
            {
                mtCache.AddOpenQuote(q);
            }

            if (mtDeleteExternalQuotes != null)
            {
                mtDeleteExternalQuotes.AddOpenQuote(q);
            }
        }

        /// <summary>
        /// Returns whatever Initialize assigned, or null before Initialize runs.
        /// </summary>
        public IMessagesDataAccess MessageDataAccess
        {
            get
            {
                return oMDA;
            }
        }

        /// <summary>
        /// Aborts all workers, then disposes both data access objects if set. oLA is null for
        /// manufacturer users, so only oMDA is disposed for them.
        /// </summary>
        public void Dispose()
        {
            //The configurator thread must be disposed before the thread data access is disposed.
            AbortAllThreads();

            if (oMDA != null)
            {
                oMDA.Dispose();
            }
            
            if (oLA != null)
            {
                oLA.Dispose();
            }
        }

        #region Thread Event Callbacks

        /// <summary>
        /// Relays from worker delegates to this class's events. Each relay checks for subscribers
        /// and does nothing when there are none.
        /// </summary>
        private void OnMessageCnt(int count)
        {
            if (MessageCount != null)
            {
                MessageCount(count);
            }
        }

        private void BatchModeSet(bool BatchModeOn)
        {
            if (SetMessageBatchMode != null)
            {
                SetMessageBatchMode(BatchModeOn);
            }
        }

        /// <summary>
        /// Returns the subscriber's progress callback for the quote, or null so the process worker
        /// can tell that no progress reporting is wanted.
        /// </summary>
        private CommonLibrary.IASIProgressCallback4 RetrieveDownloadProgress(System.Guid quoteID)
        {
            if (RetrieveDownloadProgressCallback != null)
            {
                return RetrieveDownloadProgressCallback(quoteID);
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Passes the quote ID and error text unchanged to UpdateArchiveRestoreError subscribers.
        /// </summary>
        private void UpdateArchiveRestoreQuoteErrorMessage(System.Guid quoteID, string errorMessage)
        {
            if (UpdateArchiveRestoreError != null)
                UpdateArchiveRestoreError(quoteID, errorMessage);
        }

        private void FinishProjectFolderUpdateHandler(int FolderUpdateCode)
        {
            if (FinishProjectFolderUpdate != null)
            {
                FinishProjectFolderUpdate(FolderUpdateCode);
            }
        }
        /// <summary>
        /// Shared by the process, upload and delete workers, so subscribers cannot tell which
        /// worker raised the message.
        /// </summary>
        private void MessageProcessed(bool RefreshLineItemControl, Guid QuoteID)
        {
            if (RecieveMessage != null)
            {
                RecieveMessage(RefreshLineItemControl, QuoteID);
            }
        }

        private void CertifyMessage(Guid QuoteID)
        {
            if (RecieveCertifiedMessage != null)
            {
                RecieveCertifiedMessage(QuoteID);
            }
        }

        private void OrderMessage(Guid QuoteID)
        {
            if (RecieveOrderAckMessage != null)
            {
                RecieveOrderAckMessage(QuoteID);
            }
        }
        #endregion


        #region Pre-load Routines
        /// <summary>
        /// Entry point the preload controller runs, with its state object as o. A controller
        /// already asked to stop skips both the log entry and the work.
        /// </summary>
        private void PreLoadConfiguratorData(ThreadController c, object o)
        {
            // If we are told to stop do not process it.
            if (!c.Stopping)
            {
                GetPreLoadConfiguratorDataLog().PostMessage("Start pre loading");
                PreLoadConfiguratorData((PreloadConfiguratorData)o);
            }
        }

        /// <summary>
        /// Does nothing if the state object was null.
        /// </summary>
        private void PreLoadConfiguratorData(PreloadConfiguratorData preLoad)
        {
            if (preLoad != null)
            {
                preLoad.Preload();
            }
        }

        /// <summary>
        /// Entry point for the PK cache controller. It follows the same stop check and logging as
        /// the preload entry.
        /// </summary>
        private void StartCache(ThreadController c, object o)
        {
            // If we are told to stop do not process it.
            if (!c.Stopping)
            {
                GetConfiguratorCacheLog().PostMessage("Start loading cache");
                StartCache((LoadConfiguratorPKCache)o);
            }
        }

        /// <summary>
        /// Does nothing if the cache object was null.
        /// </summary>
        private void StartCache(LoadConfiguratorPKCache cache)
        {
            if (cache != null)
            {
                cache.LoadCache();
            }
        }

        /// <summary>
        /// Any exception thrown while writing the log is swallowed so that the handler itself never
        /// throws. The finished and cache handlers below do the same.
        /// </summary>
        private void OnPreloadException(object sender, System.Exception e)
        {
            try
            {
                GetPreLoadConfiguratorDataLog().PostMessage(e);
            }
            catch { }
        }

        private void OnPreloadFinished(object sender)
        {
            try
            {
                GetPreLoadConfiguratorDataLog().PostMessage("Pre load finished");
            }
            catch { }
        }

        private void OnCacheException(object sender, System.Exception e)
        {
            try
            {
                GetConfiguratorCacheLog().PostMessage(e);
            }
            catch { }
        }

        private void OnCacheFinished(object sender)
        {
            try
            {
                GetConfiguratorCacheLog().PostMessage("End loading cache");
            }
            catch { }
        }

        #endregion

        #region Forced Loading

        /// <summary>
        /// Asks an existing upload worker to run its closing pass. Nothing happens when
        /// AutoUploadQuotes or a role check kept it from being created.
        /// </summary>
        public void ForceRunUploadQuoteThreadOnClosing()
        {
            if (mtUploadQuote != null)
                mtUploadQuote.ForceRunOnClosing();
        }

        /// <summary>
        /// Runs the performance worker once on demand, only for users who do not pass
        /// TurnOffPerformanceData and only if the worker exists.
        /// </summary>
        public void ForceRunPerformanceDataThread()
        {
            if (oAppObject.User.ValidateSecurity("TurnOffPerformanceData") == false && m_oPerformanceData != null)
                m_oPerformanceData.ForceRun();
        }
        #endregion

        #region Load Translations Data Routines
        /// <summary>
        /// Entry point for the translations controller. It writes the "Start pre loading" text to
        /// LoadTranslations.log.
        /// </summary>
        private void LoadTranslationsData(ThreadController c, object o)
        {
            // If we are told to stop do not process it.
            if (!c.Stopping)
            {
                GetLoadTranslationsDataLog().PostMessage("Start pre loading");
                LoadTranslationsData((LoadTranslationsData)o);
            }
        }

        /// <summary>
        /// Does nothing if the state object was null.
        /// </summary>
        private void LoadTranslationsData(LoadTranslationsData loadTranslations)
        {
            if (loadTranslations != null)
            {
                loadTranslations.LoadTranslations();
            }
        }

        /// <summary>
        /// Logs the message, source and stack trace as separate values, with no try/catch around
        /// the log call.
        /// </summary>
        private void OnLoadTranslationsException(object sender, System.Exception e)
        {
            GetLoadTranslationsDataLog().PostMessage(e.Message, e.Source, e.StackTrace);
        }

        private void OnLoadTranslationsFinished(object sender)
        {
            GetLoadTranslationsDataLog().PostMessage("Translations loading finished");
        }

        /// <summary>
        /// Creates LoadTranslations.log on first call with the same arguments as the other two
        /// logs, then reuses it.
        /// </summary>
        private LogUtility GetLoadTranslationsDataLog()
        {
            if (m_oLoadTranslationsDataLog == null)
                m_oLoadTranslationsDataLog = new LogUtility(m_sAppPath, "LoadTranslations.log", false, 14);

            return m_oLoadTranslationsDataLog;
        }
        #endregion
    }
}
