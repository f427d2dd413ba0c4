using System;
using System.Threading;
using WeltaRia.Log;
using WeltaRia.WebCommon;

namespace ZALDETIA.ApplicationObject
{
    /// <summary>
    /// When the window of local client is loaded, a thread is started by application object. 
    /// The thread periodically compares the application versions known to the server with the local application versions
    /// and raises an event when a new version is found.
    /// </summary>
    internal class NewApplicationVersionThread
	{
        #region Events

        /// <summary>Handler template for new application version found event.</summary>
        public delegate void OnNewApplicationVersion(FENMEROApplicationVersionDifferences versions);

        /// <summary>Event that occurs when a new version of the application is found.</summary>
        public event OnNewApplicationVersion NewApplicationVersionFound;

        #endregion

		#region Fields

        /// <summary>Thread lock so that is can not be aborted while it is doing it's processing.</summary>
		private string m_oLocker = "locker";
        /// <summary>Thread object.</summary>
		private Thread m_oThread;
        /// <summary>Flag to kill this thread.</summary>
		private bool m_bKill;
        /// <summary>Thread retest interval.</summary>
		private System.Timers.Timer m_oTimer;
        /// <summary>Main reset event for synchronize the thread within this monitor.</summary>
		private ManualResetEvent m_eMRE;
        /// <summary>The application object that spun up this thread.</summary>
		private clsApplicationObject m_oAppObject;
        /// <summary>The log utility.</summary>
		private LogUtility m_oLU;
        /// <summary>The path that the application is executing in.</summary>
		private string m_sAppPath;
        /// <summary>Indicates if there was a new application version discovered.</summary>
		private bool m_bNewApplicationVersion;
        /// <summary>Interval in mili-seconds.</summary>
		private int m_iCheckInMiliSeconds;

		#endregion

		#region Constructors

        /// <summary>
        /// Constructt any instance of NewApplicationThread..
        /// </summary>
        /// <param name="checkInMiliSeconds">The interval to check for a new application version.</param>
        /// <param name="appObject">The current application object.</param>
		public NewApplicationVersionThread( int checkInMiliSeconds, clsApplicationObject appObject )
		{
			// Cleared before Start so NewApplicationVersion reads false until a check finds a new
			// version.
			NewApplicationVersionPrivate = false;

			m_oAppObject = appObject;
			m_sAppPath = appObject.AppPath;
			m_iCheckInMiliSeconds = checkInMiliSeconds;
            m_oTimer = new System.Timers.Timer();
            m_oTimer.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedEvent);
			m_oTimer.Interval = checkInMiliSeconds;
			// Checks begin when the timer fires after Start; the first check runs at once because
			// the cycle checks before it waits.
			m_oTimer.Enabled = true;
			m_eMRE = new ManualResetEvent( false );
		}

        #endregion

        #region Public Methods

        /// <summary>
        /// Starts the thread.
        /// </summary>
        public void Start()
		{
			WriteMessage("Re/Starting Thread");
			
			if( m_oThread != null )
			{
				// Join on the previous cycle means a check in progress must finish before the
				// restart continues.
				Stop();
			}

			m_bKill = false;
			m_oThread = new System.Threading.Thread( Cycle );
			m_oThread.Name = "ApplicationVersionThread";
			// Reset on restart so an earlier result does not carry over.
			NewApplicationVersionPrivate = false;

			// Set the threads culture to what this thread was started with in an effort to make it like application run with 
			// include the runtime culture for server applications.
			if (m_oThread.CurrentCulture != System.Threading.Thread.CurrentThread.CurrentCulture)
				m_oThread.CurrentCulture = System.Threading.Thread.CurrentThread.CurrentCulture;

			if (m_oThread.CurrentUICulture != System.Threading.Thread.CurrentThread.CurrentUICulture)
				m_oThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

			
			m_oThread.Start();
		}

        /// <summary>
        /// Stops the thread.
        /// </summary>
        public void Stop()
        {
            WriteMessage("Stopping Thread");
            // Setting the flag before releasing the event lets a waiting cycle exit at once
            // instead of after the next interval.
            m_bKill = true;
            m_eMRE.Set();
            if (m_oThread != null)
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
                    // Any exception from Abort itself is swallowed; the reference is dropped
                    // either way.
                    m_oThread.Abort();
                }
                catch { }
                m_oThread = null;
                WriteMessage("Thread Aborted");
            }
        }

		#endregion

        #region Properties

        /// <summary>Flag indicating if there are available application updates.</summary>
		public bool NewApplicationVersion
		{
			get
			{
				lock(m_oLocker)
				{
					return m_bNewApplicationVersion;
				}
			}
		}

        #endregion

        #region Private Methods

        /// <summary>
        /// Cycles through checking for a new version of the application.
        /// </summary>
        private void Cycle()
        {
        	m_oLU = new LogUtility(m_sAppPath, @"ApplicationVersion.log", false);
        	WriteMessage("Application Version Monitor Object started");

            while ( ! m_bKill )
            {
                try
                {
                    CheckApplicationVersion();
                }
                catch { }
				// One check per interval; any exception from a check is swallowed so the loop
				// keeps running.
				m_eMRE.WaitOne();
				m_eMRE.Reset();
            }
        }

        /// <summary>
        /// Check if there is a new application version on the server.
        /// </summary>
        private void CheckApplicationVersion()
        {
			if (m_oAppObject != null)
			{
				bool bInvalidSettings = false;
				bool bFoundNewVersion = false;
				// The current flag is passed in by reference, so the check can keep or change an
				// earlier result.
				bool bNewApplicationVersion = NewApplicationVersionPrivate;
				var remoteVersions = m_oAppObject.RemoteDataAccess.ApplicationVersions;
				// With no versions from the server nothing is compared and the flag is left as it
				// was.
				if (remoteVersions.Count > 0)
				{
					// Local versions are kept before the check so the differences are measured
					// against the versions held before this check.
					var oldApplicationVersions = m_oAppObject.ApplicationVersions;

					FENMEROApplicationVersions.CheckApplicationVersion(m_oAppObject.RemoteDataAccess.ApplicationVersions, m_oAppObject.ApplicationVersions, m_oAppObject.User.Manufacturer, ref bFoundNewVersion, ref bInvalidSettings, ref bNewApplicationVersion);
					// Stored under the lock so readers of NewApplicationVersion never see a partly
					// written value.
					NewApplicationVersionPrivate = bNewApplicationVersion;
					var differences = remoteVersions.GetDifferences(oldApplicationVersions);
					if (bFoundNewVersion && NewApplicationVersionFound != null)
					{
						// The event runs on this worker thread; subscribers must marshal to the UI
						// themselves.
						NewApplicationVersionFound(differences);
					}

					if (bInvalidSettings)
					{
						// Runs after the event so subscribers get the differences before the
						// versioning information is reset.
						m_oAppObject.RemoteDataAccess.ResetVersioningInformation();
					}
				}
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
		private void WriteMessage(string Message)
		{
			if (m_oLU != null)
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
        /// <param name="ex">The <see cref="Exception"/> to log.</param>
        private void WriteMessage(Exception ex)
        {
            if (m_oLU != null)
            {
                try
				{
					m_oLU.PostMessage(ex);
				}
				catch{}
            }
        }

		/// <summary>Flag indicating if there are available application updates.</summary>
		private bool NewApplicationVersionPrivate
		{
			get
			{
				lock(m_oLocker)
				{
					return m_bNewApplicationVersion;
				}
			}
			set
			{
				lock(m_oLocker)
				{
					m_bNewApplicationVersion = value;
				}
			}
		}


		#endregion
	}
}
