/*
 * Appends timestamped lines to one log file and moves an aged file aside to a backup. The
 * constructor ensures the directory ends with a backslash and exists, optionally builds a
 * per-instance tag, then runs the age check, which logs through PostMessage before moving the
 * file. Each PostMessage overload takes a lock shared by all instances, prefixes the date and tag,
 * creates the file if it is missing, appends one line and swallows any failure. Exceptions are
 * flattened through their inner-exception chain with a depth cap.
 */
using System;
using System.Text;
using System.IO;

namespace WeltaRia.Log
{
    /// <summary>
    /// Derives from MarshalByRefObject so it can be used by reference across application domains;
    /// together with InitializeLifetimeService returning null, the remoted instance's lease does
    /// not run out.
    /// </summary>
    public class LogUtility: MarshalByRefObject
    {
        // The Max Error Depth determines how deep into inner exceptions the 
        // script will go in the CreateErrorMessage() function, used by all 
        // Log functions below. The safety is here to prevent the common case 
        // of an infinite loop in inner exceptions logging. Right now the value 
        // is set at 5 as a safety.
        private const int MaxErrorDepth = 5;
        /// <summary>
        /// Always ends with a backslash, so file names can be concatenated directly onto it.
        /// </summary>
        private string sAppPath;
        private string sFullLogFilePath;
        /// <summary>
        /// Either empty or a bracketed tag built from the construction time, not from a process;
        /// the "ssfffffff" format gives seconds plus seven fractional digits, so 12:00:07.1234567
        /// yields "[071234567]".
        /// </summary>
        private string ProcessID;
        private string m_sLogFileName;
        /// <summary>
        /// Age in days after which CheckLogFileAge moves the file to a backup.
        /// </summary>
        private int m_iLogFileAgeLimit;

        /// <summary>
        /// Both shorter overloads default the age limit to seven days.
        /// </summary>
        public LogUtility(string appPath, string sLogFileName) : this(appPath, sLogFileName, true, 7) { }
        public LogUtility(string appPath, string sLogFileName, bool LogProcessID) : this(appPath, sLogFileName, LogProcessID, 7) { }
        /// <summary>
        /// SingularLogFiles is assigned only after the chained constructor, including its age
        /// check, has run. The int.MaxValue limit still stops rotation then, because AddDays with
        /// that many days throws and the check's catch absorbs it.
        /// </summary>
        public LogUtility(string appPath, string sLogFileName, bool LogProcessID, bool SingularLogFiles) : this(appPath, sLogFileName, LogProcessID, SingularLogFiles ? int.MaxValue : 7) { this.SingularLogFiles = SingularLogFiles; }

        public LogUtility(string appPath, string sLogFileName, bool LogProcessID, int LogFileAgeLimit)
        {
            // An empty appPath becomes a lone backslash.
            if (appPath.EndsWith("\\")) {
                sAppPath = appPath;
            } else {
                sAppPath = appPath + "\\";
            }
            m_sLogFileName = sLogFileName;
            // Create the log directory if it does not exist yet
            if (!Directory.Exists(sAppPath)) {
                Directory.CreateDirectory(sAppPath);
            }
            sFullLogFilePath = sAppPath + sLogFileName;
            ProcessID = string.Empty;
            if (LogProcessID) {
                ProcessID = "[" + DateTime.Now.ToString("ssfffffff") + "]";
            }

            m_iLogFileAgeLimit = LogFileAgeLimit;

            // Runs last because it may call PostMessage, which needs sFullLogFilePath and
            // ProcessID already set.
            this.CheckLogFileAge();
        }

        public override object InitializeLifetimeService()
        {
            //Never expire the lease for the clr object which wraps this instance.
            return null;
        }

        public string LogFileDirectory {
            get { return sAppPath; }
        }

        public string LogFileName {
            get { return m_sLogFileName; }
        }

        public bool SingularLogFiles { get; private set; }

