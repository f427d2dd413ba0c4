using System;
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace WeltaRia.WarmStart.Logging
{
    /// <summary>
    /// Provides logging to a file
    /// </summary>
    internal class WarmStartFileLogger : IWarmStartLogger
    {
        // 
        // Members
        //

        /// <summary>
        /// Used for logging
        /// </summary>
        private System.Diagnostics.TextWriterTraceListener m_oTraceLogger;

        /// <summary>
        /// Holds the configuration
        /// </summary>
        private WarmStartConfiguration m_oConfiguration;

        /// <summary>
        /// category
        /// </summary>
        private const string m_cCategory = "Logger";

        /// <summary>
        /// writes the dirty count
        /// </summary>
        private int m_iDirtyWriteCount;

        /// <summary>
        /// Max number of dirty writes
        /// </summary>
        private const int m_cMaxDirtyWrites = 10;

        /// <summary>
        /// Max number of days ot keep a log
        /// </summary>
        private const int m_cLogFileAgeLimit = 7;

        /// <summary>
        /// Used for debug
        /// </summary>
        private int m_iFlushCount;

        /// <summary>
        /// the location of a log file
        /// </summary>
        private string m_sLogFileLocation;

        /// <summary>
        /// another member for locking
        /// </summary>
        private readonly object m_oWriteLocker = new object();

        /// <summary>
        /// category array max size
        /// </summary>
        private int m_iCategoryMaxSize;

        /// <summary>
        /// Initialize a new instance
        /// </summary>
        /// <param name="configuration">configuration to run with</param>
        /// <param name="categoryMaxSize">how big to pad the category lengths</param>
        public WarmStartFileLogger(WarmStartConfiguration configuration, int categoryMaxSize)
        {
            // Build
            m_oConfiguration = configuration;
            // With LogLevel Off, no listener is created and every logging call becomes a no-op.
            m_iCategoryMaxSize = categoryMaxSize;

            // Create
            if (configuration.LogLevel != TraceLevel.Off)
            {
                // Find the file - will be relative or absolute - if relative, will append base directory
                string tempLogFile = configuration.LoggerAttributes["LogLocation"];

                // Something writable
                if (string.IsNullOrWhiteSpace(tempLogFile))
                {
                    return;
                }

                // Relatvie or absolute
                if (Path.IsPathRooted(tempLogFile))
                {
                    m_sLogFileLocation = tempLogFile;
                }
                else
                {
                    m_sLogFileLocation = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, tempLogFile);
                }

                // Check if too old
                CheckLogFileAge();

                // Create the logger
                m_oTraceLogger = new System.Diagnostics.TextWriterTraceListener(m_sLogFileLocation, "WarmStart");
                // At this point m_oTraceLogger is set, so this call is written to the file.
                Information(string.Format("Log is thread safe: {0}", m_oTraceLogger.IsThreadSafe), m_cCategory);
            }
        }

        /// <summary>
        /// Gets the level
        /// </summary>
        public System.Diagnostics.TraceLevel Level
        {
            get 
            {
                return m_oConfiguration.LogLevel;
            }
        }

        /// <summary>
        /// Gets the message
        /// </summary>
        public void Debug(string message, string category)
        {
            // Check
            if (m_oTraceLogger != null && this.m_oConfiguration.LogLevel >= TraceLevel.Verbose)
            {
                WriteLine(message, category, TraceLevel.Verbose);
            }
        }

        /// <summary>
        /// Gets the message
        /// </summary>
        public void Information(string message, string category)
        {
            // Check
            if (m_oTraceLogger != null && this.m_oConfiguration.LogLevel >= TraceLevel.Info)
            {
                WriteLine(message, category, TraceLevel.Info);
            }
        }

        /// <summary>
        /// Gets the message
        /// </summary>
        public void Warning(string message, string category)
        {
            // Check
            if (m_oTraceLogger != null && this.m_oConfiguration.LogLevel >= TraceLevel.Warning)
            {
                WriteLine(message, category, TraceLevel.Warning);
            }
        }

        /// <summary>
        /// Gets the message
        /// </summary>
        public void Error(string message, string category)
        {
            // Check
            if (m_oTraceLogger != null && this.m_oConfiguration.LogLevel >= TraceLevel.Error)
            {
                WriteLine(message, category, TraceLevel.Error);
            }
        }

        /// <summary>
        /// flush on dispose
        /// </summary>
        public void Dispose()
        {
            if (m_oTraceLogger != null)
            {
                // Increment for debugging
                m_iFlushCount++;
                // This is logged before Flush so that the message is in the file before it closes.
                Debug(string.Format("Log flush count is {0}", m_iFlushCount.ToString()), m_cCategory);

                // flush it
                m_oTraceLogger.Flush();
                m_oTraceLogger.Dispose();
            }
        }

        /// <summary>
        /// Will perform the write line
        /// </summary>
        private void WriteLine(string message, string category, TraceLevel sourceLevel)
        {
            // Get the infomation
            string timeStamp = string.Format("[{0}] ", DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt"));
            // D2 pads thread ids to two digits, for example 7 becomes "07".
            string threadID = string.Format("[{0}] ", System.Threading.Thread.CurrentThread.ManagedThreadId.ToString("D2"));
            string categoryFormat = string.Format("[{0}] ", category.PadRight(m_iCategoryMaxSize));
            // 7 is the length of "Verbose", the longest level name, so the columns line up.
            string level = string.Format("[{0}] ", sourceLevel.ToString().PadRight(7));

            // Do a lock to right?
            if (m_oTraceLogger.IsThreadSafe || !m_oConfiguration.MultiThread)
            {
                // Log don't lock
                WriteLineThreadSafe(timeStamp, threadID, level, categoryFormat, message);
            }
            else
            {
                // We must lock
                lock (m_oWriteLocker)
                {
                    // Log not thread safe with locking
                    WriteLineThreadSafe(timeStamp, threadID, level, categoryFormat, message);
                }
            }
        }

        /// <summary>
        /// This is reached both with and without m_oWriteLocker held. The lock is re-entrant, so
        /// taking it again inside cannot deadlock.
        /// </summary>
        private void WriteLineThreadSafe(string timestamp, string threadID, string level, string categoryFormat, string message)
        {
            // Combined
            m_oTraceLogger.WriteLine(string.Format("{0}{1}{2}{3}{4}", timestamp , threadID , level , categoryFormat, message));

            // Ensure pump written
            if (!m_oTraceLogger.IsThreadSafe)
            {
                // FlushLog is not atomic, so it relies on the caller's lock or on single-threaded
                // use.
                FlushLog();
            }
            else
            {
                // Lock it
                lock (m_oWriteLocker)
                {
                    FlushLog();
                }
            }
        }

        /// <summary>
        /// Performs a flush
        /// </summary>
        private void FlushLog()
        {
            // Higher than max
            m_iDirtyWriteCount++;
            // The listener is flushed on every 11th write, since the count must go over 10; the
            // rest stay buffered until Dispose.
            if (m_iDirtyWriteCount > m_cMaxDirtyWrites)
            {
                // Clear
                m_oTraceLogger.Flush();
                m_iFlushCount++;

                // Up count
                m_iDirtyWriteCount = 0;
            }
        }

        /// <summary>
        /// Checks to ensure that the log file is not too old
        /// </summary>
        private void CheckLogFileAge()
        {
            // Check for a file
            if (File.Exists(m_sLogFileLocation))
            {
                try
                {
                    // Get the information
                    FileInfo fileInfo = new FileInfo(m_sLogFileLocation);

                    // Is it too old by actual date - not time because not exactly user friendly
                    if (fileInfo.CreationTime.AddDays(m_cLogFileAgeLimit) <= DateTime.Today)
                    {
                        // Get the information
                        FileInfo fileInfoLogLocation = new FileInfo(m_sLogFileLocation);

                        // Store the old file
                        string movedOld = m_sLogFileLocation.Replace(".log", ".bak");
                        if (movedOld == m_sLogFileLocation)
                        {
                            movedOld = m_sLogFileLocation + ".bak";
                        }
                        if (File.Exists(movedOld))
                        {
                            new FileInfo(movedOld).Delete();
                        }
                        fileInfoLogLocation.MoveTo(movedOld);

                        // Now create
                        using (File.Create(m_sLogFileLocation)) { }
                        // The creation time is set explicitly, since Windows can keep the old
                        // creation time for a name that was just reused, which would trigger
                        // rotation again straight away.
                        File.SetCreationTimeUtc(m_sLogFileLocation, DateTime.UtcNow);
                    }
                }
                catch (ThreadAbortException)
                {
                    //  thrown on shutdown
                    throw;
                }
                catch 
                {
                    // Do not handle replaced to improve performance
                }

            }
        }
    }
}
