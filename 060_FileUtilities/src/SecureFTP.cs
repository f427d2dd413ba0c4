/*
 * Wraps an SSH.NET SftpClient to list, download, upload, rename, delete and inspect files on one
 * SFTP server, either directly or through a proxy. Most public operations follow the same path:
 * convert backslashes in the remote path to forward slashes, call Connect, set a per-step
 * OperationTimeout, often change the remote working directory, and then run the client call using
 * names relative to that directory. Afterwards they either call DisconnectAndReset or call Reset,
 * which returns the working directory to "/" and restores the infinite timeout. That shared
 * working directory and timeout live on the one client instance, so calls on the same object must
 * not overlap. Failures usually surface as IOException, except that DownloadFile returns an error
 * string and DeleteRemoteFile returns false.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Renci.SshNet;
using Renci.SshNet.Sftp;
using System.Text.RegularExpressions;

namespace FileUtilities
{
    /// <summary>
    /// Holds one SftpClient for its whole lifetime. No connection is opened until the first
    /// operation calls Connect, and after Dispose the client reference is null, so the instance
    /// cannot be used again.
    /// </summary>
    public class SecureFTP : IDisposable
    {
        /// <summary>
        /// The numeric values are cast straight to SSH.NET's ProxyTypes in the proxy constructor,
        /// so they must keep lining up with that enum. HttpConnect is only an alias, so it and Http
        /// both have the value 3.
        /// </summary>
        public enum ProxyType
        {
            None = 0,
            Socks4 = 1,
            Socks5 = 2,
            Http = 3,
            HttpConnect = Http
        }


        /// <summary>
        /// Shared by every operation, and its working directory and OperationTimeout carry over
        /// from one call to the next.
        /// </summary>
        SftpClient m_oClient;
        /// <summary>
        /// Applied to SftpClient.BufferSize by both constructors, giving 31744 bytes per read or
        /// write request.
        /// </summary>
        const uint DEFAULT_BUFFER_SIZE = 31744;
        /// <summary>
        /// The wrapper's own record of having connected. DisconnectAndReset clears it so the next
        /// Connect opens a fresh session even if the client still reports a connection.
        /// </summary>
        bool m_bIsConnected;
        /// <summary>
        /// A span of -1 milliseconds, the same value as Timeout.InfiniteTimeSpan, so it means no
        /// time limit. Reset restores it between operations.
        /// </summary>
        TimeSpan DEFAULT_TIMEOUT = new TimeSpan(0, 0, 0, 0, -1);


        /// <summary>
        /// Uses SftpClient's host, user and password constructor, which connects on the default SSH
        /// port 22.
        /// </summary>
        public SecureFTP(string Host, string User, string Password)
        {
            m_oClient = new SftpClient(Host, User, Password);
            m_oClient.BufferSize = DEFAULT_BUFFER_SIZE;
        }

        /// <summary>
        /// The SSH port is fixed at 22 here. An empty or null ProxyPort becomes 0, while a
        /// non-numeric value makes Convert.ToInt32 throw, and that is rethrown below as an
        /// IOException.
        /// </summary>
        public SecureFTP(string Host, string User, string Password, ProxyType ProxyType, string ProxyHost, string ProxyPort, string ProxyUser, string ProxyPassword)
        {
            DEFAULT_TIMEOUT = new TimeSpan(0, 0, 0, 0, -1);
            try
            {
                // The cast is by number, so for example ProxyType.Socks5 (2) becomes the
                // ProxyTypes member whose value is 2.
                ProxyTypes proxyType = (ProxyTypes)ProxyType;

                ConnectionInfo oConnectionInfo = new ConnectionInfo(Host, 22, User, proxyType, ProxyHost,
                    string.IsNullOrEmpty(ProxyPort) ? 0 : Convert.ToInt32(ProxyPort), ProxyUser, ProxyPassword,
                    new PasswordAuthenticationMethod(User, Password));

                m_oClient = new SftpClient(oConnectionInfo);

                m_oClient.BufferSize = DEFAULT_BUFFER_SIZE;
            }
            catch (Exception ex)
            {
                throw new IOException("Exception occurred while creating the connection info for the SFTP server via a proxy port: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Can be called more than once, because the null check skips the second call.
        /// </summary>
        public void Dispose()
        {
            if (m_oClient != null)
            {
                m_oClient.Dispose();
                m_oClient = null;
            }
        }

        /// <summary>
        /// Calls Reset first so the working directory is back at "/", then clears the flag and
        /// disconnects. Every exception is swallowed, including the one that follows a call after
        /// Dispose, so this cleanup step never throws to its callers.
        /// </summary>
        public void DisconnectAndReset()
        {
            try
            {
                Reset();
                m_bIsConnected = false;
                m_oClient.Disconnect();
            }
            catch
            {

            }
        }
        /// <summary>
        /// Because Reset calls Connect, it reconnects a dropped session before moving to "/".
        /// Failures are ignored, and if ChangeDirectory throws, the 10-second timeout stays in
        /// place until the next operation sets its own.
        /// </summary>
        void Reset()
        {
            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory("/");
                m_oClient.OperationTimeout = DEFAULT_TIMEOUT;

            }
            catch
            {

            }
        }

        /// <summary>
        /// Connects only when needed and wraps any failure in an IOException. OperationTimeout
        /// stays at 20 seconds after this returns, so each caller sets its own limit straight
        /// afterwards.
        /// </summary>
        public void Connect()
        {
            try
            {
                // Both checks are needed. The flag is false after DisconnectAndReset, and
                // IsConnected is false when the server has dropped the session even though the
                // flag is still true.
                if (!m_bIsConnected || !m_oClient.IsConnected)
                {
                    m_oClient.OperationTimeout = new TimeSpan(0, 0, 20);
                    m_oClient.Connect();
                    m_bIsConnected = true;
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Exception occurred while connecting to the SFTP server: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns true when the path exists on the server. Nothing here is inside a try block, so
        /// errors from Connect arrive as IOException and errors from the Exists call propagate
        /// unwrapped.
        /// </summary>
        public bool Exists(string RemoteDirectory, bool Disconnect)
        {
            bool bExists = false;

            RemoteDirectory = FixRemoteDirectory(RemoteDirectory);
            Connect();
            m_oClient.OperationTimeout = new TimeSpan(0, 2, 0);

            if (m_oClient.Exists(RemoteDirectory))
            {
                bExists = true;
            }
            else
            {
                bExists = false;
            }

            if (Disconnect)
            {
                DisconnectAndReset();
            }
            else
            {
                Reset();
            }

            return bExists;
        }

        /// <summary>
        /// DirectoryToCreate is created relative to RemoteDirectory because of the ChangeDirectory
        /// call. Any failure, including a failure to connect, is rethrown as an IOException naming
        /// both paths.
        /// </summary>
        public void CreateDirectory(string RemoteDirectory, string DirectoryToCreate, bool Disconnect)
        {
            RemoteDirectory = FixRemoteDirectory(RemoteDirectory);
            try
            {
                Connect();
                // The usual pattern: 10 seconds to change directory, then 2 minutes for the
                // operation itself.
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(RemoteDirectory);
                m_oClient.OperationTimeout = new TimeSpan(0, 2, 0);
                m_oClient.CreateDirectory(DirectoryToCreate);
                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to create directory " + DirectoryToCreate + " in " + RemoteDirectory + ". " + ex.Message, ex);
            }
        }

        /// <summary>
        /// OldFile and NewFile are both resolved against RemoteDirectory after the directory
        /// change, so relative names keep the file in that directory.
        /// </summary>
        public void RenameRemoteFile(string RemoteDirectory, string OldFile, string NewFile, bool Disconnect)
        {
            RemoteDirectory = FixRemoteDirectory(RemoteDirectory);
            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(RemoteDirectory);
                m_oClient.OperationTimeout = new TimeSpan(0, 2, 0);
                m_oClient.RenameFile(OldFile, NewFile);

                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to rename " + OldFile + " to " + NewFile + " in " + RemoteDirectory + ". " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns true on success and false on any failure, including failure to connect or to
        /// change directory. It never throws once FixRemoteDirectory has run. It disconnects every
        /// time, whatever the outcome.
        /// </summary>
        public bool DeleteRemoteFile(string RemoteDirectory, string RemoteFile)
        {
            RemoteDirectory = FixRemoteDirectory(RemoteDirectory);
            bool bSuccessful = true;
            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(RemoteDirectory);
                m_oClient.OperationTimeout = new TimeSpan(0, 3, 0);
                m_oClient.DeleteFile(RemoteFile);
            }
            catch
            {
                bSuccessful = false;
            }

            DisconnectAndReset();

            return bSuccessful;
        }

        /// <summary>
        /// Uses the defaults of no size check and disconnecting afterwards.
        /// </summary>
        public string DownloadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile)
        {
            return DownloadFile(RemoteDirectory, LocalDirectory, RemoteFile, LocalFile, false, true);
        }

        /// <summary>
        /// Passing true as the Obsolete error flag makes every call to this overload a compile
        /// error. Its body ignores the bool and uses the same defaults as the four-argument
        /// overload.
        /// </summary>
        [Obsolete("Carefully review the source control history for your file to determine whether this boolean was intended to be Disconnect or VerifyFileSize, and then switch to using the overload that has both parameters. " +
            "Historically two different copies of this library had conflicting overloads: one copy had an overload with just Disconnect and one copy had an overload with just VerifyFileSize", true)]
        public string DownloadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile, bool VerifyFileSizeOrDisconnect)
        {
            return DownloadFile(RemoteDirectory, LocalDirectory, RemoteFile, LocalFile, false, true);
        }

        /// <summary>
        /// Returns an empty string on success and a readable message on failure, and does not throw
        /// for errors inside the try. With Disconnect false, Reset leaves the session open in "/".
        /// </summary>
        public string DownloadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile, bool VerifyFileSize, bool Disconnect)
        {
            RemoteDirectory = FixRemoteDirectory(RemoteDirectory);
            string strError = string.Empty;
            try
            {
                // Keeps the value -1 unless VerifyFileSize asks for the server size.
                long iServerFileSize = -1;
                if (VerifyFileSize)
                {
                    // Passing false makes GetFileSize call Reset, which keeps the session open but
                    // moves back to "/". That is why the code below changes into RemoteDirectory
                    // again.
                    iServerFileSize = GetFileSize(RemoteDirectory, RemoteFile, false);
                }

                Connect();

                // Makes later concatenation work, so on Windows "C:\data" becomes "C:\data\" and
                // the file lands at "C:\data\" + LocalFile.
                if (!LocalDirectory.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    LocalDirectory = LocalDirectory + Path.DirectorySeparatorChar.ToString();
                }

                if (!Directory.Exists(LocalDirectory))
                {
                    Directory.CreateDirectory(LocalDirectory);
                }
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(RemoteDirectory);

                // FileMode.Create overwrites an existing local file of the same name.
                using (FileStream oFile = new FileStream(LocalDirectory + LocalFile, FileMode.Create, FileAccess.ReadWrite))
                {
                    // Allows a single transfer to run for up to 8 hours.
                    m_oClient.OperationTimeout = new TimeSpan(8, 0, 0);
                    m_oClient.DownloadFile(RemoteFile, oFile);
                }

                if (VerifyFileSize)
                {
                    var localFile = new FileInfo(LocalDirectory + LocalFile);
                    if (!localFile.Exists)
                    {
                        throw new ApplicationException("The local file " + LocalDirectory + LocalFile + " does not exist. Therefore, the size cannot be obtained for comparison.");
                    }
                    // Compares byte counts. For example, a server size of 1048576 with a local
                    // length of 1048000 throws, and the message becomes the returned error string.
                    if (iServerFileSize != localFile.Length)
                    {
                        throw new ApplicationException("The size of the local file " + LocalDirectory + LocalFile + " [" + localFile.Length + "] does not match the size of the file " + RemoteDirectory + RemoteFile + " found on the server [" + iServerFileSize + "]");
                    }
                }
            }
            catch (Exception ex)
            {
                // Holds only the outer description and the inner exception's message, not the
                // stack trace.
                strError = "Failed to download " + RemoteFile + " in " + RemoteDirectory + " to " + LocalFile + " in " + LocalDirectory + ". " + ex.Message;
            }

            if (Disconnect)
            {
                DisconnectAndReset();
            }
            else
            {
                Reset();
            }

            return strError;
        }

        /// <summary>
        /// Returns false without connecting when the local file does not exist. Otherwise it
        /// returns true or throws an IOException. It disconnects only after a successful upload, so
        /// a failed upload leaves the session as it was.
        /// </summary>
        public bool UploadFile(string RemoteDirectory, string LocalDirectory, string RemoteFile, string LocalFile)
        {
            RemoteDirectory = FixRemoteDirectory(RemoteDirectory);
            bool bSuccessful = true;
            try
            {
                // Appends the platform separator, as DownloadFile does, so that LocalDirectory +
                // LocalFile forms a valid path.
                if (!LocalDirectory.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    LocalDirectory = LocalDirectory + Path.DirectorySeparatorChar.ToString();
                }

                if (!File.Exists(LocalDirectory + LocalFile))
                {
                    return false;
                }
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(RemoteDirectory);

                using (FileStream oFile = new FileStream(LocalDirectory + LocalFile, FileMode.Open, FileAccess.Read))
                {
                    m_oClient.OperationTimeout = new TimeSpan(8, 0, 0);
                    // Writes RemoteFile relative to RemoteDirectory, which was set by the
                    // ChangeDirectory call above.
                    m_oClient.UploadFile(oFile, RemoteFile);
                    oFile.Close();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to upload " + LocalFile + " in " + LocalDirectory + " to " + RemoteFile + " in " + RemoteDirectory + ". " + ex.Message, ex);
            }

            DisconnectAndReset();
            return bSuccessful;
        }

        /// <summary>
        /// Disconnects after listing by default.
        /// </summary>
        public List<string> GetFolderList(string DirectoryToGetFoldersFor, string RegexPattern)
        {
            return GetFolderList(DirectoryToGetFoldersFor, RegexPattern, true);
        }

        public List<string> GetFolderList(string DirectoryToGetFoldersFor, string RegexPattern, bool Disconnect)
        {
            DirectoryToGetFoldersFor = FixRemoteDirectory(DirectoryToGetFoldersFor);

            List<string> oDirectoryList = new List<string>();
            // This pattern is case-sensitive, unlike the file-listing methods, which use
            // IgnoreCase.
            Regex rxMask = string.IsNullOrEmpty(RegexPattern) ? null : new Regex(RegexPattern);

            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 10, 0);
                // ListDirectory returns the "." and ".." entries as well, and the name checks
                // below filter them out.
                foreach (SftpFile file in m_oClient.ListDirectory(DirectoryToGetFoldersFor))
                {
                    if (file.IsDirectory && file.Name != "." && file.Name != "..")
                    {
                        // IsMatch is not anchored, so a pattern matches anywhere in the name. For
                        // example, "2023" matches "backup_2023_old".
                        if (rxMask == null || rxMask.IsMatch(file.Name))
                        {
                            oDirectoryList.Add(file.Name);
                        }
                    }
                }
                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to download the folder list for directory " + DirectoryToGetFoldersFor + ". " + ex.Message, ex);
            }

            return oDirectoryList;
        }

        public List<string> GetFileList(string DirectoryToGetFilesFor, string RegexPattern)
        {
            return GetFileList(DirectoryToGetFilesFor, RegexPattern, true);
        }

        public List<string> GetFileList(string DirectoryToGetFilesFor, string RegexPattern, bool Disconnect)
        {
            DirectoryToGetFilesFor = FixRemoteDirectory(DirectoryToGetFilesFor);

            List<string> fileList = new List<string>();
            // Case-insensitive, so the pattern "\.CSV$" also matches "data.csv".
            Regex rxMask = string.IsNullOrEmpty(RegexPattern) ? null : new Regex(RegexPattern, RegexOptions.IgnoreCase);

            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 10, 0);
                foreach (SftpFile file in m_oClient.ListDirectory(DirectoryToGetFilesFor))
                {
                    if (!file.IsDirectory && file.Name != "." && file.Name != "..")
                    {
                        if (rxMask == null || rxMask.IsMatch(file.Name))
                        {
                            fileList.Add(file.Name);
                        }
                    }
                }

                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to download the file list for directory " + DirectoryToGetFilesFor + ". " + ex.Message, ex);
            }

            return fileList;
        }

        /// <summary>
        /// Disconnects after listing by default.
        /// </summary>
        public List<KeyValuePair<string, System.DateTime>> GetFileListWithModifiedDate(string DirectoryToGetFilesFor, string RegexPattern)
        {
            return GetFileListWithModifiedDate(DirectoryToGetFilesFor, RegexPattern, true);
        }

        /// <summary>
        /// Pairs each matching file name with its LastWriteTime as reported by SSH.NET. Directories
        /// are left out.
        /// </summary>
        public List<KeyValuePair<string, System.DateTime>> GetFileListWithModifiedDate(string DirectoryToGetFilesFor, string RegexPattern, bool Disconnect)
        {
            DirectoryToGetFilesFor = FixRemoteDirectory(DirectoryToGetFilesFor);

            List<KeyValuePair<string, System.DateTime>> fileList = new List<KeyValuePair<string, System.DateTime>>();
            Regex rxMask = string.IsNullOrEmpty(RegexPattern) ? null : new Regex(RegexPattern, RegexOptions.IgnoreCase);

            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 10, 0);
                foreach (SftpFile file in m_oClient.ListDirectory(DirectoryToGetFilesFor))
                {
                    if (!file.IsDirectory && file.Name != "." && file.Name != "..")
                    {
                        if (rxMask == null || rxMask.IsMatch(file.Name))
                        {
                            fileList.Add(new KeyValuePair<string, System.DateTime>(file.Name, file.LastWriteTime));
                        }
                    }
                }

                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to download the file list with modified date for directory " + DirectoryToGetFilesFor + ". " + ex.Message, ex);
            }

            return fileList;
        }

        /// <summary>
        /// Builds one FTPFileCouplet for each matching non-directory entry from its name, size in
        /// bytes and LastWriteTime. This lists a single directory and does not recurse.
        /// </summary>
        public List<FTPFileCouplet> GetFileListWithSizes(string DirectoryToGetFilesFor, string RegexPattern, bool Disconnect)
        {
            List<FTPFileCouplet> fileList = new List<FTPFileCouplet>();

            DirectoryToGetFilesFor = FixRemoteDirectory(DirectoryToGetFilesFor);

            Regex rxMask = string.IsNullOrEmpty(RegexPattern) ? null : new Regex(RegexPattern, RegexOptions.IgnoreCase);

            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 10, 0);
                foreach (SftpFile file in m_oClient.ListDirectory(DirectoryToGetFilesFor))
                {
                    if (!file.IsDirectory && file.Name != "." && file.Name != "..")
                    {
                        if (rxMask == null || rxMask.IsMatch(file.Name))
                        {
                            fileList.Add(new FTPFileCouplet(file.Name, file.Attributes.Size, file.LastWriteTime));
                        }
                    }
                }

                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to download the file list with sizes for directory " + DirectoryToGetFilesFor + ". " + ex.Message, ex);
            }

            return fileList;
        }

        /// <summary>
        /// The attributes are read before the disconnect or reset, so the returned couplet uses
        /// values fetched while the session was open. A missing file or any other error is rethrown
        /// as an IOException.
        /// </summary>
        public FTPFileCouplet GetFileAttributes(string DirectoryThatContainsFile, string FileName, bool Disconnect)
        {
            DirectoryThatContainsFile = FixRemoteDirectory(DirectoryThatContainsFile);

            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(DirectoryThatContainsFile);
                m_oClient.OperationTimeout = new TimeSpan(0, 2, 0);
                SftpFileAttributes attributes = m_oClient.GetAttributes(FileName);
                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }

                return new FTPFileCouplet(FileName, attributes.Size, attributes.LastWriteTime);
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to download the file attributes for " + FileName + " in " + DirectoryThatContainsFile + ". " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Reads the size with one GetAttributes call. It returns -1 only when the attributes come
        /// back null, and DownloadFile relies on it for size verification.
        /// </summary>
        public long GetFileSize(string DirectoryThatContainsFile, string FileName, bool Disconnect)
        {
            DirectoryThatContainsFile = FixRemoteDirectory(DirectoryThatContainsFile);

            try
            {
                Connect();
                m_oClient.OperationTimeout = new TimeSpan(0, 0, 10);
                m_oClient.ChangeDirectory(DirectoryThatContainsFile);
                m_oClient.OperationTimeout = new TimeSpan(0, 2, 0);
                var attributes = m_oClient.GetAttributes(FileName);
                if (Disconnect)
                {
                    DisconnectAndReset();
                }
                else
                {
                    Reset();
                }

                return attributes == null ? -1 : attributes.Size;
            }
            catch (Exception ex)
            {
                throw new IOException("Failed to download the file size for " + FileName + " in " + DirectoryThatContainsFile + ". " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Only swaps backslashes for forward slashes, so "\in\daily" becomes "/in/daily". A null
        /// argument throws here, and every caller runs this before its try block.
        /// </summary>
        private string FixRemoteDirectory(string RemoteDirectory)
        {
            return RemoteDirectory.Replace('\\', '/');
        }

        /// <summary>
        /// Turns a simple wildcard filter into a pattern for the list methods. Null or empty input
        /// is returned unchanged, and "*" becomes null, which those methods treat as no filter.
        /// </summary>
        public static string TranslateFilterToRegex(string Filter)
        {
            if (!string.IsNullOrEmpty(Filter))
            {
                if (Filter == "*")
                {
                    Filter = null;
                }
                else
                {
                    // Escapes only dots and expands only stars, so other regex characters such as
                    // "?" or "+" keep their regex meaning.
                    Filter = Filter.Replace(".", "\\.");
                    Filter = Filter.Replace("*", ".*");

                    // Anchors the end unless the filter ends in a wildcard. For example, "*.csv"
                    // becomes ".*\.csv$" and "report*" becomes "report.*". The start is never
                    // anchored, so "a.txt" becomes "a\.txt$", which also matches "data.txt".
                    if (!Filter.EndsWith("*"))
                    {
                        Filter = Filter + "$";
                    }
                }
            }
            return Filter;
        }
    }
}
