using System;
using System.Threading;
using System.Timers;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using WeltaRia.Log;
using ThreadState=System.Threading.ThreadState;

namespace WeltaRia.TalbeNor
{
	public class DisplayUnreadMessageCountThread
	{
		private Thread t;
		private bool fKill;
		private System.Timers.Timer oTimer;
		private ManualResetEvent eMRE;

		private System.Globalization.CultureInfo m_oThreadCulture = null;

		private IMessagesDataAccess oDA;
		private clsApplicationObject oAppObject;

		//Utility Log
		private LogUtility oLU;

		public event OnMessageCount MessageCount;

		public DisplayUnreadMessageCountThread(int CheckForMessagesMilliseconds, IMessagesDataAccess DA, clsApplicationObject AppObject, string AppPath, System.Globalization.CultureInfo threadCulture)
		{
			oDA = DA;
			oAppObject = AppObject;
			this.CheckForMessagesMilliseconds = CheckForMessagesMilliseconds;
			this.AppPath = AppPath;
			m_oThreadCulture = threadCulture;
		}

		private int CheckForMessagesMilliseconds
		{
			get;
			set;
		}

		private string AppPath
		{
			get;
			set;
		}

		private void OnTimedEvent(Object source, ElapsedEventArgs e)
		{
			this.eMRE.Set();
		}

		public void Start()
		{
			if (t != null)
			{
				Stop();
			}
			fKill = false;
			t = new Thread(this.Cycle);
			t.Name = "DisplayUnreadMessageCountThread";
			t.CurrentUICulture = m_oThreadCulture;
			t.CurrentCulture = m_oThreadCulture;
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
				catch {}
				t = null;
				WriteMessage("Thread Aborted");
			}
		}

		public void Dispose()
		{
			lock (this)
			{
				if (this.oTimer != null)
				{
					this.oTimer.Enabled = false;
					this.oTimer.Dispose();
				}
			}
		}

		private void Cycle()
		{
			oLU = new LogUtility(AppPath, "MessagesDUMCT.log", false, 14);
			WriteMessage("Run Display Unread Message Count Thread Cycle");

			oTimer = new System.Timers.Timer();
			oTimer.Elapsed += new ElapsedEventHandler(this.OnTimedEvent);
			oTimer.Interval = CheckForMessagesMilliseconds;
			oTimer.Enabled = true;

			eMRE = new ManualResetEvent(false);

			while (fKill == false)
			{
				try
				{
					int liCount = oDA.GetUnreadMessageCount();
					if (MessageCount != null)
					{
						MessageCount.Invoke(liCount);
					}
				}
				catch (Exception e)
				{
					WriteMessage(e.Message, e.Source, e.StackTrace);
					oAppObject.ErrorLog.PostMessage(e);
				}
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
					oLU.PostMessage("[DUM]" + Message);
				}
				catch {}
			}
		}

		private void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
			if (oLU != null)
			{
				try
				{
					oLU.PostMessage("[DUM]" + Message, ErrorSource, StackTrace);
				}
				catch {}
			}
		}

		public delegate void OnMessageCount(int MessageCount);
	}
}
