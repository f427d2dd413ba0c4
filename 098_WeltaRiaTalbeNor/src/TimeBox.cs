/*
 * Runs one action at a time on its own thread and can abort it when a one-shot timer fires.
 * Start(TimeSpan) starts the thread and arms the timer. The timer callback calls Abort, which
 * clears the thread, so IsRunning and WaitOne then return false. m_oLock guards the thread field
 * for all callers, including the timer's callback thread.
 */
using System;
using System.Threading;

namespace WeltaRia.TalbeNor
{
    internal class TimeBox
    {
        private Thread m_oThread;
        private ThreadStart m_oAction;
        private System.Threading.Timer m_oTimer;
        private readonly object m_oLock = new object();
            
        public TimeBox(ThreadStart action)
        {
            m_oAction = action;
            // Created with no due time, so the timer stays idle until Start(TimeSpan) arms it.
            m_oTimer = new System.Threading.Timer(new TimerCallback(
                (state) =>
                {
                    this.Abort();
                }));        
        }

        public bool Start()
        {
            lock (m_oLock)
            {
                if (m_oThread != null && m_oThread.IsAlive)
                {
                    return false;
                }
                else
                {
                    // Disarms any timer left from an earlier timed start so it cannot abort this
                    // new thread.
                    m_oTimer.Change(Timeout.Infinite, Timeout.Infinite);
                    m_oThread = new Thread(m_oAction);
                    m_oThread.Start();
                    return true;
                }
            }
        }

        public bool Start(TimeSpan timespan)
        {
            // The lock is held across Start() so the timer is armed for the thread it started.
            lock (m_oLock)
            {
                if (!Start())
                {
                    return false;
                }
                // A period of -1 ms makes the abort fire only once.
                m_oTimer.Change(timespan, TimeSpan.FromMilliseconds(-1));
                return true;
            }
        }

        public bool WaitOne(TimeSpan timeout)
        {
            Thread oThread;
            lock (m_oLock)
            {
                oThread = m_oThread;
            }
            if (oThread == null)
            {
                return false;
            }
            else
            {
                // Joins outside the lock so Abort, including the timer's call, can still take it
                // while this waits.
                return oThread.Join(timeout);
            }
        }

        public bool IsRunning()
        {
            Thread oThread;
            lock (m_oLock)
            {
                oThread = m_oThread;
            }
            if (oThread == null)
            {
                return false;
            }
            return oThread.IsAlive;
        }

        public void Abort()
        {
            lock (m_oLock)
            {
                if (m_oThread != null)
                {
                    m_oThread.Abort();
                    m_oThread = null;
                }
            }
        }
    }
}
