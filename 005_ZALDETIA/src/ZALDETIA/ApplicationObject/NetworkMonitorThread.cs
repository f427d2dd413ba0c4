using System.Threading;
using WeltaRia.Log;
using ZALDETIA.RemoteDataAccess;

namespace ZALDETIA.ApplicationObject
{
    /// <summary>
    /// For Online mode of client, a configure option is exposed to allow users to know network status (on or off) by specific service. For example, fenmero.svc or wtslite.svc. 
    /// Based on this interval and service, a thread is started and invoke RDA.HaveServerConnection to check the network status. 
    /// If the return status is changed from previous status, a notification event is created and the AD.NetworkMonitorThread_NetWorkChanged function will handle the notification.
    /// New interface IRemoteDataAccess.HaveServerConnection is added to get network status from server data access.
    /// </summary>
    internal class NetworkMonitorThread
	{
		#region Fields
        /// <summary>Thread object.</summary>
		private Thread m_oThread;
        /// <summary>Flag to indicate whether the thread is alive or not.</summary>
		private bool m_bKill;
        /// <summary>Thread interval timer.</summary>
		private System.Timers.Timer m_oTimer;
        /// <summary>Thread interval ManualResetEvent.</summary>
		private ManualResetEvent m_eMRE;
        /// <summary>Remote data access object.</summary>
		private IRemoteDataAccess m_oRDA;
        /// <summary>Log utility.</summary>
		private LogUtility m_oLU;
        /// <summary>Flag for whether the network is available.  Thread safe interface.</summary>
		private bool m_bNetworkIsAvailable;
        /// <summary>Path of the application running.</summary>
		private string m_sAppPath;
        /// <summary>Security endpoint of desktop mode service being accessed.</summary>
        private string m_sSecureService;
        /// <summary>Indicator of whether the server is available or not.</summary>
		private bool m_bUpdateSuccess;
		#endregion

		#region Constructors
        /// <summary>
        /// Constructs a new instance of the NetworkMonitorThread Object.
        /// </summary>
        /// <param name="appObj">The current application object.</param>
		public NetworkMonitorThread(clsApplicationObject appObj)
		{
			NetworkIsAvailablePrivate = false;

			m_oRDA = appObj.RemoteDataAccess;
			m_sSecureService = appObj.AppConfig.SecureService;
			m_sAppPath = appObj.AppPath;
            m_oTimer = new System.Timers.Timer();
            m_oTimer.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedEvent);
			// The configured time is in seconds; the timer wants milliseconds, so 30 becomes
			// 30000.
			m_oTimer.Interval = appObj.AppConfig.NetworkMonitorTime * 1000;
			// The timer starts ticking at construction, before Start; ticks that arrive before the
			// cycle waits only leave the event set, so the first wait returns at once.
			m_oTimer.Enabled = true;
			m_eMRE = new ManualResetEvent(false);
		}
        #endregion

        #region Methods

        /// <summary>
        /// Starts the thread.
        /// </summary>
        public void Start()
		{
			WriteMessage("Re/Starting Thread");
			
            if (m_oThread != null)
            {
                Stop();
            }

			m_bKill = false;
			m_oThread = new Thread(Cycle);
			m_oThread.Name = "NetworkMonitorThread";
			// Reset to false on restart, so the first check after Start raises the event whenever
			// the server is reachable.
			NetworkIsAvailablePrivate = false;
			m_oThread.Start();
		}

        /// <summary>
        /// Stops the thread.
        /// </summary>
        public void Stop()
        {
            WriteMessage("Stopping Thread");
            
            // Setting the flag before the event makes a cycle woken from WaitOne leave its loop.
            m_bKill = true;
			m_eMRE.Set();

            if(m_oThread != null)
            { 
                WriteMessage("Performing join on thread");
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

            m_bKill = true;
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
            }
        }

        #endregion

        #region Properties

        /// <summary>Flag to indicaet whether the network is available or not.</summary>
        public bool NetworkIsAvailable 
        {
            get 
            { 
                // Locks on this instance, so outside code that locks the same object can block
                // status reads.
                lock(this)
                {
                    return m_bNetworkIsAvailable;
                }
            }
        }
        #endregion

        #region Events

        /// <summary>Handler template for the network status changed event.</summary>
        public delegate bool OnNetworkStatusChanged(bool NetWorkRunning);

        /// <summary>Network status changed event.</summary>
		public event OnNetworkStatusChanged NetworkStatusChanged;

		#endregion
		#region Private Methods

		/// <summary>
        /// Main execution for the thread.
        /// </summary>
        private void Cycle()
        {
			m_oLU = new LogUtility(m_sAppPath, "NetworkMonitor.log", false);
			WriteMessage("Network Monitor Object started");
            while (!m_bKill)
            {
                try
                {
                    if (m_oRDA != null)
                    {
                        bool bIsAvailable = m_oRDA.HaveServerConnection(m_sSecureService);
                        // The event is raised again on every check until a handler returns true,
                        // even if the status did not change.
                        if (bIsAvailable != NetworkIsAvailablePrivate || !m_bUpdateSuccess)
                        {
                            NetworkIsAvailablePrivate = bIsAvailable;
                            // With no handler attached m_bUpdateSuccess stays false, so the status
                            // is stored on every check.
                            if (NetworkStatusChanged != null)
                            {
								// The handler runs on this monitor thread, not the UI thread; its
								// return value says whether it applied the change.
								m_bUpdateSuccess = NetworkStatusChanged(bIsAvailable);
                            }
                        }
                    }
                }
                catch { }
                // Waits for the next timer tick or a stop request; Reset re-arms the event for the
                // following wait.
                m_eMRE.WaitOne();
                m_eMRE.Reset();
            }
        }

        /// <summary>
        /// Event fired when the timer interval expires.
        /// </summary>
        /// <param name="source"></param>
        /// <param name="e"></param>
		private void OnTimedEvent(object source, System.Timers.ElapsedEventArgs e)
        {
            m_eMRE.Set();
        }

        /// <summary>
        /// Used to write a message to the log file.
        /// </summary>
        /// <param name="Message">The message to log.</param>
        private void WriteMessage( string Message )
        {
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage( Message );
				}
				catch { }
			}
        }

        /// <summary>
        /// Used to write a message to the log file.
        /// </summary>
        /// <param name="Message">The message to log.</param>
        /// <param name="ErrorSource">The source of an error.</param>
        /// <param name="StackTrace">The statck trace of where the error ocurred.</param>
		void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage(Message, ErrorSource, StackTrace);
				}
				catch { }
			}
		} 

		/// <summary>Flag to indicaet whether the network is available or not.</summary>
		private bool NetworkIsAvailablePrivate
		{
			get
			{
				lock(this)
				{
					return m_bNetworkIsAvailable;
				}
			}
			set
			{
				lock(this)
				{
					m_bNetworkIsAvailable = value;
				}
			}
		}

        #endregion
	}


}
