using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Security.Principal;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Used for timing
    /// </summary>
    internal class WarmStartTimer : IDisposable
    {
        // 
        // Members
        // 

        /// <summary>
        /// Holds the logger used
        /// </summary>
        private IWarmStartLogger m_Logger;

        /// <summary>
        /// runs the actual timer
        /// </summary>
        private Stopwatch m_Timer;

        /// <summary>
        /// Holds the action that will be invoked with the milliseconds taken
        /// </summary>
        private Action<long> m_CompleteAction;

        /// <summary>
        /// Gets the datetime of when this started
        /// </summary>
        public DateTime Start { get; private set; }

        /// <summary>
        /// Initialize a new instance
        /// </summary>
        public WarmStartTimer(IWarmStartLogger logger, TraceLevel level, Action<long> completeAction)
        {
            // Hold
            m_Logger = logger;
            // The timer only starts when the logger level is at least the requested level;
            // otherwise Dispose does nothing and the action is never invoked.
            m_CompleteAction = completeAction;

            // Ensure it's there
            if (m_Logger.Level >= level)
            {
                m_Timer = new Stopwatch();
                m_Timer.Start();
                // Start stays at its default value when timing is off.
                Start = DateTime.Now;
            }
        }

        /// <summary>
        /// Will complete this timer
        /// </summary>
        public void Dispose()
        {
            //Check to see if we have one
            if (m_Timer != null)
            {
                // Stop it
                m_Timer.Stop();

                // Invoke it
                m_CompleteAction.Invoke(m_Timer.ElapsedMilliseconds);
            }
        }
    }
}
