using System;
using System.Collections.Generic;
using System.Threading;
using System.Timers;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using WeltaRia.DaltaRix;
using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;
using WeltaRia.VersionInfo;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;

namespace WeltaRia.TalbeNor
{
    /// <summary>
    /// Thread used to Upload Quotes.
    /// </summary>
    public class UploadQuoteThread
    {
        #region Event Declarations
        // Delegate declaration
        public delegate void OnRecieveMessageHandler(bool RefreshLineItemControl, Guid QuoteID);
        #endregion

        #region Variables
        private AProgrammingPoints m_oProgrammingPoints;
        private Thread t;
        private bool fKill = false;
        private System.Timers.Timer oTimer;
        private ManualResetEvent eMRE;
        private Guid gLockID;
        private clsDataAccess oCDA;
        private DaltaRix.RemoteDataAccess oMRDA;
        private clsApplicationConfiguration m_oAppConfig;
        private clsApplicationObject m_oAppObject;
        private LogUtility oLU = null;
        private List<Guid> m_lOpenQuotes;
        private List<string> m_alErrorMessages;
        private clsUser m_oUser;
        private TimeBox m_oErrorUploadTimebox;
        private bool m_bdUploadQuoteErrorsHasRunAtleastOnce;

        private object m_oLockObject = new object();

        #endregion

        #region Events
        /// <summary>
        /// Event that's called when a message is recieved.
        /// </summary>
        public event OnRecieveMessageHandler RecieveMessage;
        #endregion

        #region Attributes
        private int CheckForMessagesMilliseconds { get; set; }
        private string AppPath { get; set; }

        public ZALDETIA.CommonLibrary.IContactSyncable ContactSyncObject { get; set; }
        #endregion

        #region Public Methods

        /// <summary>
        /// Constructor.
        /// NOTE: Because two instances of this class cannot both exist at the same time which uploading quotes, be sure that 
        /// the instance of this class intended for handling programmatic uploads has been disposed (it happens
        /// in FENMERO_ApplicationObject.LogCloser).
        /// </summary>
        /// <param name="programmingPoints">Programming Point implementation to run during quote upload.</param>
        /// <param name="forSingleUpload">If true, this thread will be instantiated for only one run of the cycle, so
        /// it does not need to be fully initialized.</param>
        public UploadQuoteThread(clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool forSingleUpload)
        {
            m_lOpenQuotes = new List<Guid>();
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            m_oUser = m_oAppObject.User;
            m_oAppConfig = m_oAppObject.AppConfig;
            this.AppPath = m_oAppObject.AppPath;
            this.CheckForMessagesMilliseconds = m_oAppObject.AppConfig.UploadQuoteThreadTime;
            // The lock ID is taken from the application object here and released only in Dispose,
            // so every instance must be disposed or its ID stays registered.
            this.gLockID = m_oAppObject.ObtainProcessingLockID();
            m_oErrorUploadTimebox = new TimeBox(new ThreadStart(SendUploadQuoteLoggingInfoToServerAction));            

            // Initializing only what we need to execute this thread only once (used when the app closes).
            if (forSingleUpload)
            {
                m_alErrorMessages = new List<string>();
                this.oLU = new LogUtility(this.AppPath, "MessagesUQT.log");
                // DA for the uploading of the quotes.
                this.oCDA = m_oAppObject.LocalDataAccess;
                this.oMRDA = new DaltaRix.RemoteDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);

            }
            else
            {
                this.oCDA = m_oAppObject.ThreadDataAccess;
            }
        }

        /// <summary>
        /// Set only in the Single Instance Case.
        /// </summary>
        public List<String> ErrorMessages
        {
            get
            {
                return m_alErrorMessages;
            }
        }

