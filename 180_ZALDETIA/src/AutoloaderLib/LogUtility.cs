/*
 * Writes timestamped lines to a log file in the application folder and moves that file aside once
 * it is a week old. The constructor fixes the folder path and reads the log file name from
 * autoloader.config, falling back to autoloader.log. It then checks the age of any existing log
 * once, and later PostMessage calls append to the resulting path.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Xml;
using System.Net.Sockets;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Creates an autoloader.log
    /// </summary>
    public class LogUtility
    {
        private const string sConfigFileName = "autoloader.config";

        private string sAppPath;
        private string sFullLogFilePath;
        private object m_oLocker = new object();

        /// <summary>
        /// A trailing backslash is added when missing, because file names are appended directly:
        /// C:\App becomes C:\App\ and the log path becomes C:\App\autoloader.log.
        /// </summary>
        public LogUtility(string appPath)
        {
            string sLogFile = "";

            if (appPath.EndsWith("\\"))
            {
                sAppPath = appPath;
            }
            else
            {
                sAppPath = appPath + @"\";
            }

            sLogFile = ParseConfigFile();
            sFullLogFilePath = sAppPath + sLogFile;
            CheckLogFileAge();
        }

        /// <summary>
        /// Reads the first line, which PostMessage starts with a bracketed timestamp. If that stamp
        /// plus 7 days falls on or before today's midnight, the log is renamed to a backup.
        /// DateTime.Today has no time part, so a first line stamped at 10:00 seven days ago gives
        /// 10:00 today, later than midnight, and the move waits one more day. An empty file is left
        /// alone. Any parse failure, such as a line without "]" or an unreadable stamp, is
        /// swallowed and the log is kept. After a move, the next PostMessage creates a fresh file.
        /// </summary>
        private void CheckLogFileAge()
        {
            if (File.Exists(sFullLogFilePath))
            { 
                StreamReader r1 = new StreamReader(sFullLogFilePath);
                string sLog = r1.ReadLine();
                r1.Close();

                if (sLog == null || sLog.Length == 0)
                {
                    return;
                }

                try
                {
                    // Takes the text between the leading "[" and the first "]" and parses it in
                    // the current culture, the form DateTime.Now.ToString produces when writing.
                    string sDateTime = sLog.Substring(1, sLog.IndexOf("]") - 1);
                    DateTime dLogDateTime = DateTime.Parse(sDateTime);
                    DateTime dLogAgeDateTime = dLogDateTime.AddDays(7);

                    if (dLogAgeDateTime <= DateTime.Today)
                    {
                        FileInfo oFileInfo = new FileInfo(sFullLogFilePath);
                        // Every "log" in the full path is replaced, including any in folder names,
                        // not only in the extension. A path without "log" gets ".bak" appended, so
                        // the backup name never equals the log path.
                        string sNewName = sFullLogFilePath.Contains("log") ? sFullLogFilePath.Replace("log", "bak") : sFullLogFilePath + ".bak";

                        // An older backup is deleted first because MoveTo fails when the
                        // destination file already exists.
                        if (File.Exists(sNewName))
                        {
                            FileInfo oTempFileInfo = new FileInfo(sNewName);
                            oTempFileInfo.Delete();
                        }

                        oFileInfo.MoveTo(sNewName);
                    }
                }
                catch
                {
                    //do nothing 
                }
            }
        }
        /// <summary>
        /// The lock keeps writes from different threads in this instance from interleaving. The
        /// file is opened and closed for each message.
        /// </summary>
        /// <summary>An error's line is marked as one.</summary>
        public void PostMessage(string errorDescription, string errorSource, bool isError)
        {
            // Non-error messages pass through unchanged, so both overloads write the same line
            // layout: "[stamp] text (source)".
            PostMessage((isError ? "ERROR: " : "") + errorDescription, errorSource);
        }

        public void PostMessage(string errorDescription, string errorSource)
        {
            lock (m_oLocker)
            {
                StringBuilder sb = new StringBuilder();

                string sDateTimeStamp = "[" + DateTime.Now.ToString() + "] ";

                sb.Append(sDateTimeStamp);
                sb.Append(errorDescription);
                sb.Append(" (");
                sb.Append(errorSource);
                sb.Append(")");

                // The two branches differ only in the StreamWriter append flag; when the file is
                // missing, false creates it.
                if (!File.Exists(sFullLogFilePath))
                {
                    StreamWriter sw = new StreamWriter(sFullLogFilePath, false);
                    sw.WriteLine(sb.ToString());
                    sw.Flush();
                    sw.Close();
                    sw = null;
                }
                else
                {
                    StreamWriter sw = new StreamWriter(sFullLogFilePath, true);
                    sw.WriteLine(sb.ToString());
                    sw.Flush();
                    sw.Close();
                    sw = null;
                }
            }
        }

        /// <summary>
        /// Reads the whole config as ASCII, parses it as XML, and scans the root's direct children
        /// for the first one with a LogFileName attribute. It returns the value of that node's
        /// first attribute. A missing config or a parse error gives the default autoloader.log. So
        /// does having no matching child, or reaching a child with no attribute map, such as a text
        /// or comment node, before a match.
        /// </summary>
        private string ParseConfigFile()
        {
            string retVal = "";
            string sConfigPath = sAppPath + sConfigFileName;
            bool success = false;

            if (File.Exists(sConfigPath))
            {
                try
                {
                    FileInfo fInfo = new System.IO.FileInfo(sConfigPath);
                    FileStream fr = fInfo.OpenRead();
                    byte[] btBuffer = new byte[fr.Length];
                    fr.Read(btBuffer, 0, (int)fr.Length);
                    string sConfigXML = System.Text.Encoding.ASCII.GetString(btBuffer);
                    fr.Close();

                    XmlDocument xDoc = new System.Xml.XmlDocument();
                    xDoc.LoadXml(sConfigXML);
                    XmlNode mainNode = xDoc.DocumentElement;

                    foreach (XmlNode node in mainNode.ChildNodes)
                    {
                        if (node.Attributes["LogFileName"] != null)
                        {
                            XmlNode mainChild = node;
                            XmlNamedNodeMap mainChildAttributes = mainChild.Attributes;
                            retVal = mainChildAttributes.Item(0).Value;
                            success = true;
                            break;
                        }

                    }
                }
                catch
                {
                    success = false;
                }

                
            }

            if (!success)
            {
                retVal = "autoloader.log";
            }

            return retVal;        
        }


    }
}
