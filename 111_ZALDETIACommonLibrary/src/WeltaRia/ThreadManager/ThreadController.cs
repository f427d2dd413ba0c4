// ThreadController, used by 009 ThreadManager (the background preload, PK cache and translations threads). Runs a
// ControlledThreadStart on a thread of its own with the settings given; the worker reads Stopping to end early;
// Finished or Exception is raised when it ends.
using System.Globalization;
using System.Threading;

namespace WeltaRia.ThreadManager
{
    public class ThreadController
    {
        private readonly ControlledThreadStart m_oStart;
        private readonly object m_oState;
        private Thread m_oThread;

        public ThreadController(ControlledThreadStart start, object state)
        {
            m_oStart = start;
            m_oState = state;
            ThreadPriority = ThreadPriority.Normal;
            ApartmentState = ApartmentState.MTA;
        }

        public event ExceptionHandler Exception;
        public event ThreadProgress Finished;

        public ThreadPriority ThreadPriority { get; set; }
        public ApartmentState ApartmentState { get; set; }
        public string ThreadName { get; set; }
        public CultureInfo ThreadCulture { get; set; }
        public bool IsBackground { get; set; }

        public bool Started { get; private set; }

        /// <summary>Set by Abort: the worker should stop at its next check.</summary>
        public bool Stopping { get; private set; }

        public void Start()
        {
            Started = true;
            m_oThread = new Thread(Run) { Priority = ThreadPriority, IsBackground = IsBackground, Name = ThreadName };
            m_oThread.SetApartmentState(ApartmentState);
            if (ThreadCulture != null)
            {
                m_oThread.CurrentCulture = ThreadCulture;
                m_oThread.CurrentUICulture = ThreadCulture;
            }
            m_oThread.Start();
        }

        /// <summary>Asks the worker to stop; it is not waited for.</summary>
        public void Abort()
        {
            Stopping = true;
        }

        private void Run()
        {
            try
            {
                m_oStart(this, m_oState);
            }
            catch (System.Exception e)
            {
                if (Exception != null)
                    Exception(this, e);
                return;
            }
            if (Finished != null)
                Finished(this);
        }
    }
}