        public void ForceRunOnClosing()
        {
            // The error log upload runs under a time limit so closing is not held up; the TimeBox
            // aborts it after UploadQuoteBackgroundThreadTimeout.
            if (m_oErrorUploadTimebox.IsRunning() == false)
            {
                m_oErrorUploadTimebox.Start(TimeSpan.FromMilliseconds(m_oAppConfig.UploadQuoteBackgroundThreadTimeout));
            }

            // While paused, the worker waits on eMRE. A one-shot Cycle(true) runs on a TimeBox
            // thread, and the wait below gives it up to the timeout. With no time limit on the
            // resumer, that one-shot pass runs until it finishes.
            if (this.IsPaused)
            {
                if (oTimer != null)
                {
                    oTimer.Enabled = false;
                }
                TimeBox resumer = new TimeBox(new ThreadStart(() =>
                {
                    this.Cycle(true);
                }));
                resumer.Start();
                // This wait does not wait for the one-shot run to finish. If eMRE is still
                // unsignalled when the timeout ends, the instance is still paused and Stop is not
                // called.
                this.eMRE.WaitOne(TimeSpan.FromMilliseconds(m_oAppConfig.UploadQuoteBackgroundThreadTimeout));

                if (this.IsPaused == false)
                {
                    this.Stop();
                }
            }
            else
            {
                // When the worker is busy, the event is already set and the wait returns at once,
                // so Stop's timed Join is what limits how long closing takes.
                this.eMRE.WaitOne(TimeSpan.FromMilliseconds(m_oAppConfig.UploadQuoteBackgroundThreadTimeout));

                if (this.IsPaused == false)
                {
                    this.Stop();
                    m_oErrorUploadTimebox.Abort();
                }
            }
        }

        public bool IsPaused
        {
            get
            {
                // A zero-timeout wait only tests the event. Unsignalled means the worker is
                // blocked waiting between cycles. Reading this before Cycle creates eMRE throws.
                return !this.eMRE.WaitOne(0);
            }
        }
        /// <summary>
        /// Fire an event to wake up the Cycle method
        /// </summary>
        /// <param name="source"></param>
        /// <param name="e"></param>
        private void OnTimedEvent(object source, ElapsedEventArgs e)
        {
            eMRE.Set();
        }

        /// <summary>
        /// Spawn the thread to do the work
        /// </summary>
        public void Start()
        {
            if (t != null)
            {
                Stop();
            }
            fKill = false;
            t = new Thread(new ThreadStart(Cycle));
            t.Name = "UploadQuoteThread";
            t.Start();
        }

        /// <summary>
        /// Close the thread
        /// </summary>
        public void Stop()
        {
            WriteMessage("Stopping Thread");
            fKill = true;
            if (eMRE != null)
            {
                eMRE.Set();
            }
            if (t != null)
            {
                WriteMessage("Performing join on thread");

                // The Join is limited by UploadQuoteBackgroundThreadTimeout. After a timeout the
                // thread is aborted, which may interrupt a quote upload between lock and unlock.
                var completed = t.Join(TimeSpan.FromMilliseconds(m_oAppConfig.UploadQuoteBackgroundThreadTimeout));
                if (completed == false)
                {
                    WriteMessage("Join timed out");
                    this.Abort();
                    return;
                }

                t = null;
                WriteMessage("Thread Stopped");
            }
        }

        /// <summary>
        /// End the thread because the application is unloading
        /// </summary>
        public void Abort()
        {
            WriteMessage("Aborting Thread");
            fKill = true;
            if (eMRE != null)
            {
                eMRE.Set();
            }
            if (t != null)
            {
                WriteMessage("Performing abort on thread");
                try
                {
                    m_oErrorUploadTimebox.Abort();
                    t.Abort();
                }
                catch
                {
                    // Do nothing it's going to unload
                }
                t = null;
                WriteMessage("Thread Aborted");
            }
        }

        public void Dispose()
        {
            lock (m_oLockObject)
            {
                m_oAppObject.RemoveProcessingLockID(gLockID);
                if (oTimer != null)
                {
                    oTimer.Enabled = false;
                    oTimer.Dispose();
                }
            }
        }

