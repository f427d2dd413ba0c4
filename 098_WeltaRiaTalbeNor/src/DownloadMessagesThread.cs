/*
 * Runs a background worker thread that downloads messages from the server, saves them to the local
 * database and then deletes them from the server. `Cycle` does one pass right away and then waits
 * on `eMRE`. The timer and `Stop`/`Abort` set that event to start the next pass or end the loop.
 * The log, local data access, timer and event are all created inside `Cycle` on the worker thread,
 * so they stay null until that thread has started. `MessagesTimeStamp` is public state that the
 * worker writes whenever a pass reaches the server successfully and its result is either empty or
 * saved.
 */
using System;
using System.Threading;
using System.Timers;

using WeltaRia.DaltaRix;

using ZALDETIA.ApplicationObject;

namespace WeltaRia.TalbeNor
{
	public class DownloadMessagesThread
	{
		#region Variables
		#region Private Variables
		/// <summary>
		/// Worker thread running `Cycle`; null before `Start` and after `Stop` or `Abort`.
		/// </summary>
		private Thread t;
		/// <summary>
		/// Stop flag read at the top of each loop pass; `Stop` and `Abort` set it, `Start` clears
		/// it.
		/// </summary>
		private bool fKill;
		private System.Timers.Timer oTimer;
		/// <summary>
		/// Manual-reset event that `Cycle` waits on between passes. It stays signalled until
		/// `Cycle` resets it, so a `Set` made during a pass is not lost.
		/// </summary>
		private ManualResetEvent eMRE;
		private LocalDataAccess oLDA;
		private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
		private WeltaRia.Log.LogUtility oLU;
		#endregion Private Variables
		#region Public Variables
		/// <summary>
		/// `DateTime.MinValue` until a pass finds either no messages on the server or a batch that
		/// was saved locally.
		/// </summary>
		public DateTime MessagesTimeStamp;
		#endregion Public Variables
		#endregion Variables
        #region Properties

        private int CheckForMessagesMilliSeconds { get; set; }
        private string AppPath { get; set; }
        #endregion Properties

        public DownloadMessagesThread(int CheckForMessagesMilliSeconds, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, string AppPath)
		{
			oAppObject = AppObject;
			this.CheckForMessagesMilliSeconds = CheckForMessagesMilliSeconds;
            this.AppPath = AppPath;
            MessagesTimeStamp = DateTime.MinValue;
		}

		/// <summary>
		/// Runs on a timer thread, not the worker thread, so it only signals the event and the
		/// download itself happens in `Cycle`.
		/// </summary>
		private void OnTimedEvent(Object source, ElapsedEventArgs e)
		{
			eMRE.Set();
		}

		/// <summary>
		/// Any running worker is stopped and joined first, so each instance runs at most one
		/// `Cycle` at a time.
		/// </summary>
		public void Start()
		{
			if (t != null)
			{
				Stop();
			}
			fKill = false;
			t = new Thread(new ThreadStart(Cycle));
            t.Name = "DownloadMessagesThread";
            t.Start();
		}

		/// <summary>
		/// Setting the event wakes a waiting `Cycle` so it re-reads `fKill` and leaves the loop.
		/// `Join` blocks the caller until any download in progress has finished.
		/// </summary>
		public void Stop()
		{
			WriteMessage("Stopping Thread");
			fKill = true;
			// eMRE is created inside Cycle, so it may still be null here. Cycle then sees fKill
			// before it first waits and ends by itself.
			if (eMRE != null)
			{
				eMRE.Set();
			}
			if (t != null)
			{
				WriteMessage("Performing join on thread");
				t.Join();
				t = null;
				WriteMessage("Thread Stopped");
			}
		}

