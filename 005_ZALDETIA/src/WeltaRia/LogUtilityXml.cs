/*
 * Appends timestamped log entries to a text file as XML-style fragments, each message wrapped in a
 * CDATA section. The constructor builds the file path, creates the directory if needed and rotates
 * the log into a ".bak" copy by age before any writing happens. Exception messages are flattened
 * into text by walking the inner-exception chain, then go through the same append path as plain
 * strings. A static lock serializes every append across all instances in the process.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Globalization;

namespace WeltaRia
{
    /// <summary>
    /// This file provides a utility for logging errors.  The errors are written in an XML Format
    /// which is human readable.
    /// </summary>
    public class LogUtilityXml
    {
        /// <summary>
        /// Defines the number or nested errors that can be combined into an error message before
        /// the error depth is exceeded.  
        /// </summary>
        private const int MaxErrorDepth = 5;

        private string sAppPath;
        private string sFullLogFilePath;
        private const int m_iMaxDays = 7;

        public LogUtilityXml(string appPath, string sLogFileName)
        {
            // Guarantees a trailing backslash, so the file name can be joined by plain
            // concatenation.
            if (appPath.EndsWith(@"\"))
            {
                sAppPath = appPath;
            }
            else
            {
                sAppPath = appPath + @"\";
            }
            sFullLogFilePath = sAppPath + sLogFileName;
            // Failures while creating the directory or rotating are discarded, so construction
            // continues and later appends are attempted anyway.
            try
            {
                if (!Directory.Exists(sAppPath)) Directory.CreateDirectory(sAppPath);
                CheckLogFileAge();
            }
            catch { }
        }
        /// <summary>
        /// With no backup yet, the log is copied and left in place; once a backup exists, the log
        /// is moved over it only after it is seven days old.
        /// </summary>
        private void CheckLogFileAge()
        {
            if (File.Exists(sFullLogFilePath))
            {
                FileInfo oFromLog = new FileInfo(sFullLogFilePath);
                string sBakLog = sFullLogFilePath + ".bak";
                DateTime lastLogDate = DateTime.Today;
                if (File.Exists(sBakLog))
                {
                    lastLogDate = File.GetCreationTime(sBakLog);
                    // Creation time keeps its clock time while Today is midnight, so a backup
                    // created on day 1 at 10:00 is replaced only on day 9.
                    if (lastLogDate.AddDays(m_iMaxDays) <= DateTime.Today)
                    {
                        File.Delete(sBakLog);
                        oFromLog.MoveTo(sBakLog);
                        // Resets the age clock, because a moved file can keep its original
                        // creation time.
                        File.SetCreationTime(sBakLog, DateTime.Now);
                    }
                }
                else
                {
                    oFromLog.CopyTo(sBakLog, true);
                }
            }
        }

        /// <summary>
        /// Static rather than per instance, so loggers pointing at the same file do not interleave
        /// their appends.
        /// </summary>
        private static object StaticLock = new object();

        public void PostMessage(string Message)
        {
            lock (StaticLock)
            {
                try
                {
                    string MessageString = CreateNewMessage(Message);
                    File.AppendAllText(sFullLogFilePath, MessageString);
                }
                catch { }
            }
        }

        public void PostMessage(Exception e)
        {
            PostMessage(CreateErrorMessage(e));
        }

        public void PostMessage(string errorDescription, string errorSource, string errorStackTrace)
        {
            // For example, ("Timeout", "Db", "at X") becomes "Timeout (Db) at X".
            PostMessage(errorDescription + " (" + errorSource + ") " + errorStackTrace);
        }

        private string CreateNewMessage(string Message)
        {
            IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;
            StringBuilder sbMessage = new StringBuilder();
            sbMessage.Append("\n<LogEntry>");
            sbMessage.Append("\n<TimeStamp>");
            // The invariant culture and 24-hour pattern give the same timestamp text whatever the
            // machine's regional settings.
            sbMessage.Append(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", iFormatProvider));
            sbMessage.Append("</TimeStamp>");
            sbMessage.Append("\n<Message>");
            sbMessage.Append("\n<![CDATA[\n");
            sbMessage.Append(Message);
            sbMessage.Append("]]>");
            sbMessage.Append("\n</Message>");
            sbMessage.Append("\n</LogEntry>");
            return sbMessage.ToString();
        }

        private string CreateErrorMessage(Exception Error)
        {
            int CurrentDepth = 0;
            return CreateErrorMessage(Error,ref CurrentDepth);
        }

        /// <summary>
        /// The shared depth counter caps output at five exceptions, the outer one plus four inner
        /// ones; a null exception or a deeper one adds an empty string.
        /// </summary>
        private string CreateErrorMessage(Exception Error,ref int CurrentDepth)
        {
            StringBuilder strBuilder = new StringBuilder();
            if (Error != null && CurrentDepth < MaxErrorDepth)
            {
                strBuilder.Append("Error Message : " + Error.Message);
                strBuilder.Append(Environment.NewLine);
                strBuilder.Append("Error Source : " + Error.Source);
                strBuilder.Append(Environment.NewLine);
                strBuilder.Append("Error Type : " + Error.GetType().ToString());
                strBuilder.Append(Environment.NewLine);
                strBuilder.Append("Error Stack Trace : " + Error.StackTrace);
                strBuilder.Append(Environment.NewLine);
                strBuilder.Append(Environment.NewLine);
                CurrentDepth = CurrentDepth + 1;
                strBuilder.Append(CreateErrorMessage(Error.InnerException, ref CurrentDepth));
            }
            return strBuilder.ToString();
        }
    }
}
