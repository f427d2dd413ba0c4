/*
 * Drives the ftp command-line client for transfers, listings, deletes, directory creation and file
 * metadata. Every public command builds an ftp instruction and hands it to RunFTPCommand. That
 * method writes a script with login, optional debug and passive lines, a cd into the remote
 * directory, the command and quit, runs ftp over it through RunShellCommand, and returns the
 * captured output. Callers judge success by searching that text for fixed phrases or FTP reply
 * codes, and the listing methods read only the lines between a start marker and an end marker. The
 * constructor's server, user and password feed both the script and the FtpWebRequest fallback in
 * GetDateTimeStamp and GetFileSize, and with UseDebugMode on each run is appended to a log file
 * under the working directory.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Net;
using System.Globalization;

namespace FileUtilities
{
    /// <summary>
    /// Holds the connection settings and the marker phrases used to read the client's output; each
    /// public call starts a separate ftp process, so no connection stays open between calls.
    /// </summary>
    public class WindowsFTP
    {
        #region MemberFieldsAndProperties
        #region PrivateVariables
        private string m_sFTPServer = "";
        private string m_sFTPUser = "";
        /// <summary>
        /// Written as its own line of the script file, which is why RunFTPCommand rejects a value
        /// holding a line break.
        /// </summary>
        private string m_sFTPPassword = "";
        /// <summary>
        /// Compared as a substring of each lowercased output line, so it must stay lowercase; a
        /// match turns on collection of listing entries.
        /// </summary>
        private string m_sStartLineForGetList = "pening data channel for directory list";
        /// <summary>
        /// Same lowercase substring test; a match ends the scan of a listing.
        /// </summary>
        private string m_sFinalLineForGetList = "transfer ok";
        /// <summary>
        /// Despite the name, also checked after uploads and mget runs; either this phrase or the
        /// next one in the lowercased output counts as success.
        /// </summary>
        private string m_sTransferOkayOnDownload = "transfer ok";
        private string m_sTransferOkayOnDownload2 = "successfully transferred";
        /// <summary>
        /// Any lowercased output line containing this phrase makes the listing methods and
        /// GetFileSize throw.
        /// </summary>
        private string m_sDirectoryNotFound = "irectory not found";
        /// <summary>
        /// On by default: adds the debug instruction to every script and turns on the log writes in
        /// WriteDebugInformation.
        /// </summary>
        private bool m_bUseDebugMode = true;
        private string m_sDebugFilePath = "";
        /// <summary>
        /// When true, RunFTPCommand adds a LITERAL PASV line after login.
        /// </summary>
        private bool m_bPassiveMode = true;
        #region PublicProperties
        public bool PassiveMode
        {
            get
            {
                return (m_bPassiveMode);
            }
            set
            {
                m_bPassiveMode = value;
            }
        }
        public string DebugFilePath
        {
            get
            {
                return (m_sDebugFilePath);
            }
            set
            {
                m_sDebugFilePath = value;
            }
        }
        public bool UseDebugMode
        {
            get
            {
                return (m_bUseDebugMode);
            }
            set
            {
                m_bUseDebugMode = value;
            }
        }
        /// <summary>
        /// IsFinalLineForList lowercases each line before testing, so a value set here with
        /// uppercase letters never matches; reply 226 and the quit echo still end the scan.
        /// </summary>
        public string FinalLineForGetList
        {
            get
            {
                return (m_sFinalLineForGetList);
            }
            set
            {
                m_sFinalLineForGetList = value;
            }
        }
        /// <summary>
        /// Keep this lowercase for the same reason as FinalLineForGetList; reply 150 and the list
        /// echo still start collection.
        /// </summary>
        public string StartLineForGetList
        {
            get
            {
                return (m_sStartLineForGetList);
            }
            set
            {
                m_sStartLineForGetList = value;
            }
        }
        public string FTPServer
        {
            get
            {
                return (m_sFTPServer);
            }
            set
            {
                m_sFTPServer = value;
            }
        }
        public string FTPUser
        {
            get
            {
                return (m_sFTPUser);
            }
            set
            {
                m_sFTPUser = value;
            }
        }
        /// <summary>
        /// Read by RunFTPCommand on each run and by the fallback NetworkCredential, so a change
        /// takes effect on the next call.
        /// </summary>
        public string FTPPassword
        {
            get
            {
                return (m_sFTPPassword);
            }
            set
            {
                m_sFTPPassword = value;
            }
        }
        #endregion 
        #endregion
        #endregion
        #region Constructors
        /// <summary>
        /// Stores the login settings as given; nothing connects until a command runs.
        /// </summary>
        public WindowsFTP(string Host, string User, string Password)
        {
            m_sFTPServer = Host;
            m_sFTPUser = User;
            m_sFTPPassword = Password;

            m_sDebugFilePath = System.Environment.CurrentDirectory + @"\FTPLogging\FTPDebugInformation.txt";
        }
        #endregion 
        #region MemberMethods
        #region PrivateHelperMethods
        /// <summary>
        /// Appends one framed block (blank line, asterisk rule, optional timestamp, header, body)
        /// to FTPDebugLogging.txt in the FTPLogging folder, and returns at once when debug mode is
        /// off.
        /// </summary>
        private void WriteDebugInformation(string Header, string DebugInformation, bool AppendTime)
        {
            if (!m_bUseDebugMode)
            {
                return;
            }

            // Any failure creating the folder or writing the file is swallowed, so logging never
            // interrupts the ftp run it reports on.
            try
            {
                string sLocalDirectory = EnsureFTPLoggingDirectoryExists();
                // Adds a trailing separator so the file name can be appended directly.
                if (!sLocalDirectory.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
                {
                    sLocalDirectory += System.IO.Path.DirectorySeparatorChar;
                }

                using (StreamWriter sw = new StreamWriter(sLocalDirectory + "FTPDebugLogging.txt", true))
                {
                    sw.WriteLine("");
                    sw.WriteLine("******************************************");
                    if (AppendTime)
                    {
                        sw.WriteLine(System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString());
                        sw.WriteLine("");
                    }
                    sw.WriteLine(Header);
                    sw.WriteLine(DebugInformation);
                    sw.WriteLine("******************************************");
                    sw.WriteLine("");
                }
            }

            catch
            {
            }
        }
        /// <summary>
        /// Creates FTPLogging under the process's current directory on first use and returns its
        /// path without a trailing separator.
        /// </summary>
        private string EnsureFTPLoggingDirectoryExists()
        {
            string sDirectory = System.Environment.CurrentDirectory + @"\FTPLogging";
            if (!System.IO.Directory.Exists(sDirectory))
            {
                System.IO.Directory.CreateDirectory(sDirectory);
            }

            return (sDirectory);
        }
        /// <summary>
        /// Guards values spliced into the script: a carriage return or line feed would start a new
        /// script instruction, and when Quoted is set a double quote would close the quoted
        /// argument early. Null passes through unchanged, and the value is returned so callers can
        /// use it inline. Example: the file name "a\nquit" throws ArgumentException.
        /// </summary>
        private static string CheckScriptArgument(string Value, bool Quoted)
        {
            if (Value != null && (Value.IndexOfAny(new char[] { '\r', '\n' }) >= 0 || (Quoted && Value.IndexOf('"') >= 0)))
            {
                throw new ArgumentException("The value contains characters that cannot be passed to the ftp client: " + Value);
            }
            return (Value);
        }
        /// <summary>
        /// Runs one ftp session and returns its captured output, or an empty string when the run
        /// throws, so callers can call ToLower on the result without a null check.
        /// DirectoryOfContext is the working directory of the ftp process, which decides where
        /// relative local paths such as mget targets land, and WaitTimeMinutes bounds the run.
        /// </summary>
        private string RunFTPCommand(string DirToChangeTo, string Command, string DirectoryOfContext, int WaitTimeMinutes, bool RetrieveFTPServerResponses)
        {
            // Checked before the temp file exists, so a rejected value leaves no script behind.
            CheckScriptArgument(m_sFTPUser, false);
            CheckScriptArgument(m_sFTPPassword, false);
            CheckScriptArgument(DirToChangeTo, true);

            // GetTempFileName creates an empty file with a unique name; the script overwrites it
            // and the file is deleted after the run.
            string sTempFile = System.IO.Path.GetTempFileName();

            StringBuilder sb = new StringBuilder();
            // The user instruction, with the name and password on the next lines, logs in by hand;
            // this pairs with the -n flag below, which turns off automatic login.
            sb.AppendLine("user");
            sb.AppendLine(m_sFTPUser);
            // Offset where the password line starts, kept for masking the debug copy. Example: for
            // user bob, "user" plus a CR LF newline is 6 characters and "bob" plus newline is 5,
            // so the password starts at 11.
            int iDebugPasswordIndex = sb.Length;
            sb.AppendLine(m_sFTPPassword);
            if (m_bUseDebugMode)
            {
                sb.AppendLine("debug");
            }
            if (m_bPassiveMode)
            {
                sb.AppendLine("LITERAL PASV");
            }
            // Every command runs after a cd into the quoted remote directory, which is why
            // DirToChangeTo is checked for quotes as well as line breaks.
            sb.AppendLine("cd \"" + DirToChangeTo + "\"");
            // Command may span several lines, such as a bin or asc instruction followed by get or
            // put.
            sb.AppendLine(Command);
            sb.AppendLine("quit");

            // The script must be written before the builder is masked below; otherwise the client
            // would log in with the placeholder.
            System.IO.File.WriteAllText(sTempFile, sb.ToString(), System.Text.Encoding.ASCII);
            //Replace the password with a placeholder in calls to the debug report
            string sDebugInformation = sb.Remove(iDebugPasswordIndex, m_sFTPPassword.Length).Insert(iDebugPasswordIndex, "pwd").ToString();

            // -n turns off automatic login; -v hides remote server responses and is left out when
            // the caller wants them; -i turns off per-file prompting during mget; -s: names the
            // script file. The host comes last.
            string sArgs = " -n";
            if (!RetrieveFTPServerResponses)
            {
                sArgs += " -v";
            }
            sArgs += " -i";
            sArgs += " -s:\"" + sTempFile + "\" ";
            sArgs += m_sFTPServer;

            // Logs the full command line and the masked script before the run starts.
            WriteDebugInformation("About to run!  ftp" + sArgs + " inside " + DirectoryOfContext, sDebugInformation, true);

            RunShellCommand.RunShellCommand rsc = new RunShellCommand.RunShellCommand();

            string sResult = "";
            try
            {
                // Minutes become milliseconds: 480 gives 28,800,000 and 1440 gives 86,400,000,
                // well inside int range.
                sResult = rsc.Run("ftp", sArgs, "", DirectoryOfContext, WaitTimeMinutes * 1000 * 60);
                
                WriteDebugInformation("SUCCESS!  ftp" + sArgs + " inside " + DirectoryOfContext, sResult, true);
            }
            catch (Exception e)
            {
                WriteDebugInformation("ERROR!!!!  ftp" + sArgs + " inside " + DirectoryOfContext, e.ToString(), true);
                // Failure is reported as an empty string, which every caller treats as a missing
                // success phrase.
                sResult = "";
            }
            // Removes the script, which holds the password; a failure to delete is ignored so the
            // output is still returned.
            try
            {
                System.IO.File.Delete(sTempFile);
            }
            catch
            {
            }

            return (sResult);
        }

        #endregion 
        #region PublicCommands
        /// <summary>
        /// Returns true only when the lowercased output contains "deleted success"; a failed run, a
        /// missing file or a reply worded differently all give false.
        /// </summary>
        public bool DeleteRemoteFile(string RemoteDirectory, string RemoteFile)
        {
            string sCommand = @"delete """ + CheckScriptArgument(RemoteFile, true) + @"""";
            if (RunFTPCommand(RemoteDirectory, sCommand, System.Environment.CurrentDirectory, 30, false).ToLower().Contains("deleted success"))
            {
                return (true);
            }
            return (false);

        }
        /// <summary>
        /// Shortcut without the size check; returns an empty string on success or the output text
        /// otherwise.
        /// </summary>
        public string DownloadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile)
        {
            return DownloadFile(RemoteDirectory, LocalDirectory, RemoteFile, LocalFile, false);
        }
        /// <summary>
        /// Returns an empty string when the download counts as done, a fixed message when the
        /// client produced no output, or the full output otherwise. With VerifyFileSize the remote
        /// size is read first and the output text is ignored: success is judged by the local file's
        /// length alone, and a mismatch or a missing file throws ApplicationException.
        /// </summary>
        public string DownloadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile, bool VerifyFileSize)
        {
            #region VerifyFileSizeConstructs
            // Stays -1 when verification is off; it is compared only when VerifyFileSize is true.
            long lRemoteSize = -1;
            if (VerifyFileSize)
            {
                //Get the file size from the ftp server
                lRemoteSize = GetFileSize(RemoteDirectory, RemoteFile);
            }

            #endregion

            // Creates the local directory and any missing parents before the client writes into
            // it.
            if (!System.IO.Directory.Exists(LocalDirectory))
            {
                System.IO.Directory.CreateDirectory(LocalDirectory);
            }
            if (!LocalDirectory.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                LocalDirectory += System.IO.Path.DirectorySeparatorChar;
            }
            string sCommand = "";
            // The transfer type is chosen from the remote name: bin when the check reports it as
            // binary, asc otherwise. The local target is LocalDirectory plus LocalFile, quoted.
            if (FileUtilities.IsFileBinary(RemoteFile))
            {
                sCommand = "bin" + Environment.NewLine + @"get """ + CheckScriptArgument(RemoteFile, true) + @""" """ + CheckScriptArgument(LocalDirectory + LocalFile, true) + "\"";
            }
            else
            {
                sCommand = "asc" + Environment.NewLine + @"get """ + CheckScriptArgument(RemoteFile, true) + @""" """ + CheckScriptArgument(LocalDirectory + LocalFile, true) + "\"";
            }
            bool bReturnFTPServerMessages = false;

            // Allows up to 480 minutes per download.
            string sMessage = RunFTPCommand(RemoteDirectory, sCommand, System.Environment.CurrentDirectory, 480, bReturnFTPServerMessages);

            #region VerifyFileSize
            if (VerifyFileSize)
            {
                System.IO.FileInfo fi = new System.IO.FileInfo(LocalDirectory + LocalFile);
                if (!fi.Exists)
                {
                    throw new ApplicationException("The local file " + LocalDirectory + LocalFile + " does not exist.  Therefore, the size cannot be obtained for comparison");
                }
                // Example: a remote size of 2048 bytes and a local size of 2000 bytes throws, with
                // both sizes in the message.
                if (lRemoteSize != fi.Length)
                {
                    throw new ApplicationException("The size of the local file " + LocalDirectory + LocalFile + " [" + fi.Length.ToString() + "] does not match the size of the file " + RemoteDirectory + RemoteFile + " found on the server [" + lRemoteSize.ToString() + "]");
                }
                return (string.Empty);
            }
            #endregion
            if (string.IsNullOrEmpty(sMessage))
            {
                return ("The ftp client run failed and produced no output.");
            }
            string sLowerResult = sMessage.ToLower();
            // Either success phrase in the lowercased output counts; otherwise the raw output goes
            // back to the caller for diagnosis.
            if (sLowerResult.Contains(m_sTransferOkayOnDownload) || sLowerResult.Contains(m_sTransferOkayOnDownload2))
            {
                return (string.Empty);
            }
            return (sMessage);
        }

        /// <summary>
        /// Fetches every remote file matching the mask into LocalDirectory with mget. The ftp
        /// process starts with LocalDirectory as its working directory, which is where mget writes
        /// the files, and -i stops it from prompting for each one.
        /// </summary>
        public bool DownloadAllFilesInDirectory(string RemoteDirectory, string LocalDirectory, string RemoteFileMask, bool BinaryMode)
        {
            if (!System.IO.Directory.Exists(LocalDirectory))
            {
                System.IO.Directory.CreateDirectory(LocalDirectory);
            }
            if (!LocalDirectory.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                LocalDirectory += System.IO.Path.DirectorySeparatorChar;
            }
            // A null or empty mask becomes *, which fetches the whole remote directory.
            if (string.IsNullOrEmpty(RemoteFileMask))
            {
                RemoteFileMask = "*";
            }
            string sCommand = "";
            if (BinaryMode)
            {
                // The mask is sent unquoted and checked only for line breaks, so wildcards reach
                // mget as typed.
                sCommand = "bin" + Environment.NewLine + "mget " + CheckScriptArgument(RemoteFileMask, false);
            }
            else
            {
                sCommand = "asc" + Environment.NewLine + "mget " + CheckScriptArgument(RemoteFileMask, false);
            }
            // Allows up to 1440 minutes; the result is true when a success phrase appears anywhere
            // in the output, so one reported transfer among several is enough.
            string sLowerResult = RunFTPCommand(RemoteDirectory, sCommand, LocalDirectory, 1440, false).ToLower();
            if (sLowerResult.Contains(m_sTransferOkayOnDownload) || sLowerResult.Contains(m_sTransferOkayOnDownload2))
            {
                return (true);
            }
            return (false);
        }
        /// <summary>
        /// Returns false without running ftp when the local file is missing; otherwise returns true
        /// once a success phrase appears in either of up to two runs.
        /// </summary>
        public bool UploadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile)
        {
            if (!LocalDirectory.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                LocalDirectory += System.IO.Path.DirectorySeparatorChar;
            }
            if (!System.IO.File.Exists(LocalDirectory + LocalFile))
            {
                return (false);
            }
            string sCommand = "";
            // The transfer type is picked from the local file name, mirroring DownloadFile's check
            // on the remote name.
            if (FileUtilities.IsFileBinary(LocalFile))
            {
                sCommand = "bin" + Environment.NewLine + @"put """ + CheckScriptArgument(LocalDirectory + LocalFile, true) + @""" """ + CheckScriptArgument(RemoteFile, true) + "\"";
            }
            else
            {
                sCommand = "asc" + Environment.NewLine + @"put """ + CheckScriptArgument(LocalDirectory + LocalFile, true) + @""" """ + CheckScriptArgument(RemoteFile, true) + "\"";
            }
            //First try the upload without the server responses
            string sLowerResult = RunFTPCommand(RemoteDirectory, sCommand, System.Environment.CurrentDirectory, 480, false).ToLower();
            // The second run drops -v so server replies are included in the output, where the
            // success phrase may appear; it repeats the put, so the file is sent again.
            if (sLowerResult.Contains(m_sTransferOkayOnDownload) || sLowerResult.Contains(m_sTransferOkayOnDownload2))
            {
                return true;
            }
            //Then try it with the server responses
            sLowerResult = RunFTPCommand(RemoteDirectory, sCommand, System.Environment.CurrentDirectory, 480, true).ToLower();
            if (sLowerResult.Contains(m_sTransferOkayOnDownload) || sLowerResult.Contains(m_sTransferOkayOnDownload2))
            {
                return true;
            }
            return (false);
        }

        /// <summary>
        /// Creates a directory in the directory given
        /// </summary>
        /// <param name="RemoteDirectory">The remote directory</param>
        /// <param name="DirectoryToCreate">The directory to create</param>
        public void CreateDirectory(string RemoteDirectory, string DirectoryToCreate)
        {
            // Quoting keeps a name with spaces as one argument; the output is discarded and the
            // run gets only a two-minute limit.
            string sCommand = @"mkdir """ + CheckScriptArgument(DirectoryToCreate, true) + "\"";
            //We are assuming the success of this
            RunFTPCommand(RemoteDirectory, sCommand, System.Environment.CurrentDirectory, 2, false);
        }

        /// <summary>
        /// Validates the login.
        /// </summary>
        /// <returns>true if successful, false if not</returns>
        public bool ValidateLogin()
        {
            bool bReturnVal = true;
            // Runs dir in the login directory, since cd "." does not move, with a ten-minute
            // limit.
            string sMessage = RunFTPCommand(".", "dir", System.Environment.CurrentDirectory, 10, false);
            // Only these three case-sensitive texts count as failure; any other output, including
            // the empty string RunFTPCommand returns when the run throws, yields true.
            if (sMessage.Contains("Login failed") || sMessage.Contains("Unknown host") || sMessage.Contains("Connection closed by remote host"))
            {
                bReturnVal = false;
            }
            return (bReturnVal);
        }

        /// <summary>
        /// Returns the folders for the given directory.
        /// </summary>
        /// <param name="DirectoryToGetFoldersFor">The directory to get folders for.</param>
        /// <param name="mask">The mask to filter results upon.</param>
        public List<string> GetFolderList(string DirectoryToGetFoldersFor, string mask)
        {
            // Walks the dir output as a small state machine: lines before the start marker are
            // skipped, each later line goes to FTPShared.GetFileOrFolderName with Folder, and the
            // end marker stops the walk.
            List<string> alReturnVals = new List<string>();

            string sCommand = "dir";

            // The mask is appended to dir unquoted.
            if (!string.IsNullOrEmpty(mask))
            {
                sCommand += " " + CheckScriptArgument(mask, false);
            }

            // Splitting on NewLine with RemoveEmptyEntries drops blank lines; any stray CR or LF
            // left in a line is stripped next.
            string[] saLines = RunFTPCommand(DirectoryToGetFoldersFor, sCommand, System.Environment.CurrentDirectory, 10, false)
                .Split(new string[] { Environment.NewLine }, System.StringSplitOptions.RemoveEmptyEntries);
            bool bStartAccepting = false;
            foreach (string sLine in saLines)
            {
                string sTextLine = sLine.Replace("\r", "").Replace("\n","");
                // Checked on every line, before or after the start marker, so a missing remote
                // directory throws instead of returning an empty list.
                if (sTextLine.ToLower().Contains(m_sDirectoryNotFound))
                {
                    throw new ApplicationException("Directory not found on ftp server");
                }
                // The end test runs before the start test, so a line matching both ends the walk
                // without collecting anything.
                if (IsFinalLineForList(sTextLine))
                {
                    break;
                }
                if (IsStartLineForList(sTextLine))
                {
                    // A later start marker just sets the flag again; with debug on, the list echo
                    // and the 150 reply both qualify.
                    bStartAccepting = true;
                }
                else if (bStartAccepting)
                {
                    string sFileName = FTPShared.GetFileOrFolderName<string>(sTextLine, FTPObjectType.Folder, new FTPShared.ProcessLine<string>(FTPShared.ProcessFileOrFolderName), false);
                    // Null or empty results from the parser are skipped.
                    if (!string.IsNullOrEmpty(sFileName))
                    {
                        alReturnVals.Add(sFileName);
                    }
                }
            }
            return (alReturnVals);
        }
        /// <summary>
        /// Gets a files list for a directory.  A more verbose wrapper for the "dir" command from ftp
        /// </summary>
        /// <param name="DirectoryToGetFilesFor">The directory to get files for.</param>
        /// <param name="mask">The mask.</param>
        public List<string> GetFileList(string DirectoryToGetFilesFor, string mask)
        {
            // Same scan as GetFolderList, but passes File instead of Folder to the parser.
            List<string> alReturnVals = new List<string>();

            string sCommand = "dir";

            if (!string.IsNullOrEmpty(mask))
            {
                sCommand += " " + CheckScriptArgument(mask, false);
            }

            string[] saLines = RunFTPCommand(DirectoryToGetFilesFor, sCommand, System.Environment.CurrentDirectory, 10, false)
                .Split(new string[] { Environment.NewLine }, System.StringSplitOptions.RemoveEmptyEntries);
            bool bStartAccepting = false;
            foreach (string sLine in saLines)
            {
                string sTextLine = sLine.Replace("\r", "").Replace("\n", "");
                if (sTextLine.ToLower().Contains(m_sDirectoryNotFound))
                {
                    throw new ApplicationException("Directory not found on ftp server");
                }
                if (IsFinalLineForList(sTextLine))
                {
                    break;
                }
                if (IsStartLineForList(sTextLine))
                {
                    bStartAccepting = true;
                }
                else if (bStartAccepting)
                {
                    string sFileName = FTPShared.GetFileOrFolderName<string>(sTextLine, FTPObjectType.File, new FTPShared.ProcessLine<string>(FTPShared.ProcessFileOrFolderName), false);
                    if (!string.IsNullOrEmpty(sFileName))
                    {
                        alReturnVals.Add(sFileName);
                    }
                }
            }
            return (alReturnVals);
        }
        /// <summary>
        /// Gets a files list for a directory with the modified dates.  A more verbose wrapper for the "dir" command from ftp
        /// </summary>
        /// <param name="DirectoryToGetFilesFor">The directory to get files for.</param>
        /// <param name="mask">The mask.</param>
        public List<KeyValuePair<string, DateTime>> GetFileListWithModifiedDate(string DirectoryToGetFilesFor, string mask)
        {
            // Same scan again; the parser builds an FTPFileCouplet per line, and only its FileName
            // and FileModifiedDate are kept, as pairs.
            List<KeyValuePair<string, DateTime>> alReturnVals = new List<KeyValuePair<string, DateTime>>();

            string sCommand = "dir";

            if (!string.IsNullOrEmpty(mask))
            {
                sCommand += " " + CheckScriptArgument(mask, false);
            }

            string[] saLines = RunFTPCommand(DirectoryToGetFilesFor, sCommand, System.Environment.CurrentDirectory, 10, false)
                .Split(new string[] { Environment.NewLine }, System.StringSplitOptions.RemoveEmptyEntries);
            bool bStartAccepting = false;
            foreach (string sLine in saLines)
            {
                string sTextLine = sLine.Replace("\r", "").Replace("\n", "");
                if (sTextLine.ToLower().Contains(m_sDirectoryNotFound))
                {
                    throw new ApplicationException("Directory not found on ftp server");
                }
                if (IsFinalLineForList(sTextLine))
                {
                    break;
                }
                if (IsStartLineForList(sTextLine))
                {
                    bStartAccepting = true;
                }
                else if (bStartAccepting)
                {
                    FTPFileCouplet fc = FTPShared.GetFileOrFolderName<FTPFileCouplet>(sTextLine, FTPObjectType.File, new FTPShared.ProcessLine<FTPFileCouplet>(FTPShared.ProcessFileNameAndSizeAndModifiedDate), false);
                    // A null couplet means the line yielded no entry, and it is skipped.
                    if (fc != null)
                    {
                        alReturnVals.Add(new KeyValuePair<string, DateTime>(fc.FileName, fc.FileModifiedDate));
                    }
                }
            }
            return (alReturnVals);
        }

        /// <summary>
        /// Start marker: the configured phrase, reply code 150 at the start of the line, or the
        /// echoed list command. The text is lowercased first, so the configured phrase must be
        /// lowercase.
        /// </summary>
        private bool IsStartLineForList(string Text)
        {
            Text = Text.ToLower();
            bool bRetVal = Text.Contains(m_sStartLineForGetList) 
                || Text.StartsWith("150") 
                || Text.Contains("---> list");
            return (bRetVal);
        }
        /// <summary>
        /// End marker: the configured phrase, reply code 226 at the start of the line, or the
        /// echoed quit; the quit echo bounds the walk when no 226 line appears.
        /// </summary>
        private bool IsFinalLineForList(string Text)
        {
            Text = Text.ToLower();
            bool bRetVal = Text.Contains(m_sFinalLineForGetList)
                || Text.StartsWith("226")
                || Text.Contains("---> quit");
            return (bRetVal);
        }
        /// <summary>
        /// Same scan as GetFileList, but returns the FTPFileCouplet objects whole.
        /// </summary>
        public List<FTPFileCouplet> GetFileListWithSizes(string DirectoryToGetFilesFor, string mask)
        {
            #region Variables
            List<FTPFileCouplet> alReturnVals = new List<FTPFileCouplet>();
            string sCommand = "dir";
            #endregion Variables

            if (!string.IsNullOrEmpty(mask))
            {
                sCommand += " " + CheckScriptArgument(mask, false);
            }

            string[] saLines = RunFTPCommand(DirectoryToGetFilesFor, sCommand, System.Environment.CurrentDirectory, 10, false)
                .Split(new string[] { Environment.NewLine }, System.StringSplitOptions.RemoveEmptyEntries);
            bool bStartAccepting = false;
            foreach (string sLine in saLines)
            {
                string sTextLine = sLine.Replace("\r", "").Replace("\n","");
                if (sTextLine.ToLower().Contains(m_sDirectoryNotFound))
                {
                    throw new ApplicationException("Directory not found on ftp server");
                }
                if (IsFinalLineForList(sTextLine))
                {
                    break;
                }
                if (IsStartLineForList(sTextLine))
                {
                    bStartAccepting = true;
                }
                else if ( bStartAccepting )
                {
                    FTPFileCouplet fc = FTPShared.GetFileOrFolderName<FTPFileCouplet>(sTextLine, FTPObjectType.File, new FTPShared.ProcessLine<FTPFileCouplet>(FTPShared.ProcessFileNameAndSizeAndModifiedDate), false); 
                    if (fc != null)
                    {
                         alReturnVals.Add(fc);
                    }
                }
            }
            return (alReturnVals);
        }
        /// <summary>
        /// Sends MDTM through the ftp client up to twice, first with -v and then with server
        /// replies shown, and returns the first line that starts with 213 and parses as a
        /// timestamp. If neither run yields one, it falls back to FtpWebRequest, whose exceptions
        /// reach the caller; no path returns null.
        /// </summary>
        public DateTime? GetDateTimeStamp(string DirectoryThatContainsFile, string FileName)
        {
            DateTime dtReturnVal;
            #region ftp connection
            for (int iX = 0; iX <= 1; iX++)
            {
                // iX==1 makes only the second run request server replies.
                string[] saResponse = RunFTPCommand(DirectoryThatContainsFile, "quote MDTM \"" + CheckScriptArgument(FileName, true) + "\"", System.Environment.CurrentDirectory, 10, iX==1)
                    .Split(new string[] { Environment.NewLine }, System.StringSplitOptions.RemoveEmptyEntries);

                foreach (string sResponse in saResponse)
                {
                    // Substring(4) skips the 213 code and its space, leaving 14 digits in
                    // yyyyMMddHHmmss form; AssumeUniversal reads them as UTC, and the result is
                    // converted to local time.
                    if ((sResponse.StartsWith("213")) && (DateTime.TryParseExact(sResponse.Substring(4).TrimEnd('\r'), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal, out dtReturnVal)))
                    {
                        return (dtReturnVal);
                    }
                }

            }
            #endregion 
            #region http connection
            // The URL joins server, directory and file name with / exactly as given.
            FtpWebRequest request = (FtpWebRequest)WebRequest.Create("ftp://" + FTPServer + "/" + DirectoryThatContainsFile + "/" + FileName);
            request.Method = "MDTM";

            request.Credentials = new NetworkCredential(FTPUser,FTPPassword);
            FtpWebResponse ftpresponse = (FtpWebResponse)request.GetResponse();
            // LastModified comes from the response, which is closed right after.
            dtReturnVal = ftpresponse.LastModified;
            ftpresponse.Close();
            #endregion 
            return (dtReturnVal);
        }
        /// <summary>
        /// Same two-run pattern as GetDateTimeStamp, using the SIZE command, with FtpWebRequest as
        /// the fallback.
        /// </summary>
        public long GetFileSize(string DirectoryThatContainsFile, string FileName)
        {
            #region ftp connection
            for (int iX = 0; iX <= 1; iX++)
            {
                // literal sends the line to the server as is, so the quoted name goes out in a raw
                // SIZE request.
                string[] saResponse = RunFTPCommand(DirectoryThatContainsFile, "literal size \"" + CheckScriptArgument(FileName, true) + "\"", System.Environment.CurrentDirectory, 10, iX==1)
                    .Split(new string[] { Environment.NewLine }, System.StringSplitOptions.RemoveEmptyEntries);

                foreach (string sResponse in saResponse)
                {
                    string sTextLine = sResponse.Replace("\r", "").Replace("\n", "");
                    if (sTextLine.ToLower().Contains(m_sDirectoryNotFound))
                    {
                        throw new ApplicationException("Directory not found on ftp server");
                    }
                    // Example: "213 1024" gives Substring(4) = "1024", which is returned as 1024;
                    // a non-numeric remainder makes Convert.ToInt64 throw.
                    if (sTextLine.ToLower().Trim().StartsWith("213 "))
                    {
                        return (Convert.ToInt64(sTextLine.Substring(4)));
                    }
                }
            }
            #endregion 
            #region http connection
            FtpWebRequest request = (FtpWebRequest)WebRequest.Create("ftp://" + FTPServer + "/" + DirectoryThatContainsFile + "/" + FileName);

            request.Method = "SIZE";
            request.Credentials = new NetworkCredential(FTPUser, FTPPassword);
            
            FtpWebResponse ftpresponse = (FtpWebResponse)request.GetResponse();
            // ContentLength holds the reported size; the response is closed before returning.
            long lSize = ftpresponse.ContentLength;
            ftpresponse.Close();
            #endregion 
            return (lSize);
        }
        #endregion 
        #endregion 
    }

    /// <summary>
    /// Tells FTPShared.GetFileOrFolderName which kind of listing entry the caller wants:
    /// GetFolderList passes Folder and the other listing methods pass File.
    /// </summary>
    enum FTPObjectType
    {
        File,
        Folder
    }
}