		/// <summary>
		/// Unlike `Stop`, this does not wait for the thread to end, and any exception from
		/// `Thread.Abort` is discarded.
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
					t.Abort();
				}
				catch
				{ }
				t = null;
				WriteMessage("Thread Aborted");
			}
		}

		/// <summary>
		/// Releases the local data access and the timer but does not end the worker thread.
		/// </summary>
		public void Dispose()
		{
			lock (this)
			{
				#region dispose oLDA
				if (oLDA != null)
				{
					oLDA.Dispose();
				}
				#endregion dispose oLDA
				#region dispose oTimer
				if (oTimer != null)
				{
					oTimer.Enabled = false;
					oTimer.Dispose();
				}
				#endregion dispose oTimer
			}
		}

		/// <summary>
		/// Builds the log, remote and local data access, timer and event, then loops until `fKill`
		/// is set.
		/// </summary>
		private void Cycle()
		{
            oLU = new WeltaRia.Log.LogUtility(AppPath, "MessagesDMT.log", false, 14);
            WriteMessage("Run Download Messages Thead Cycle");

			Guid UserID = oAppObject.User.UserID;
			Guid MachineID = oAppObject.User.MachineID;
			RemoteDataAccess oRDA = new RemoteDataAccess(oAppObject.AppConfig, oAppObject.User);
			oLDA = new LocalDataAccess(oAppObject.LocalDataAccess);
			oTimer = new System.Timers.Timer();
			oTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
			// Interval is in milliseconds. A `System.Timers.Timer` repeats by default, so the
			// event is signalled once per interval.
			oTimer.Interval = CheckForMessagesMilliSeconds;
			oTimer.Enabled = true;
			eMRE = new ManualResetEvent(false);

			while (!fKill)
			{
				try
				{
					#region do this
                    // While a new application version is flagged, a pass downloads nothing and
                    // only waits for the next signal.
                    if (!oAppObject.NewApplicationVersion)
                    {
                        string Messages = "";
                        // The server reply is returned through `ref Messages` as XML text.
                        WeltaRia.WebCommon.ReturnCodes rc = oRDA.GetAllMessages(MachineID, UserID, ref Messages);
                        if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        {
                            System.Collections.Generic.List<ZALDETIA.CommonLibrary.Message> oMessages = HelperFunctions.ConvertMessageXMLToObjects(Messages);
                            // An empty list still counts as a successful check, so the else branch
                            // updates the timestamp.
                            if (oMessages.Count > 0)
                            {
                                WriteMessage("Saving messages to local DB");
                                // Check to see if messages were successfully downloaded
                                if (oLDA.SaveMessages(oMessages))
                                {
                                    // Consider the messages processed
                                    MessagesTimeStamp = DateTime.Now;

                                    // Server copies are deleted only after `SaveMessages` returned
                                    // true. If the save fails, the messages stay on the server and
                                    // come down again on the next pass.
                                    WriteMessage("Deleting messages from server");
                                    foreach (ZALDETIA.CommonLibrary.Message oMessage in oMessages)
                                    {
                                        oRDA.DeleteMessage(oMessage.MessageID);
                                    }
                                }
                            }
                            else
                            {
                                MessagesTimeStamp = DateTime.Now;
                            }
                        }
                        else
                        {
                            // A failed download leaves `MessagesTimeStamp` unchanged.
                            WriteMessage("Error Downloading Messages.  Return Code is: " + rc.ToString(), "DownloadMessageThread", "");
                        }
                    }
					#endregion do this
				}
				catch (System.Exception ex)
				{
					// Exceptions are logged locally and posted to the application error log, and
					// the loop keeps running.
					WriteMessage(ex.Message, ex.Source, ex.StackTrace);
					oAppObject.ErrorLog.PostMessage(ex);
				}
				// Blocks until the timer, `Stop` or `Abort` signals. `Reset` then makes the next
				// wait block again.
				eMRE.WaitOne();
				eMRE.Reset();
			}
		}

		/// <summary>
		/// Does nothing until `Cycle` has created `oLU`, and it discards any logging failure, so
		/// logging never breaks the caller.
		/// </summary>
		private void WriteMessage(string Message)
		{
			if (oLU != null)
			{
				try
				{
					oLU.PostMessage("[DMT]" + Message);
				}
				catch
				{ }
			}
		}

		/// <summary>
		/// Same as the one-argument overload, but also passes an error source and stack trace to
		/// the log.
		/// </summary>
		private void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
			if (oLU != null)
			{
				try
				{
					oLU.PostMessage("[DMT]" + Message, ErrorSource, StackTrace);
				}
				catch
				{ }
			}
		}
	}
}