        private void CheckLogFileAge()
        {
            // Only a file that already exists and is not in singular mode can be rotated.
            if (File.Exists(this.sFullLogFilePath) && !SingularLogFiles) {
                try {
                    FileInfo infoLogFile = new FileInfo(this.sFullLogFilePath);
                    DateTime dtLogFile = infoLogFile.CreationTime;

                    // CreationTime carries a time of day while Today is midnight. A file created
                    // at 10:00 on day 0 with a limit of 7 gives day 7 10:00, which is not <= day 7
                    // 00:00, so it rotates on day 8.
                    if (dtLogFile.AddDays(this.m_iLogFileAgeLimit) <= DateTime.Today) {
                        // Written into the current file before the move, so this note ends up at
                        // the end of the backup.
                        this.PostMessage(string.Format("Backing up log file. Log file creation date is {0}. Log limit days is {1}.", dtLogFile, this.m_iLogFileAgeLimit));
                        FileInfo logFile = new FileInfo(this.sFullLogFilePath);
                        // Replace changes every ".log" in the path, including any in folder names.
                        // If the path has no ".log", ".bak" is appended to the log path instead.
                        string sBackupFilePath = this.sFullLogFilePath.Replace(".log", ".bak");
                        if (sBackupFilePath == this.sFullLogFilePath) {
                            sBackupFilePath = this.sFullLogFilePath + ".bak";
                        }

                        // MoveTo fails if the destination exists, so the old backup is deleted
                        // first; only one backup is ever kept.
                        if (File.Exists(sBackupFilePath)) {
                            FileInfo bakLogFile = new FileInfo(sBackupFilePath);
                            bakLogFile.Delete();
                        }
                        logFile.MoveTo(sBackupFilePath);
                    }
                } catch {
                    //Do not throw here, this is an opportunistic method.
                }
            }
        }

        public void PostMessage(string Message)
        {
            // The lock is static, so writes from every instance in this application domain are
            // serialized, including instances pointing at the same file.
            lock (StaticLock) {
                try {
                    StringBuilder sb = new StringBuilder();
                    string logDate = "[" + DateTime.Now.ToString() + "] ";
                    string pid = this.ProcessID;
                    sb.Append(logDate);
                    sb.Append(pid);
                    sb.Append(Message);
                    // The file is created explicitly and stamped with the current time, because
                    // CheckLogFileAge measures age from CreationTime.
                    if (!File.Exists(this.sFullLogFilePath)) {
                        using (File.Create(this.sFullLogFilePath)) {

                        }
                        File.SetCreationTime(this.sFullLogFilePath, DateTime.Now);
                    }
                    // The file exists by now, so the append flag is normally true; if it were
                    // false, StreamWriter would overwrite the file.
                    using (StreamWriter logWriter = new StreamWriter(this.sFullLogFilePath, File.Exists(this.sFullLogFilePath))) {
                        logWriter.WriteLine(sb.ToString());
                    }
                } catch {
                    //Do Nothing - if we can't post to the log file, what should we do?
                }
            }
        }

        /// <summary>
        /// Same write path as the string overload, but the text is the multi-line block from
        /// CreateErrorMessage, so one entry spans several lines.
        /// </summary>
        public void PostMessage(Exception e)
        {
            lock (StaticLock) {
                try {
                    string messageFromException = this.CreateErrorMessage(e);
                    StringBuilder sb = new StringBuilder();
                    string logDate = "[" + DateTime.Now.ToString() + "] ";
                    string pid = this.ProcessID;
                    sb.Append(logDate);
                    sb.Append(pid);
                    sb.Append(messageFromException);
                    if (!File.Exists(this.sFullLogFilePath)) {
                        using (File.Create(this.sFullLogFilePath)) {

                        }
                        File.SetCreationTime(this.sFullLogFilePath, DateTime.Now);
                    }
                    using (StreamWriter logWriter = new StreamWriter(this.sFullLogFilePath, File.Exists(this.sFullLogFilePath))) {
                        logWriter.WriteLine(sb.ToString());
                    }
                } catch {
                    //Do Nothing - if we can't post to the log file, what should we do?
                }
            }
        }

