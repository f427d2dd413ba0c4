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
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;

namespace WeltaRia.TalbeNor
{
    /// <summary>
    /// Thread used to process incomming messages
    /// </summary>
    public class ProcessMessageThread
    {
        // Delegate declaration
        public delegate void OnRecieveMessageHandler(bool RefreshLineItemControl, Guid QuoteID);
        public delegate void OnRecieveCertifiedMessage(Guid QuoteID);
        public delegate void OnRecieveOrderAck(Guid QuoteID);
        public delegate void OnSetMessageBatchMode(bool BatchOn);
        public delegate void OnFinishProjectFolderUpdate(int oModeCode);
        public event Messages.RetrievesDownloadProgressCallback RetrieveDownloadProgressCallback;
        #region Variables
        private Thread t;
        private bool fKill = false;
        System.Timers.Timer oTimer;
        ManualResetEvent eMRE;
        private int CheckForMessagesMilliseconds { get; set; }
        private string AppPath { get; set; }
        private IMessagesDataAccess oDA;
        private ZALDETIA.IDataAccess.IDataAccess oCDA;
        private clsApplicationObject oAppObject;
        private LogUtility oLU = null;
        private bool m_bBatchMessageMode;
        List<clsQuotation> m_lOpenQuotes;

        #endregion

        #region Events
        /// <summary>
        /// Event thats called when a message is recieved.
        /// </summary>
        public event OnRecieveMessageHandler RecieveMessage;
        /// <summary>
        /// Event that's called when a message is recieved that the Order Certify work was completed
        /// doesn't push it on the message queue because there could be a long delay before the time
        /// the certified message comes back from VCS and we may want to complete this action now
        /// so it will be complete when it comes back
        /// </summary>
        public event OnRecieveCertifiedMessage RecieveCertifiedMessage;
        /// <summary>
        /// Event that's called when a message is recieved that order Acknowledgment is done.
        /// </summary>
        public event OnRecieveOrderAck RecieveOrderAckMessage;
        public event OnFinishProjectFolderUpdate FinishProjectFolderUpdate;
        public event OnSetMessageBatchMode SetMessageBatchMode;
        #endregion

        #region Public Methods
        /// <summary>
        /// Constructor 
        /// </summary>
        public ProcessMessageThread(int CheckForMessagesMilliseconds, IMessagesDataAccess DA, ZALDETIA.IDataAccess.IDataAccess CDA, clsApplicationObject AppObject, string AppPath)
        {
            this.CheckForMessagesMilliseconds = CheckForMessagesMilliseconds;
            oAppObject = AppObject;
            this.AppPath = AppPath;
            oDA = DA;
            oCDA = CDA;
            m_lOpenQuotes = new List<clsQuotation>();
        }

        public event Messages.UpdateArchiveRestoreError UpdateArchiveRestoreQuoteError;

