/*
 * Appends timestamped messages to autoloaderDA.log in a given folder. When the object is created,
 * it moves that log to a .bak file if the log's first entry is old enough. The one- and
 * two-argument PostMessage overloads pass empty strings on to the three-argument one, which builds
 * a single line and appends it under a lock held by this instance.
 */
using System;
using System.Text;
using System.IO;

namespace ZALDETIA.Autoloader
{
    public class DataAccessLogUtility
    {
        private string sAppPath;
        private string sFullLogFilePath;
        /// <summary>
        /// Serialises appends from PostMessage calls on this instance; separate instances writing
        /// the same file do not share it.
        /// </summary>
        private object m_oLocker = new object();

        public DataAccessLogUtility(string appPath)
        {
            string sFileName = "";

            // Adds a trailing backslash when it is missing so the file name can be joined
            // directly, e.g. C:\App becomes C:\App\.
            if (appPath.EndsWith(@"\") == true)
                this.sAppPath = appPath;
            else
                this.sAppPath = appPath + @"\";

            sFileName = "autoloaderDA.log";
            this.sFullLogFilePath = sAppPath + sFileName;
            CheckLogFileAge();
        }		
		


        private void CheckLogFileAge()
        {
            if (File.Exists(this.sFullLogFilePath) == true)
            {
                StreamReader oReader = new StreamReader(this.sFullLogFilePath);
                string sTimeStamp = oReader.ReadLine();
                oReader.Close();
                if (sTimeStamp == null || sTimeStamp.Length == 0)
                    return;

                try
                {
                    // The first line must start with "[" and hold a "]"; without a "]" IndexOf
                    // gives -1, Substring throws and the age check is skipped.
                    string sError = sTimeStamp.Substring(1, sTimeStamp.IndexOf("]") - 1);
                    // The stamp is parsed with the current culture, which is the format
                    // DateTime.Now.ToString in PostMessage writes under the same culture.
                    DateTime dtLog = DateTime.Parse(sError);
                    DateTime dtLogPlusWeek = dtLog.AddDays(7);

                    // Today is midnight while dtLog keeps its time of day. A first entry at 10:00
                    // on day 1 gives day 8 at 10:00, so the log only rotates from day 9 on.
                    if (dtLogPlusWeek <= DateTime.Today)
                    {
                        FileInfo fi = new FileInfo(this.sFullLogFilePath);
                        string sLogName = Path.ChangeExtension(this.sFullLogFilePath, "bak");
                        if (File.Exists(sLogName) == true)
                        {
                            FileInfo fiLogName = new FileInfo(sLogName);
                            fiLogName.Delete();
                        }

                        // Any existing .bak is deleted first, so only one backup is kept, and the
                        // next PostMessage starts a fresh log.
                        fi.MoveTo(sLogName);
                    }
                }
                catch { /* do nothing */ }
            }
        }
	

        public void PostMessage(string errorDescription)
        {
            PostMessage(errorDescription, string.Empty, string.Empty);
        }

        public void PostMessage(string errorDescription, string errorSource)
        {
            PostMessage(errorDescription, errorSource, string.Empty);
        }

        public void PostMessage(string errorDescription, string errorSource, string stackTrace)
        {
            lock (m_oLocker)
            {
                errorDescription = errorDescription ?? string.Empty;
                errorSource = errorSource ?? string.Empty;
                stackTrace = stackTrace ?? string.Empty;

                StringBuilder sbMessage = new StringBuilder();
                string sTimeStamp = "[" + System.DateTime.Now.ToString() + "] ";
                sbMessage.Append(sTimeStamp);
                sbMessage.Append(errorDescription);

                // The parenthesised part appears only when the source or the trace is non-empty,
                // e.g. "[stamp] msg (Src trace)". With only a trace this becomes "[stamp] msg (
                // trace)".
                if ((errorSource.Length > 0) || (stackTrace.Length > 0))
                {
                    sbMessage.Append(" (");
                    sbMessage.Append(errorSource);
                    if (stackTrace.Length > 0)
                        sbMessage.Append(" " + stackTrace);
                    sbMessage.Append(")");
                }

                // The second argument is true when the file exists, so new lines are appended to
                // it; otherwise a new file is created.
                using (StreamWriter oWriter = new StreamWriter(this.sFullLogFilePath, File.Exists(this.sFullLogFilePath)))
                {
                    oWriter.WriteLine(sbMessage.ToString());
                }

            }

            
        }
    
    
    }
}