        public void ClearQuoteList()
        {
            lock (m_oLockObject)
            {
                m_lOpenQuotes.Clear();
            }
        }

        /// <summary>
        /// Add a quote to the list of open quotes NOTE THIS LIST IS NEVER COMMITED TO DATABASE its purely local
        /// </summary>
        /// <param name="q"></param>
        public void AddOpenQuote(clsQuotation q)
        {
            if (q != null)
            {
                Guid gQuoteID = q.QuotationID;
                lock (m_oLockObject)
                {
                    if (!m_lOpenQuotes.Contains(gQuoteID))
                    {
                        m_lOpenQuotes.Add(gQuoteID);
                    }
                }
            }
        }

        /// <summary>
        /// Sets the complete list of open quotes NOTE THIS IS PURELY LOCAL DOES NOT POINT AT EVERY USER ON SYSTEM
        /// </summary>
        /// <param name="QuoteIDs"></param>
        public void SetOpenQuotes(IEnumerable<Guid> QuoteIDs)
        {
            lock (m_oLockObject)
            {
                m_lOpenQuotes.Clear();
                foreach (Guid gQuoteID in QuoteIDs)
                {
                    m_lOpenQuotes.Add(gQuoteID);
                }
            }
        }
        /// <summary>
        /// Add a quote to the list of open quotes NOTE THIS LIST IS NEVER COMMITED TO DATABASE its purely local
        /// </summary>
        /// <param name="QuoteID"></param>
        public void AddOpenQuote(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                // Unlike the clsQuotation overload, this adds without a duplicate check; Remove
                // takes out only one entry, so an ID added twice stays open after one removal.
                m_lOpenQuotes.Add(QuoteID);
            }
        }
        /// <summary>
        /// Remove a quote from the list
        /// </summary>
        /// <param name="QuoteID"></param>
        public void RemoveOpenQuote(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                m_lOpenQuotes.Remove(QuoteID);
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Run one upload quote thread at a time
        /// </summary>
        private void Cycle()
        {
            Cycle(false);
        }

        /// <summary>
        /// Run one upload quote thread at a time.
        /// </summary>
        private void Cycle(bool singleRunOnClosing)
        {
            bool needToDisposeUploadQuoteThread = false;
            try
            {
                // ValidateSecurity("CannotSaveQuotes") returning true means this user may not save
                // quotes, so the loop is skipped entirely.
                if (m_oAppObject.User.ValidateSecurity("CannotSaveQuotes"))
                {
                    needToDisposeUploadQuoteThread = true;
                }
                // Only required if this instance is “permanent”.
                else if (!singleRunOnClosing)
                {
                    m_alErrorMessages = new List<string>();

                    m_oAppConfig = this.m_oAppObject.AppConfig;
                    oLU = new LogUtility(this.AppPath, "MessagesUQT.log");
                    WriteMessage("Run Upload Quotes Thread Cycle");
                    oMRDA = new DaltaRix.RemoteDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);
                    oTimer = new System.Timers.Timer();
                    oTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
                    oTimer.Interval = CheckForMessagesMilliseconds;
                    oTimer.Enabled = true;
                    eMRE = new ManualResetEvent(false);
                    m_oUser = m_oAppObject.User;
                    lock (m_oLockObject)
                    {
                        if (m_lOpenQuotes == null)
                        {
                            m_lOpenQuotes = new List<Guid>();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                WriteMessage(e.Message, e.Source, e.StackTrace);
                needToDisposeUploadQuoteThread = true;
                m_oAppObject.ErrorLog.PostMessage(e);
            }

            if (needToDisposeUploadQuoteThread == false)
            {

                while (!fKill)
                {
                    bool isNeedSendUploadQuoteLoggingInfoToServer = false;
                    try
                    {
                        if (!m_oAppObject.NewApplicationVersion)
                        {
                            WriteMessage("Run Upload Quotes Thread Cycle");

                            if (!m_oAppObject.NetworkIsAvailable)
                            {
                                WriteMessage("The network is unavailable");
                                if (singleRunOnClosing)
                                    break;
                                //wait before going back try the connection to the network again
                                System.Threading.Thread.Sleep(TimeSpan.FromMinutes(1));
                                continue;
                            }
                            // After the continue above, this condition is always true here, so the
                            // else branch is reached only if availability changes between the two
                            // reads.
                            if (m_oAppObject.NetworkIsAvailable)
                            {
                                // Parent quotes are uploaded before children, so in step 2 a
                                // child's update finds its parent already on the server.
                                List<Guid> lstQuotes = m_oAppObject.LocalDataAccess.GetDirtyQuotes(1, true, Guid.Empty);


                                if (lstQuotes != null && lstQuotes.Count > 0)
                                {
                                    isNeedSendUploadQuoteLoggingInfoToServer = true;
                                }
                                if (ContactSyncObject != null && !m_oAppObject.User.Manufacturer)
                                {
                                    if (m_oAppObject.AppConfig.UseServerContacts
                                    && m_oAppObject.User.ValidateSecurity("UseServerContacts") && m_oAppObject.NetworkIsAvailable)
                                    {
                                        ContactSyncObject.PerformContactSync();
                                    }
                                }

                                //Step 1. Look for Parent quotes.
                                foreach (Guid QuoteID in lstQuotes)
                                {
                                    if (fKill)
                                        break;
                                    this.DoProcessQuote(QuoteID, false, LocalQuoteDirtyBit.UploadToServer, singleRunOnClosing);
                                }

                                // Checked between the steps so a stop request skips step 2 and
                                // leaves the while loop without waiting on eMRE.
                                if (fKill) // Check for re-setting the event
                                    break;

                                //Step 2.  Now look for dirty quotes that have a parent, so their updated values can find and update the parent.
                                lstQuotes = m_oAppObject.LocalDataAccess.GetDirtyQuotes(3, false, Guid.Empty);


                                if (lstQuotes != null && lstQuotes.Count > 0)
                                {
                                    isNeedSendUploadQuoteLoggingInfoToServer = true;
                                }

                                foreach (Guid QuoteID in lstQuotes)
                                {
                                    if (fKill)
                                        break;
                                    this.DoProcessQuote(QuoteID, false, LocalQuoteDirtyBit.JustUploadChildQuoteFlag, singleRunOnClosing);
                                }
                            }
                            else
                            {
                                break;
                            }
                        }
                    }
                    catch (ThreadAbortException) { }
                    catch (Exception e)
                    {
                        WriteMessage(e.Message, e.Source, e.StackTrace);
                        if (m_oAppObject != null)
                        {
                            m_oAppObject.ErrorLog.PostMessage(e);
                        }
                    }
                    finally
                    {
                        // The finally runs even after an exception, so errors are reported after
                        // every cycle that found dirty quotes and, until one send succeeds, on
                        // every cycle.
                        if (ShouldUploadQuoteErrorsToServer(isNeedSendUploadQuoteLoggingInfoToServer, singleRunOnClosing))
                        {
                            SendUploadQuoteLoggingInfoToServer();
                        }
                    }

                    // A single run on closing makes exactly one pass and never waits on eMRE.
                    if (fKill || singleRunOnClosing)
                        break;

                    // Wait for instruction to execute (on an event or resetting)
                    eMRE.WaitOne();
                    eMRE.Reset();
                }
            }
        }

        /// <summary>
        /// Asynchronously starts the request to send the synced quotes log to the server.
        /// </summary>
        private void SendUploadQuoteLoggingInfoToServer()
        {
            // The send runs on the TimeBox thread; if a previous send is still running, Start
            // returns false and this request is dropped.
            m_oErrorUploadTimebox.Start();
        }

        /// <summary>
        /// Sends the synced quotes log to the server.  This is asynchronous to the extent that it is called
        /// from a new thread.  However, the action itself makes a synchronous call to the server but will
        /// abandoned in the thread has been running too long as defined in a setting.
        /// </summary>
        private void SendUploadQuoteLoggingInfoToServerAction()
        {
            if (m_oAppConfig.UploadQuoteErrorsToServer)
            {
                WriteMessage(string.Format("Uploading quote errors to server."));

                string strError = string.Empty;
                if (m_oAppObject.NetworkIsAvailable)
                {
                    ZALDETIA.IDataAccess.UploadQuoteErrorLoggingInfo uqeli = new UploadQuoteErrorLoggingInfo();
                    // The errored-quote list is read from the local store and sent whole each
                    // time; only a send with an empty error string sets the success flag.
                    uqeli.QuoteInfo = this.m_oAppObject.LocalDataAccess.GetErroredQuotes();
                    uqeli.MachineID = this.m_oAppObject.User.MachineID;
                    uqeli.UserID = this.m_oAppObject.User.UserID;

                    var versionInfo = VersionInfoLogic.GetVersionInfoFromFile("FENMERO_App.ver", false);
                    uqeli.ApplicationVersion = versionInfo;

                    WriteMessage(string.Format("Found {0} quote errors to upload.", uqeli.QuoteInfo.Count));
                    foreach (ZALDETIA.CommonLibrary.NameValue.NameGuidValue noval in uqeli.QuoteInfo)
                    {
                        WriteMessage(string.Format("\t{0}:{1}", noval.ID, noval.Name));
                    }

                    this.oMRDA.SendUploadQuoteLoggingInfoToServer(uqeli, ref strError);

                    if (string.IsNullOrEmpty(strError))
                    {
                        m_bdUploadQuoteErrorsHasRunAtleastOnce = true;
                    }
                }
                else
                {
                    strError = string.Format("The network is unavailable.");
                }

                if (string.IsNullOrEmpty(strError) == false)
                {
                    strError = string.Format("The following error occurred while sending upload quote results to the server: {0}", strError);

                    this.m_oAppObject.ErrorLog.PostMessage(strError);
                    WriteMessage(strError);
                }
                WriteMessage(string.Format("Finished uploading quote errors to server."));
            }
            else
            {
                WriteMessage("Skipping quote error upload based on config setting UploadQuoteErrorsToServer.");
            }
        }

        /// <summary>
        /// Processes a quote.  This can be called externally.
        /// </summary>
        /// <param name="QuoteID"></param>
        public bool DoProcessQuote(Guid QuoteID, bool TrackErrors)
        {
            return this.DoProcessQuote(QuoteID, TrackErrors, LocalQuoteDirtyBit.UploadToServer, false);
        }

        /// <summary>
        /// Processes a quote according to its LocalQuoteDirtyBit.
        /// </summary>
        /// <param name="QuoteID"></param>
        public bool DoProcessQuote(Guid QuoteID, bool TrackErrors, LocalQuoteDirtyBit dirtyBit, bool singleRunOnClosing)
        {
            // The error list is shared by every call and cleared per quote, so after a batch
            // ErrorMessages holds only the last quote's errors.
            m_alErrorMessages.Clear();
            // This check runs before the lock to avoid a lock round trip for open quotes. The
            // check is repeated after locking because the quote may have been opened in between.
            if (this.QuoteOpen(QuoteID))
            {
                WriteMessage("Cannot open quote (" + QuoteID.ToString() + ") because it is locked by another user or process: the quote is open", TrackErrors);
                //still open can't process
                return false;
            }
            ZALDETIA.RemoteDataAccess.RemoteDataAccess oRDA = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(this.m_oAppConfig, this.m_oUser);
            UploadQuoteToServerShared usAsync = new UploadQuoteToServerShared(
                this.m_oAppObject.LocalDataAccess, this.m_oAppObject.ThreadDataAccess, oRDA, this.m_oUser, this.BeforeQuoteUpload, this.AfterQuoteUpload
                );
            if (oCDA.LockQuoteOrContinueLock(QuoteID, gLockID))
            {
                bool bResult = false;
                try
                {
                    if (QuoteOpen(QuoteID))
                    {
                        WriteMessage("Cannot open quote (" + QuoteID.ToString() + ") because it is locked by another user or process: the quote was opened while being locked", TrackErrors);
                        //still open can't process
                        return false;
                    }

                    if (dirtyBit == LocalQuoteDirtyBit.JustUploadChildQuoteFlag)
                    {
                        bResult = usAsync.DoUpdateChildQuoteFlag(QuoteID, TrackErrors, m_oAppConfig, ref m_alErrorMessages);
                    }
                    else
                    {
                        bResult = usAsync.UploadQuoteToServer(QuoteID, TrackErrors, ref m_alErrorMessages, this.m_oAppConfig);
                    }
                }
                finally
                {
                    // The quote is unlocked in a finally so a failing upload never leaves it
                    // locked under this thread's lock ID.
                    oCDA.UnlockQuote(QuoteID, gLockID);
                }
                if (RecieveMessage != null)
                {
                    // No refresh event is raised during the closing run, because the UI may
                    // already be shutting down.
                    if (!singleRunOnClosing)
                    {
                        RecieveMessage(false, QuoteID);
                    }
                }               

                if (!bResult)
                {
                    WriteMessage("Failed to upload: " + QuoteID.ToString());
                }
                return bResult;
            }
            else
            {
                WriteMessage("Cannot open quote (" + QuoteID.ToString() + ") because it is locked by another user or process: a lock could not be obtained", TrackErrors);
                return false;
            }
        }

        private Boolean BeforeQuoteUpload(clsQuotation quote)
        {
            return m_oProgrammingPoints == null ? true :
                m_oProgrammingPoints.BeforeQuoteUpload(quote, m_oAppObject);
        }

        private Boolean AfterQuoteUpload(clsQuotation quote)
        {
            return m_oProgrammingPoints == null ? true :
                m_oProgrammingPoints.AfterQuoteUpload(quote, m_oAppObject);
        }

        private bool QuoteOpen(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                if (m_lOpenQuotes != null && m_lOpenQuotes.Count > 0)
                {
                    foreach (Guid gQuoteId in m_lOpenQuotes)
                    {
                        if (gQuoteId == QuoteID)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        private void WriteMessage(string Message)
        {
            if (oLU != null)
            {
                try
                {
                    oLU.PostMessage("[UQT]" + Message);
                }
                catch
                {
                    // Just ignore our error it isn't important enough to mess up the common thread with
                }
            }
        }

        private void WriteMessage(string Message, bool AddToErrorList)
        {
            if (AddToErrorList)
            {
                // The error list is null until the constructor or Cycle creates it, so tracked
                // messages must not be written before then.
                m_alErrorMessages.Add(Message);
            }
            WriteMessage(Message);
        }

        private void WriteMessage(string Message, string ErrorSource, string StackTrace)
        {
            if (oLU != null)
            {
                try
                {
                    oLU.PostMessage("[UQT]" + Message, ErrorSource, StackTrace);
                }
                catch
                {
                    // Just ignore our error it isn't important enough to mess up the common thread with
                }
            }
        }

        /// <summary>
        /// Returns false for a closing run. Otherwise it returns true when this cycle found dirty
        /// quotes, and on every cycle until one send has succeeded.
        /// </summary>
        private bool ShouldUploadQuoteErrorsToServer(bool isNeedSendUploadQuoteLoggingInfoToServer, bool singleRunOnClosing)
        {
            if (singleRunOnClosing)
            {
                return false;
            }
            if (isNeedSendUploadQuoteLoggingInfoToServer)
            {
                return true;
            }
            if (!m_bdUploadQuoteErrorsHasRunAtleastOnce)
            {
                return true;
            }
            return false;
        }
        #endregion
    }
}