        public void AddOpenQuote(clsQuotation q)
        {
            lock (this)
            {
                // The list is compared by object reference, so a different clsQuotation instance
                // for the same quote can be added twice; RemoveOpenQuote removes every entry that
                // matches the ID.
                if (!m_lOpenQuotes.Contains(q) && q != null)
                {
                    m_lOpenQuotes.Add(q);
                }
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
            t = new Thread(new ThreadStart(this.Cycle));
            t.Name = "ProcessMessageThread";
            t.Start();
        }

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
                // Join has no timeout, so Stop blocks until the current message drain finishes.
                t.Join();
                t = null;
                WriteMessage("Thread Stopped");
            }
        }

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
            lock (this)
            {
                if (oTimer != null)
                {
                    oTimer.Enabled = false;
                    oTimer.Dispose();
                }
            }
        }

        public void ClearQuoteList()
        {
            lock (this)
            {
                m_lOpenQuotes.Clear();
            }
        }

        public void SetOpenQuotes(IEnumerable<clsQuotation> Quotes)
        {
            lock (this)
            {
                m_lOpenQuotes.Clear();
                foreach (clsQuotation q in Quotes)
                {
                    m_lOpenQuotes.Add(q);
                }
            }
        }

        public void RemoveOpenQuote(Guid QuoteID)
        {
            lock (this)
            {
                // The loop walks backwards so RemoveAt does not shift entries that are still to be
                // checked, which lets it remove duplicates of the same ID.
                for (int i = m_lOpenQuotes.Count - 1; i >= 0; i--)
                {
                    if (m_lOpenQuotes[i].QuotationID == QuoteID)
                    {
                        m_lOpenQuotes.RemoveAt(i);
                    }
                }
            }
        }

        #endregion

        #region Private Methods
        /// <summary>
        /// Run one message processing thread at a time
        /// </summary>
        private void Cycle()
        {
            // Cycle keeps the list built in the constructor, so open quotes added between Start
            // and this line are kept; the list is shared with every Messages instance made
            // below.
            if (m_lOpenQuotes == null)
            {
                m_lOpenQuotes = new List<clsQuotation>();
            }
            Guid UserID = oAppObject.User.UserID;
            string MachineID = oAppObject.User.MachineID.ToString();
            oLU = new LogUtility(AppPath, "MessagesPMT.log");
            WriteMessage("Run Process Message Thread Cycle");
            DaltaRix.RemoteDataAccess oMRDA = new DaltaRix.RemoteDataAccess(oAppObject.AppConfig, oAppObject.User);
            oTimer = new System.Timers.Timer();
            oTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
            oTimer.Interval = CheckForMessagesMilliseconds;
            oTimer.Enabled = true;
            // eMRE is created only here, on the worker thread; Stop and Abort skip eMRE.Set() while
            // it is still null.
            eMRE = new ManualResetEvent(false);
            while (!fKill)
            {
                Messages oM = null;
                try
                {
                    Message oMessage;
                    Guid PrevMessageID = Guid.Empty;
                    bool bQuit = false;
                    while (!bQuit)
                    {
                        oMessage = oDA.GetNextMessage();
                        //ensure that new message is not equal to the previous message
                        if (oMessage == null || oMessage.MessageID == PrevMessageID)
                        {
                            bQuit = true;
                        }
                        else
                        {
                            //copy processed message ID
                            PrevMessageID = oMessage.MessageID;

                            bool bCallRecieveMessageEvent = false;
                            Guid MessageQuoteID = Guid.Empty;

                            WriteMessage("Processing Message " + oMessage.MessageID.ToString());
                            // A fresh Messages object is built per message; it reads m_lOpenQuotes
                            // without taking the lock used by AddOpenQuote and the other list
                            // methods.
                            oM = new Messages(oCDA, oDA, oMRDA, m_lOpenQuotes, UserID,
                                oAppObject.User.Manufacturer, oLU, oAppObject.LocalDataAccess, oAppObject.ThreadDataAccess, RetrieveDownloadProgressCallback, UpdateArchiveRestoreQuoteError);
                            // On failure the message is flagged ErrorOccurred and the drain loop
                            // stops, so the messages after it wait for the next timer tick.
                            if (!oM.ProcessMessage(oMessage, ref bCallRecieveMessageEvent))
                            {
                                WriteMessage("Message Processing for Message " + oMessage.MessageID.ToString() + " failed");
                                oMessage.ErrorOccurred = true;
                                oDA.UpdateMessage(oMessage);
                                bQuit = true;
                            }
                            else
                            {
                                // Batch mode is switched on at the first message that succeeds and
                                // stays on through the drain; the setter raises
                                // SetMessageBatchMode only when the value changes.
                                BatchMessageMode = true;
                                if (RecieveMessage != null)
                                {
                                    if (oM.QuoteID != Guid.Empty)
                                    {
                                        RecieveMessage(bCallRecieveMessageEvent, oM.QuoteID);
                                    }
                                }
                                // RecievedFinishedProjectFolderUpdate is -1 when no folder update
                                // arrived. Batch mode is dropped around the handler so it runs
                                // with normal refreshing and is then restored.
                                if (FinishProjectFolderUpdate != null && oM.RecievedFinishedProjectFolderUpdate != -1)
                                {
                                    BatchMessageMode = false;
                                    FinishProjectFolderUpdate(oM.RecievedFinishedProjectFolderUpdate);
                                    BatchMessageMode = true;
                                }
                                if (oM.RecievedOrderAckMessage)
                                {
                                    if (RecieveOrderAckMessage != null)
                                    {
                                        RecieveOrderAckMessage(oM.QuoteID);
                                    }
                                }
                                if (oM.RecievedOrderCertifyMessage)
                                {
                                    if (RecieveCertifiedMessage != null)
                                    {
                                        RecieveCertifiedMessage(oM.QuoteID);
                                    }
                                }

                                WriteMessage("Message Processing for Message " + oMessage.MessageID.ToString() + " succeeded");
                            }
                            oM.Dispose();
                            oM = null;
                        }
                    }
                    // Batch mode is cleared once the queue is drained. If an exception jumps to
                    // the catch, this line is skipped and batch mode stays on until a later cycle
                    // ends normally.
                    BatchMessageMode = false;
                }
                catch (Exception e)
                {
                    WriteMessage(e.Message, e.Source, e.StackTrace);
                    oAppObject.ErrorLog.PostMessage(e);
                    // The current Messages object is disposed here too, because an exception skips
                    // the Dispose at the end of the loop body.
                    if (oM != null)
                    {
                        oM.Dispose();
                        oM = null;
                    }
                }
                // Wait for instruction to execute (on an event or resetting)
                eMRE.WaitOne();
                eMRE.Reset();
            }
        }

        private void WriteMessage(string Message)
        {
            if (oLU != null)
            {
                try
                {
                    oLU.PostMessage("[PMT]" + Message);
                }
                catch
                {
                }
            }
        }
        /// <summary>
        /// Logging failures are swallowed so a log problem never stops the message loop; nothing is
        /// written before Cycle creates oLU.
        /// </summary>
        private void WriteMessage(string Message, string ErrorSource, string StackTrace)
        {
            if (oLU != null)
            {
                try
                {
                    oLU.PostMessage("[PMT]" + Message, ErrorSource, StackTrace);
                }
                catch
                {
                }
            }
        }

        #endregion
        #region Properties
        /// <summary>
        /// Gets/Sets the BatchMessageMode property.  Sets to true when there you are batch processing a lot of messages only
        /// refresh when quote is loaded or done with batch processing
        /// </summary>
        private bool BatchMessageMode
        {
            get
            {
                return m_bBatchMessageMode;
            }
            set
            {
                // SetMessageBatchMode fires only on real transitions, so setting BatchMessageMode
                // = true for every message in a batch raises it once.
                if (value != m_bBatchMessageMode)
                {
                    m_bBatchMessageMode = value;

                    if (SetMessageBatchMode != null)
                    {
                        SetMessageBatchMode(value);
                    }
                }
            }
        }
        #endregion
    }
}