        /// <summary>
        /// Produces "[date] tag description (source) trace" on one entry; null parts append as
        /// nothing.
        /// </summary>
        public void PostMessage(string errorDescription, string errorSource, string errorStackTrace)
        {
            lock (StaticLock) {
                try {
                    StringBuilder sb = new StringBuilder();
                    string logDate = "[" + DateTime.Now.ToString() + "] ";
                    sb.Append(logDate);
                    string pid = this.ProcessID;
                    sb.Append(pid);
                    sb.Append(errorDescription);
                    sb.Append(" (");
                    sb.Append(errorSource);
                    sb.Append(") ");
                    sb.Append(errorStackTrace);
                    if (!File.Exists(this.sFullLogFilePath)) {
                        using (File.Create(this.sFullLogFilePath)) {

                        }
                        File.SetCreationTime(this.sFullLogFilePath, DateTime.Now);
                    }
                    using (StreamWriter logWriter = new StreamWriter(this.sFullLogFilePath, File.Exists(this.sFullLogFilePath))) {
                        logWriter.WriteLine(sb.ToString());
                    }
                } catch {
                    //Do Nothing - if we can't post to the log file, what should we do?
                }
            }
        }

        /// <summary>
        /// Starts the shared depth counter at zero for the recursive overload.
        /// </summary>
        private string CreateErrorMessage(Exception Error)
        {
            int CurrentDepth = 0;
            return CreateErrorMessage(Error, ref CurrentDepth);
        }

        /// <summary>
        /// Returns an empty string for a null exception. Otherwise it writes one labelled block
        /// ending in a blank line and recurses into InnerException, so at most MaxErrorDepth
        /// exceptions are written.
        /// </summary>
        private string CreateErrorMessage(Exception Error, ref int CurrentDepth)
        {
            StringBuilder stringBuilder = new StringBuilder();

            // Recursive Function, needs to Test for null and not go pass MaxErrorDepth
            if (Error != null && CurrentDepth < MaxErrorDepth) {
                stringBuilder.Append("Error Message : " + Error.Message);
                stringBuilder.Append(Environment.NewLine);
                stringBuilder.Append("Error Source : " + Error.Source);
                stringBuilder.Append(Environment.NewLine);
                stringBuilder.Append("Error Stack Trace : " + Error.StackTrace);
                stringBuilder.Append(Environment.NewLine);
                stringBuilder.Append(Environment.NewLine);

                // The counter is passed by ref, so every recursion level sees the incremented
                // depth.
                CurrentDepth = CurrentDepth + 1;

                stringBuilder.Append(this.CreateErrorMessage(Error.InnerException, ref CurrentDepth));
            }

            return stringBuilder.ToString();
        }

        private static readonly object StaticLock = new object();

        /// <summary>
        /// Unlike CreateErrorMessage, there are no labels, and blank lines appear only between
        /// exceptions. After the 21st exception is appended, currentDepth becomes 21 and exceeds
        /// 20, so at most 21 exceptions are written. A null argument gives an empty string.
        /// </summary>
        public static string GetMessageFromException(Exception e)
        {
            StringBuilder stringBuilder = new StringBuilder();
            int currentDepth = 0;
            while (e != null) {
                stringBuilder.Append(e.Message);
                stringBuilder.Append(Environment.NewLine);
                stringBuilder.Append(e.Source);
                stringBuilder.Append(Environment.NewLine);
                stringBuilder.Append(e.StackTrace);

                e = e.InnerException;
                currentDepth++;
                if (currentDepth > 20) break;
                if (e != null) {
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append(Environment.NewLine);
                }
            }
            return stringBuilder.ToString();
        }
    }
}
