/*
 * Performs WebDAV file operations (existence checks, downloads, uploads, directory creation,
 * deletion) against a data cache server or its CDN, and purges CDN content through the CDN's HTTP
 * API. Each public helper builds a GlobalCacheHTTPRequestState, hands it to HTTPRequest and blocks
 * on the state's AutoResetEvent. The event is set by the asynchronous chain of HTTPRequest, then
 * ReadCallback when a body is sent, then DoProcessHTTPResponseLogic, or by HandleError on failure.
 * The caller then reads the status code, error, downloaded temp file or parsed file list back from
 * that same state object. GetServerUrlText and GetServerURLWithoutServerInfo assemble the URLs:
 * they add the base path and lower-case the path, and when a path generation key is set they
 * insert a protected prefix, which is signed with an expiry for CDN targets.
 */
using System.Collections.Generic;
using System.Net;
using System.IO;
using System.Text;
using System.Xml;
using System.Web;
using System.Security.Cryptography;
using System;
using ZALDETIA.AutoloaderLib;
using System.Threading;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using System.Data;

namespace ZALDETIA.WebDav
{
    /// <summary>
    /// The context decides URL handling, since a trailing directory slash is kept only for List and
    /// Delete. It also decides response handling: DownloadFile streams the body to a file, and List
    /// against the data cache parses a WebDAV listing.
    /// </summary>
    internal enum RequestContexts { List = 0, DownloadFile, Delete, UploadFile, Purge, CreateDirectory };
    /// <summary>
    /// Selects the Content-Type header sent with an in-memory body; bodies streamed from
    /// ContentFilePath get no Content-Type.
    /// </summary>
    internal enum GlobalCacheHTTPRequestContentTypes { Text_XML = 0, Application_X_WWW_FORM_URLENCODED };
    public enum CDNTypes { None, CacheFly };
    /// <summary>
    /// GDC and CDN select the host that GetServerUrlText builds on; the third member marks calls to
    /// the CDN purge API, which use a full fixed URI and an API key, and GetServerUrlText throws
    /// for it.
    /// </summary>
    public enum TargetURLType { GDC = 0, CDN, CacheFlyAPI };

    /// <summary>
    /// Carries one request through the asynchronous callbacks: inputs (target, context, body) are
    /// set before HTTPRequest, and the callbacks write StatusCode, Error, Files or the downloaded
    /// file back before setting AutoResetEvent, which the creating thread waits on. Each state
    /// serves one request; PurgeFilesFromCDN makes a new one per attempt.
    /// </summary>
    internal class GlobalCacheHTTPRequestState
    {
        public WebDAVServerInfo ServerInfo;
        public AutoResetEvent AutoResetEvent;
        /// <summary>
        /// Has two uses: for downloads it is the local temp file the response is written to, and
        /// for IsExist it holds the requested remote path, which ProcessGDCServerList leaves out of
        /// the listing.
        /// </summary>
        public string FilePath;
        public Exception Error;
        /// <summary>
        /// Stays 0 when no response is processed, which IsStatusCodeOK treats as a failure.
        /// </summary>
        public int StatusCode;
        /// <summary>
        /// When true, the base path is not prepended to URLs, because the caller's path already
        /// contains it (and the protected prefix, if any).
        /// </summary>
        public bool PathPrefixIsAlreadyPresent;
        public HttpWebRequest HttpWebRequest;
        public RequestContexts RequestContext;
        public TargetURLType TargetURLType;
        /// <summary>
        /// An in-memory request body; when set it takes precedence over ContentFilePath and is sent
        /// with the Content-Type chosen by ContentType.
        /// </summary>
        public byte[] ContentBytes;
        public string ContentFilePath;
        public GlobalCacheHTTPRequestContentTypes ContentType;
        public Action<string> WriteToLog;
        /// <summary>
        /// Null until a data cache listing has been parsed; IsExist takes non-null as proof that
        /// the path exists.
        /// </summary>
        public List<string> Files;

        public GlobalCacheHTTPRequestState(WebDAVServerInfo ServerInfo, bool PathPrefixIsAlreadyPresent, RequestContexts RequestContext, TargetURLType TargetURLType)
        {
            this.ServerInfo = ServerInfo;
            this.PathPrefixIsAlreadyPresent = PathPrefixIsAlreadyPresent;
            this.RequestContext = RequestContext;
            this.TargetURLType = TargetURLType;
            // Starts non-signaled, so WaitOne blocks until a callback or HandleError calls Set.
            AutoResetEvent = new AutoResetEvent(false);
            Error = null;
        }

        /// <summary>
        /// Returns true only with no recorded error and an accepted status; an error already
        /// recorded, such as a CDN API error message, is kept rather than replaced by a status-code
        /// error.
        /// </summary>
        public bool CheckStatusCode()
        {
            if (this.Error == null && !this.IsStatusCodeOK())
            {
                this.Error = new Exception("Web server returned status code : " + this.StatusCode.ToString());
            }
            return this.Error == null;
        }
        public bool IsStatusCodeOK()
        {
            // Accepts 100 and 200 to 204. 207 Multi-Status, the usual WebDAV PROPFIND reply, is
            // not in this set, so data cache listings bypass this check in
            // DoProcessHTTPResponseLogic and IsExist.
            return (StatusCode == 100 || StatusCode == 200 || StatusCode == 201 || StatusCode == 202 || StatusCode == 203 || StatusCode == 204);
        }

        /// <summary>
        /// Records the error, logs it when a logger is attached and releases the waiting caller; it
        /// must come last on any failing path because the caller resumes as soon as Set is called.
        /// </summary>
        public void HandleError(Exception Error)
        {
            this.Error = Error;
            if (WriteToLog != null)
            {
                WriteToLog(Error.ToString());
            }
            this.AutoResetEvent.Set();
        }
    }


    public static class WebDavHelper
    {
        /// <summary>
        /// Uri.EscapeDataString escapes reserved characters too, so "a b/c" becomes "a%20b%2Fc";
        /// the text should be a single path segment, not a whole path.
        /// </summary>
        public static string UrlEncode(string text)
        {
            return HttpUtility.UrlPathEncode(Uri.EscapeDataString(text));
        }

        /// <summary>
        /// Downloads the information from a single file.
        /// </summary>
        /// <param name="webDAVServerInfo">The web dav server info.</param>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="sFileContent">Content of the file.</param>
        /// <returns></returns>
        public static bool Download(WebDAVServerInfo webDAVServerInfo, string fileName, bool FromAutoloader, out string sFileContent)
        {

            sFileContent = null;
            byte[] Bytes;
            // Delegates to the byte overload and decodes the bytes as UTF-8 only on success; on
            // failure the output stays null.
            bool Result = Download(webDAVServerInfo, fileName, FromAutoloader, out Bytes);
            if (Result)
            {
                sFileContent = System.Text.Encoding.UTF8.GetString(Bytes);
            }
            return Result;
        }
        public static bool Download(WebDAVServerInfo webDAVServerInfo, string fileName, bool FromAutoloader, out byte[] sFileContent)
        {
            sFileContent = null;

            // The CDN host is used only when FromAutoloader is true and a CDN is configured; every
            // other download goes to the data cache server, with credentials when they are set.
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, false, RequestContexts.DownloadFile, (!FromAutoloader || webDAVServerInfo.CDNType == CDNTypes.None) ? TargetURLType.GDC : TargetURLType.CDN);
            // GetTempFileName creates an empty file; ProcessDownloadHTTPResponse overwrites it
            // with the response body, and the finally block removes it whatever the outcome.
            State.FilePath = System.IO.Path.GetTempFileName();
            try
            {
                try
                {
                    Uri oServerUri = GetServerUrl(State, fileName);
                    HTTPRequest(State
                        , oServerUri
                        , "GET"
                        , null);
                }
                catch (Exception ex)
                {
                    // Covers failures from GetServerUrl, such as an invalid protected path, which
                    // occur before HTTPRequest's own error handling; HandleError sets the event so
                    // that the wait below returns.
                    State.HandleError(ex);
                }

                // Blocks until DoProcessHTTPResponseLogic or HandleError sets the event; no
                // timeout is passed to WaitOne.
                State.AutoResetEvent.WaitOne();
                bool Result = State.CheckStatusCode();
                if (Result)
                {
                    // The file is read only after the wait, because the callback thread writes it.
                    sFileContent = System.IO.File.ReadAllBytes(State.FilePath);
                }
                return Result;
            }
            finally
            {
                // Deletion errors are swallowed so that a locked temp file cannot replace the
                // method's result or exception.
                try
                {
                    if (System.IO.File.Exists(State.FilePath))
                    {
                        System.IO.File.Delete(State.FilePath);
                    }
                }
                catch { }
            }
        }
        /// <summary>
        /// Uploads binary content to a remote file secified by its path.
        /// If the file does not exist, it is created, otherwise it is overwritten.
        /// </summary>
        /// <param name="webDAVServerInfo">The web dav server info.</param>
        /// <param name="remoteFilePath">The remote file path.</param>
        /// <param name="fileBytes">The file bytes.</param>
        /// <param name="WriteToLog">The write to log.</param>
        /// <param name="ResultError">The result error.</param>
        /// <returns></returns>
        public static bool UploadBinaryContent(WebDAVServerInfo webDAVServerInfo, string remoteFilePath, byte[] fileBytes, Action<string> WriteToLog, out Exception ResultError)
        {
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, false, RequestContexts.UploadFile, TargetURLType.GDC);
            State.WriteToLog = WriteToLog;
            // The bytes go to a temp file so that Upload can stream the body from a file. If
            // writing it throws, the exception reaches the caller and no request is sent. The file
            // is deleted after the wait, and deletion errors are ignored.
            State.FilePath = System.IO.Path.GetTempFileName();
            System.IO.File.WriteAllBytes(State.FilePath, fileBytes);
            // Upload catches its own failures and reports them through HandleError, so failures
            // still release the wait below.
            Upload(State, State.FilePath, remoteFilePath);

            State.AutoResetEvent.WaitOne();
            bool Result = State.CheckStatusCode();
            ResultError = State.Error;
            try { System.IO.File.Delete(State.FilePath); } catch { }

            return Result;
        }

        /// <summary>
        /// Uploads a file to a remote file secified by its path.
        /// If the file does not exist, it is created, otherwise it is overwritten.
        /// </summary>
        /// <param name="webDAVServerInfo">The web dav server info.</param>
        /// <param name="remoteFilePath">The remote file path.</param>
        /// <param name="localFilePath">The local file path.</param>
        /// <param name="ResultError">The result error.</param>
        /// <returns></returns>
        public static bool UploadLocalFile(WebDAVServerInfo webDAVServerInfo, string remoteFilePath, string localFilePath, out Exception ResultError)
        {
            // Streams the caller's file directly, with no temp copy and no log callback; the file
            // is read on the callback thread, so it must stay in place until this method returns.
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, false, RequestContexts.UploadFile, TargetURLType.GDC);
            Upload(State, localFilePath, remoteFilePath);

            State.AutoResetEvent.WaitOne();
            bool Result = State.CheckStatusCode();
            ResultError = State.Error;

            return Result;
        }

        /// <summary>
        /// Uploads text content to a remote file secified by its path.
        /// If the file does not exist, it is created, otherwise it is overwritten.
        /// </summary>
        /// <param name="webDAVServerInfo">The web dav server info.</param>
        /// <param name="remoteFilePath">The remote file path.</param>
        /// <param name="sFileContent">Content of the file.</param>
        /// <param name="ResultError">The result error.</param>
        /// <returns></returns>
        public static bool UploadTextContent(WebDAVServerInfo webDAVServerInfo, string remoteFilePath, string sFileContent, Action<string> WriteToLog, out Exception ResultError)
        {
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, false, RequestContexts.UploadFile, TargetURLType.GDC);
            State.FilePath = System.IO.Path.GetTempFileName();
            // WriteAllText without an encoding argument writes UTF-8 without a byte order mark.
            System.IO.File.WriteAllText(State.FilePath, sFileContent);
            Upload(State, State.FilePath, remoteFilePath);

            State.AutoResetEvent.WaitOne();
            bool Result = State.CheckStatusCode();
            ResultError = State.Error;
            try { System.IO.File.Delete(State.FilePath); } catch { }

            return Result;
        }

        /// <summary>
        /// Uploads every local chunk into BaseRemotePath or its chunk subdirectory, then the
        /// version file at BaseRemotePath, then purges the whole CDN when one is configured. It
        /// throws on the first failed upload, so the version file is written only after all chunks
        /// succeed. MessageProcessor must be non-null because it is called without a check.
        /// </summary>
        public static void UploadChunkFiles(WebDAVServerInfo ServerInfo, string BaseRemotePath, string[] LocalFiles, string ChunkFilesDirectoryRelativePath, string VersionFileRelativePath, string VersionFileContent, Action<string, object> MessageProcessor, object MessageProcessorState, CancellationToken cancellationToken = default(CancellationToken))
        {
            string ChunkFilesDirectoryFullPath = BaseRemotePath;

            if (!string.IsNullOrEmpty(ChunkFilesDirectoryRelativePath))
            {
                // For example BaseRemotePath "app" and relative path "chunks" give "app/chunks";
                // an empty relative path keeps the chunks directly in "app".
                ChunkFilesDirectoryFullPath += "/" + ChunkFilesDirectoryRelativePath;
            }

            MessageProcessor("Ensuring Directory Present On WebDav  " + ChunkFilesDirectoryFullPath, MessageProcessorState);
            // CheckParentDirectories is true, so every folder level of the path, from the top
            // down, is checked and created if missing.
            EnsureDirectoryExists(ServerInfo, ChunkFilesDirectoryFullPath, null, true);
            MessageProcessor("After Ensuring Directory Present On WebDav " + ChunkFilesDirectoryFullPath, MessageProcessorState);

            List<string> UploadedFileList = new List<string>();

            for (int i = 0; i < LocalFiles.Length; i++)
            {
                // Cancellation is checked only before each chunk; after the loop, the version
                // upload and the purge run without further checks.
                cancellationToken.ThrowIfCancellationRequested();

                // Keeps the text after the last backslash, so "C:\data\part1.bin" gives
                // "part1.bin"; a path without backslashes gives -1 + 1 = 0 and is used whole.
                string TempFileName = LocalFiles[i].Substring(LocalFiles[i].LastIndexOf('\\') + 1);
                string TargetRemoteFull = ChunkFilesDirectoryFullPath + "/" + TempFileName;
                MessageProcessor("Uploading File On WebDav " + TargetRemoteFull, MessageProcessorState);
                Exception UploadError;
                bool WebDavResult = UploadLocalFile(ServerInfo, TargetRemoteFull, LocalFiles[i], out UploadError);
                string WebDavResultMessage = "File " + (WebDavResult ? "Uploaded" : "Upload FAILURE") + " On WebDav " + TargetRemoteFull;
                MessageProcessor(WebDavResultMessage, MessageProcessorState);
                if (!WebDavResult)
                {
                    throw new Exception("An error has occurred while uploading files to the Global Data Cache.", UploadError);
                }
                UploadedFileList.Add(TargetRemoteFull);
            }


            // The version file path is relative to BaseRemotePath, not the chunk directory, and
            // its directory is not created here.
            string TargetRemoteVersionFull = BaseRemotePath + "/" + VersionFileRelativePath;

            MessageProcessor("Uploading File On WebDav " + TargetRemoteVersionFull, MessageProcessorState);
            Exception UploadError1;
            bool WebDavResult1 = UploadTextContent(ServerInfo, TargetRemoteVersionFull, VersionFileContent, null, out UploadError1);
            string WebDavResultMessage1 = "File " + (WebDavResult1 ? "Uploaded" : "Upload FAILURE") + " On WebDav " + TargetRemoteVersionFull;
            MessageProcessor(WebDavResultMessage1, MessageProcessorState);
            if (!WebDavResult1)
            {
                throw new Exception("An error has occurred while uploading files to the Global Data Cache.", UploadError1);
            }
            UploadedFileList.Add(TargetRemoteVersionFull);

            // PurgeAllFromCDN is used rather than PurgeFilesFromCDN, so the whole CDN cache is
            // purged, not just the files uploaded here.
            if (ServerInfo.CDNType != CDNTypes.None)
            {
                MessageProcessor("Purging files from CDN", MessageProcessorState);
                Exception PurgeError;
                PurgeAllFromCDN(ServerInfo, null, out PurgeError);
                if (PurgeError != null)
                {
                    throw new Exception("Unexpected error purging files from CDN", PurgeError);
                }
                MessageProcessor("Finished purging files from CDN", MessageProcessorState);
            }
        }
        /// <summary>
        /// Purges the given paths through the CDN API in batches of MaxPurgeCount, trying each
        /// batch at most twice. On a second failure it stores that attempt's error in ResultError
        /// and returns, so later batches are not sent. With no CDN of the purging type configured,
        /// or an empty list, it returns with ResultError null.
        /// </summary>
        public static void PurgeFilesFromCDN(WebDAVServerInfo webDAVServerInfo, List<string> remoteFilePaths, Action<string> WriteToLog, Action<string, object> MessageProcessor, object MessageProcessorState, out Exception ResultError)
        {
            ResultError = null;

            if (webDAVServerInfo.CDNType == CDNTypes.CacheFly)
            {
                int MaxPurgeCount = 25;
                int Length = remoteFilePaths.Count;
                int StartIndex = 0;
                while (StartIndex < Length)
                {
                    bool RetryHasOccurred = false;
                    // Example: 60 paths give batches [0,25), [25,50) and [50,60), reported as 25,
                    // 50 and 60 of 60.
                    int EndIndex = Math.Min(StartIndex + MaxPurgeCount, Length);
                    while (true)
                    {
                        // A fresh state per attempt, so the signaled event, error and status code
                        // of a failed attempt do not carry over into the retry.
                        GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, false, RequestContexts.Purge, TargetURLType.CacheFlyAPI);
                        State.WriteToLog = WriteToLog;
                        try
                        {
                            // Adds TLS 1.2 to the process-wide set of allowed protocols without
                            // removing others, affecting every later connection in the process.
                            ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;

                            Uri oServerUri = new Uri("https://api.cachefly.com/1.0/purge.purge.file");

                            string Content = "files=";
                            for (int Index = StartIndex; Index < EndIndex; Index++)
                            {
                                if (Index > StartIndex)
                                {
                                    Content += ",";
                                }
                                // Each path is built unencoded, without base-path URL encoding,
                                // then Base64-encoded and escaped for the form body, and the
                                // encoded values are joined with commas.
                                Content += Uri.EscapeDataString(Convert.ToBase64String(Encoding.UTF8.GetBytes(GetServerURLWithoutServerInfo(State, remoteFilePaths[Index], 0, false))));
                            }
                            // As an in-memory body it makes HTTPRequest set Content-Length and the
                            // form content type, and ReadCallback writes it.
                            State.ContentBytes = Encoding.UTF8.GetBytes(Content);
                            State.ContentType = GlobalCacheHTTPRequestContentTypes.Application_X_WWW_FORM_URLENCODED;

                            HTTPRequest(State
                                 , oServerUri
                                 , "POST"
                                 , null);
                        }
                        catch (Exception ex)
                        {
                            State.HandleError(ex);
                        }

                        State.AutoResetEvent.WaitOne();
                        if (State.CheckStatusCode())
                        {
                            if (MessageProcessor != null)
                            {
                                MessageProcessor("Purging from CDN (" + EndIndex.ToString() + " of " + Length.ToString() + ")", MessageProcessorState);
                            }
                            break;
                        }

                        // Reached only on failure: the first failure waits 100 ms and loops again
                        // with a new state, and the second ends the whole purge.
                        if (RetryHasOccurred)
                        {
                            ResultError = State.Error;
                            return;
                        }

                        RetryHasOccurred = true;
                        System.Threading.Thread.Sleep(100);
                    }
                    // Adding MaxPurgeCount equals EndIndex for every batch except the last, where
                    // StartIndex passes Length and ends the loop.
                    StartIndex += MaxPurgeCount;
                }
            }
        }
        /// <summary>
        /// Sends a single purge-everything request to the CDN API with no retry, and ResultError is
        /// null on success or when no such CDN is configured. The result of CheckStatusCode is
        /// discarded because it already writes any status failure into State.Error, which is
        /// returned.
        /// </summary>
        public static void PurgeAllFromCDN(WebDAVServerInfo webDAVServerInfo, Action<string> WriteToLog, out Exception ResultError)
        {
            ResultError = null;

            if (webDAVServerInfo.CDNType == CDNTypes.CacheFly)
            {
                GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, false, RequestContexts.Purge, TargetURLType.CacheFlyAPI);
                State.WriteToLog = WriteToLog;
                try
                {
                    ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;

                    Uri oServerUri = new Uri("https://api.cachefly.com/1.0/purge.purge.all");

                    HTTPRequest(State
                         , oServerUri
                         , "GET"
                         , null);
                }
                catch (Exception ex)
                {
                    State.HandleError(ex);
                }

                State.AutoResetEvent.WaitOne();
                State.CheckStatusCode();
                ResultError = State.Error;
            }
        }

        /// <summary>
        /// Deletes the file or directory.
        /// </summary>
        /// <param name="webDavServerInfo">The web dav server info.</param>
        /// <param name="fileOrDirectoryName">Name of the file or directory.</param>
        /// <param name="Error">The error.</param>
        public static bool DeleteFileOrDirectory(WebDAVServerInfo webDavServerInfo, string fileOrDirectoryName, Action<string> WriteToLog, out Exception Error)
        {
            // A trailing slash on the name is kept in the URL for Delete, so "dir/" is sent as a
            // collection URL while "dir" is not.
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDavServerInfo, false, RequestContexts.Delete, TargetURLType.GDC);
            State.WriteToLog = WriteToLog;
            try
            {
                Uri oServerUri = GetServerUrl(State, fileOrDirectoryName);

                HTTPRequest(State
                         , oServerUri
                         , "DELETE"
                         , null);
            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }

            State.AutoResetEvent.WaitOne();
            bool Result = State.CheckStatusCode();
            Error = State.Error;

            return Result;
        }

        /// <summary>
        /// Builds the full server-side path itself, adding the base path and, when a path
        /// generation key is set, the "Protected/" prefix. It then checks each folder with PROPFIND
        /// and sends MKCOL for missing ones. Both calls pass PathPrefixIsAlreadyPresent as true, so
        /// the prefixes are not added a second time.
        /// </summary>
        public static void EnsureDirectoryExists(WebDAVServerInfo webDAVServerInfo, string directoryPath, Action<string> WriteToLog, bool CheckParentDirectories)
        {


            if (!string.IsNullOrEmpty(webDAVServerInfo.BasePathURLEncoded))
            {
                directoryPath = webDAVServerInfo.BasePathURLEncoded + "/" + directoryPath;
            }
            if (!string.IsNullOrEmpty(webDAVServerInfo.CDNPathGenerationKey))
            {
                directoryPath = "Protected/" + directoryPath;
            }
            // Example: base path "b", key set and directoryPath "c/d" give "Protected/b/c/d". With
            // CheckParentDirectories the folders Protected, Protected/b, Protected/b/c and
            // Protected/b/c/d are checked in that order; otherwise only the last is checked.
            string[] sPathParts = directoryPath.Split('/');
            int Length = sPathParts.Length;
            if (Length > 0)
            {
                int TargetIndex = Length - 1;
                for (int PathIndex = CheckParentDirectories ? 0 : TargetIndex; PathIndex < Length; PathIndex++)
                {
                    string FolderPath = string.Empty;
                    for (int PathPartIndex = 0; PathPartIndex <= PathIndex; PathPartIndex++)
                    {
                        FolderPath += sPathParts[PathPartIndex] + "/";
                    }
                    // Removes the trailing slash the loop added, because in the List context used
                    // by IsExist a trailing slash would be kept in the URL.
                    FolderPath = FolderPath.Substring(0, FolderPath.Length - 1);
                    // FromAutoloader is false, so this check goes to the data cache server by
                    // PROPFIND and never to the CDN.
                    if (!IsExist(webDAVServerInfo, FolderPath, true, false, WriteToLog))
                    {
                        Exception Ex;
                        // The creation result and error are not examined, so this method returns
                        // normally even when MKCOL fails.
                        CreateDirectory(webDAVServerInfo, FolderPath, true, WriteToLog, out Ex);
                    }

                }
            }
        }

        /// <summary>
        /// Public form for paths relative to the base path; EnsureDirectoryExists uses the private
        /// overload with PathPrefixIsAlreadyPresent true for fully prefixed paths.
        /// </summary>
        public static bool CreateDirectory(WebDAVServerInfo webDAVServerInfo, string directoryName, Action<string> WriteToLog, out Exception ResultError)
        {
            return CreateDirectory(webDAVServerInfo, directoryName, false, WriteToLog, out ResultError);
        }
        /// <summary>
        /// Takes paths relative to the base path, with the base path and protected prefix added
        /// while the URL is built; FromAutoloader with a configured CDN selects a CDN HEAD check
        /// instead of a data cache PROPFIND.
        /// </summary>
        public static bool IsExist(WebDAVServerInfo webDavServerInfo, string Path, bool FromAutoloader, Action<string> WriteToLog)
        {
            return IsExist(webDavServerInfo, Path, false, FromAutoloader, WriteToLog);
        }
        private static bool CreateDirectory(WebDAVServerInfo webDAVServerInfo, string directoryName, bool PathPrefixIsAlreadyPresent, Action<string> WriteToLog, out Exception ResultError)
        {
            // Sends MKCOL; a 201 Created reply is accepted by IsStatusCodeOK, while an error
            // status makes EndGetResponse throw, so this returns false with ResultError set.
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDAVServerInfo, PathPrefixIsAlreadyPresent, RequestContexts.CreateDirectory, TargetURLType.GDC);
            State.WriteToLog = WriteToLog;
            try
            {

                Uri oServerUri = GetServerUrl(State, directoryName);

                HTTPRequest(State
                         , oServerUri
                         , "MKCOL"
                         , null);

            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }

            State.AutoResetEvent.WaitOne();
            bool Result = State.CheckStatusCode();
            ResultError = State.Error;

            return Result;
        }
        /// <summary>
        /// Existence is judged differently per target. For the data cache, a parsed PROPFIND
        /// listing, even an empty one, means the path exists, and any failure leaves Files null.
        /// For the CDN, a HEAD request with an accepted status code means it exists.
        /// </summary>
        private static bool IsExist(WebDAVServerInfo webDavServerInfo, string remoteFilePath, bool PathPrefixIsAlreadyPresent, bool FromAutoloader, Action<string> WriteToLog)
        {

            // Backslashes become slashes before the path is stored in FilePath, so the comparison
            // in ProcessGDCServerList works on slash-separated text.
            remoteFilePath = remoteFilePath.Replace("\\", "/");
            TargetURLType TargetURLType = (!FromAutoloader || webDavServerInfo.CDNType == CDNTypes.None) ? TargetURLType.GDC : TargetURLType.CDN;
            GlobalCacheHTTPRequestState State = new GlobalCacheHTTPRequestState(webDavServerInfo, PathPrefixIsAlreadyPresent, RequestContexts.List, TargetURLType);
            State.WriteToLog = WriteToLog;
            try
            {
                State.FilePath = remoteFilePath;
                Uri oServerUri = GetServerUrl(State, remoteFilePath);
                string RequestType;

                IDictionary<string, string> headers;
                if (TargetURLType == TargetURLType.CDN)
                {
                    RequestType = "HEAD";
                    headers = null;
                }
                else
                {
                    RequestType = "PROPFIND";
                    headers = new Dictionary<string, string>();
                    // Depth 0 asks about the resource itself and not its children, and the
                    // propname body requests only property names.
                    headers.Add("Depth", "0");
                    State.ContentBytes = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\" ?><propfind xmlns=\"DAV:\"><propname/></propfind>");
                    State.ContentType = GlobalCacheHTTPRequestContentTypes.Text_XML;

                }

                HTTPRequest(State
                         , oServerUri
                         , RequestType
                         , headers);
            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }

            State.AutoResetEvent.WaitOne();
            if (TargetURLType != TargetURLType.CDN)
            {
                return State.Files != null;
            }
            else
            {
                return State.IsStatusCodeOK();
            }
        }

        /// <summary>
        /// Only prepares the PUT: ContentFilePath makes HTTPRequest set Content-Length from the
        /// file and stream it, and the caller does the waiting. FileInfo.Length throws for a
        /// missing file, which sends the error through HandleError before any request is made.
        /// </summary>
        private static void Upload(GlobalCacheHTTPRequestState State, string localFilePath, string remoteFilePath)
        {
            try
            {
                System.IO.FileInfo oFI = new System.IO.FileInfo(localFilePath);
                long iFileLength = oFI.Length;

                Uri oServerUri = GetServerUrl(State, remoteFilePath);

                State.ContentFilePath = localFilePath;

                HTTPRequest(State
                     , oServerUri
                     , "PUT"
                     , null);


            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }
        }
        private static Uri GetServerUrl(GlobalCacheHTTPRequestState State, string path)
        {
            // Every request URL built here gives CDN signatures 86400 seconds, one day, of
            // validity; the value matters only for CDN targets with a path generation key.
            return new Uri(GetServerUrlText(State, path, 86400));
        }

        public static string GetFullCDNUrl(WebDAVServerInfo ServerInfo, string path)
        {
            // Builds a CDN download URL for callers outside this class, using a throwaway state
            // without a pre-present prefix; with a path generation key the URL carries an expiry
            // one day past the synchronized time.
            return GetServerUrlText(new GlobalCacheHTTPRequestState(ServerInfo, false, RequestContexts.DownloadFile, TargetURLType.CDN), path, 86400);
        }
        /// <summary>
        /// The host text is used as given, so it needs a scheme for the Uri constructor in
        /// GetServerUrl to accept it, and the port is appended only for data cache URLs. Example:
        /// host H, port 8080, base path "base" and path "a/B.txt" give "H:8080/base/a/b.txt".
        /// </summary>
        private static string GetServerUrlText(GlobalCacheHTTPRequestState State, string path, int ExpirationSeconds)
        {
            if (State.TargetURLType != TargetURLType.CDN && State.TargetURLType != TargetURLType.GDC)
            {
                throw new Exception("Invalid TargetURLType: " + State.TargetURLType.ToString());
            }


            string GlobalCacheServer = (State.TargetURLType == TargetURLType.CDN) ? State.ServerInfo.CDNServer : State.ServerInfo.GlobalCacheServer;
            if (State.TargetURLType == TargetURLType.GDC)
            {
                if (State.ServerInfo.GlobalCachePortNumber.HasValue)
                {
                    GlobalCacheServer += ":" + State.ServerInfo.GlobalCachePortNumber.Value.ToString();
                }
            }

            string PartialServerURL = GetServerURLWithoutServerInfo(State, path, ExpirationSeconds, true);
            string ServerURL = GlobalCacheServer + PartialServerURL;

            return ServerURL;
        }

        /// <summary>
        /// Builds the path part of a URL. It adds the optional base path and the normalized path
        /// with outer slashes trimmed, plus a trailing slash for List or Delete directory requests.
        /// It then lower-cases the result and, when a path generation key is set, applies the
        /// protected rewrite. URLEncoded picks the encoded or non-encoded base path; the caller's
        /// path is not encoded here.
        /// </summary>
        private static string GetServerURLWithoutServerInfo(GlobalCacheHTTPRequestState State, string path, int ExpirationSeconds, bool URLEncoded)
        {
            string originalPath = path;
            string RelativeUrl = string.Empty;
            if (!State.PathPrefixIsAlreadyPresent && !string.IsNullOrEmpty(State.ServerInfo.BasePathURLEncoded))
            {
                RelativeUrl = "/" + (URLEncoded ? State.ServerInfo.BasePathURLEncoded : State.ServerInfo.BasePathNonURLEncoded);
            }

            path = path.Replace('\\', '/');
            bool DirectoryRequested = path.EndsWith("/");

            // Example: "\Dir\Sub\" becomes "/Dir/Sub/", is flagged as a directory and is trimmed
            // to "Dir/Sub".
            path = path.Trim(new char[] { '/' });

            if (!string.IsNullOrEmpty(path))
            {
                RelativeUrl = RelativeUrl + "/" + path;
            }
            RequestContexts RequestContext = State.RequestContext;
            bool AppendDirectorySlash = (DirectoryRequested && (RequestContext == RequestContexts.List || RequestContext == RequestContexts.Delete));
            if (AppendDirectorySlash)
            {
                RelativeUrl += "/";
            }

            // Cachefly paths must be lower case
            RelativeUrl = RelativeUrl.ToLowerInvariant();

            // Everything up to here is lower-cased, including the base path; the prefix, expiry
            // and hash added below keep their own case.
            if (!string.IsNullOrEmpty(State.ServerInfo.CDNPathGenerationKey))
            {
                // A caller-prefixed path must already begin with the protected folder: after
                // lower-casing it is matched as "/protected" and its capital P is restored, and
                // any other path throws.
                if (State.PathPrefixIsAlreadyPresent)
                {
                    if (RelativeUrl.StartsWith("/protected"))
                    {
                        string NewPath = @"/Protected";
                        if (RelativeUrl.Length > NewPath.Length)
                        {
                            // Example: "/protected/b/c" becomes "/Protected/b/c", and "/protected"
                            // alone becomes "/Protected".
                            NewPath += RelativeUrl.Substring(NewPath.Length);
                        }
                        RelativeUrl = NewPath;
                    }
                    else
                    {
                        throw new Exception("Invalid Protected path: " + originalPath);
                    }
                }
                else
                {
                    // If TargetURLType == CDN then the destination is the CDN and we need to generate the URL with its expiration information

                    string PrefixRewritePath = @"/Protected/";

                    // Only CDN URLs get the signed segment; data cache and API paths get the bare
                    // "/Protected/" prefix.
                    if (State.TargetURLType == TargetURLType.CDN)
                    {
                        ServerTimeSynchronizationInformation ServerTimeSynchronizationInformation = State.ServerInfo.ServerTimeSynchronizationInformation;
                        DateTime GoldStandardUTCTime;
                        // Uses the synchronized time when it is complete, computed as the recorded
                        // UTC time plus the timer's elapsed milliseconds; otherwise it uses the
                        // local UTC clock.
                        if (ServerTimeSynchronizationInformation == null || ServerTimeSynchronizationInformation.GoldStandardUTCTime == DateTime.MinValue || ServerTimeSynchronizationInformation.StartingAtGoldStandardTimer == null)
                        {
                            GoldStandardUTCTime = DateTime.UtcNow;
                        }
                        else
                        {
                            GoldStandardUTCTime = ServerTimeSynchronizationInformation.GoldStandardUTCTime.AddMilliseconds(ServerTimeSynchronizationInformation.StartingAtGoldStandardTimer.ElapsedMilliseconds);
                        }
                        string Prefix = "expiretime=";
                        TimeSpan ts = GoldStandardUTCTime - new DateTime(1970, 1, 1, 0, 0, 0);
                        // Whole seconds since the Unix epoch plus ExpirationSeconds; for example
                        // 1,000,000,000 seconds now and 86400 give 1000086400.
                        long TimeStampForMinutesSince1970 = (long)ts.TotalSeconds + ExpirationSeconds;

                        string WrittenText = Prefix + TimeStampForMinutesSince1970.ToString();
                        // The signature is the lower-case hex MD5, 32 characters, of the
                        // expiretime text followed by the key, giving paths such as
                        // "/Protected/expiretime=1000086400/<hash>/base/a/b.txt".
                        var Hash = MD5.Create().ComputeHash(Encoding.ASCII.GetBytes(WrittenText + State.ServerInfo.CDNPathGenerationKey));
                        StringBuilder builder = new StringBuilder();
                        for (int i = 0; i < Hash.Length; i++)
                        {
                            builder.Append(Hash[i].ToString("x2"));
                        }
                        PrefixRewritePath += WrittenText + "/" + builder.ToString() + "/";
                    }

                    // The earlier trailing slash is trimmed here and restored below, so directory
                    // requests keep exactly one trailing slash.
                    RelativeUrl = PrefixRewritePath + RelativeUrl.Trim(new char[] { '/' });
                    if (AppendDirectorySlash)
                    {
                        RelativeUrl += "/";
                    }
                }
            }

            return RelativeUrl;
        }

        /// <summary>
        /// Configures credentials, headers and body, then starts the asynchronous chain: with a
        /// body it goes through ReadCallback before the response, and without one straight to
        /// DoProcessHTTPResponseLogic. Any exception during setup ends in HandleError, so the
        /// caller's wait is released.
        /// </summary>
        private static void HTTPRequest(GlobalCacheHTTPRequestState State, Uri uri, string requestMethod, IDictionary<string, string> headers)
        {
            try
            {
                byte[] ContentBytes = State.ContentBytes;
                string ContentFilePath = State.ContentFilePath;

                HttpWebRequest oHttpWebRequest = (HttpWebRequest)HttpWebRequest.Create(uri);
                State.HttpWebRequest = oHttpWebRequest;

                // A process-wide setting: PUT and POST bodies are sent without first waiting for a
                // 100 Continue reply.
                ServicePointManager.Expect100Continue = false;

                bool StandardCredentialsNeeded = true;
                string CredentialUser = string.Empty;
                string CredentialPassword = string.Empty;
                string CredentialDomain = string.Empty;
                // API requests authenticate with the API key as user name and an empty password,
                // and CDN requests send no credentials. Data cache requests send credentials only
                // when both user and password are set.
                if (State.TargetURLType == TargetURLType.CacheFlyAPI)
                {
                    CredentialUser = State.ServerInfo.CDNAPIKey;
                }
                else if (State.TargetURLType == TargetURLType.CDN)
                {
                    StandardCredentialsNeeded = false;
                }
                else
                {
                    StandardCredentialsNeeded = (!string.IsNullOrEmpty(State.ServerInfo.GlobalCacheUser) && !string.IsNullOrEmpty(State.ServerInfo.GlobalCachePassword));
                    CredentialUser = State.ServerInfo.GlobalCacheUser;
                    CredentialPassword = State.ServerInfo.GlobalCachePassword;
                    CredentialDomain = State.ServerInfo.GlobalCacheDomain;
                }

                if (StandardCredentialsNeeded)
                {
                    NetworkCredential nc;
                    if (!string.IsNullOrEmpty(CredentialDomain))
                    {
                        nc = new NetworkCredential(CredentialUser, CredentialPassword, CredentialDomain);
                    }
                    else
                    {
                        nc = new NetworkCredential(CredentialUser, CredentialPassword);
                    }

                    oHttpWebRequest.Credentials = nc;
                    // PreAuthenticate sends the Authorization header on later requests to the same
                    // URI without waiting for a challenge.
                    oHttpWebRequest.PreAuthenticate = true;
                }

                oHttpWebRequest.Method = requestMethod;

                if (headers != null)
                {
                    foreach (string key in headers.Keys)
                    {
                        oHttpWebRequest.Headers.Set(key, headers[key]);
                    }
                }

                if ((ContentBytes != null) || (ContentFilePath != null))
                {
                    if (ContentBytes != null)
                    {
                        oHttpWebRequest.ContentLength = ContentBytes.Length;
                        // ContentType defaults to Text_XML, its value 0, so an unset content type
                        // is sent as text/xml, and the exception below is reached only for values
                        // outside the enum.
                        string RequestContentType = State.ContentType == GlobalCacheHTTPRequestContentTypes.Text_XML ? "text/xml" : State.ContentType == GlobalCacheHTTPRequestContentTypes.Application_X_WWW_FORM_URLENCODED ? "application/x-www-form-urlencoded" : null;
                        if (string.IsNullOrEmpty(RequestContentType))
                        {
                            throw new Exception("Invalid content type");
                        }
                        oHttpWebRequest.ContentType = RequestContentType;
                    }
                    else
                    {
                        // For a file body, Content-Length is the file size read now; ReadCallback
                        // streams that same file later.
                        oHttpWebRequest.ContentLength = new System.IO.FileInfo(ContentFilePath).Length;
                    }
                    oHttpWebRequest.BeginGetRequestStream(new AsyncCallback(ReadCallback), State);
                }
                else
                {
                    oHttpWebRequest.BeginGetResponse(new AsyncCallback(DoProcessHTTPResponseLogic), State);
                }

            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }
        }
        /// <summary>
        /// Writes the request body, either in memory or copied from the file in 4096-byte blocks,
        /// closes the request stream and only then asks for the response; failures go to
        /// HandleError.
        /// </summary>
        private static void ReadCallback(IAsyncResult result)
        {
            GlobalCacheHTTPRequestState State = (GlobalCacheHTTPRequestState)result.AsyncState;
            try
            {
                // End the Asynchronous request.
                WebRequest oWebRequest = State.HttpWebRequest;
                using (Stream oStream = oWebRequest.EndGetRequestStream(result))
                {
                    if (State.ContentBytes != null)
                    {
                        oStream.Write(State.ContentBytes, 0, State.ContentBytes.Length);
                    }
                    else
                    {
                        using (System.IO.FileStream SourceFile = new FileStream(State.ContentFilePath, FileMode.Open, FileAccess.Read))
                        {
                            byte[] Buffer = new byte[4096];
                            int BytesRead = 0;
                            do
                            {
                                BytesRead = SourceFile.Read(Buffer, 0, Buffer.Length);
                                // The final pass writes zero bytes after Read reports the end of
                                // the file, which leaves the stream unchanged.
                                oStream.Write(Buffer, 0, BytesRead);
                            } while (BytesRead > 0);

                        }
                    }
                }

                // Asynchronously get a response
                oWebRequest.BeginGetResponse(new AsyncCallback(DoProcessHTTPResponseLogic), State);

            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }
        }

        /// <summary>
        /// Stores the status code and handles the body by context, for accepted statuses or any
        /// data cache listing. Downloads go to the temp file, listings are parsed into Files, API
        /// replies are checked for an error status, and other bodies are ignored. Error statuses
        /// make EndGetResponse throw a WebException, which reaches HandleError with StatusCode
        /// still 0.
        /// </summary>
        private static void DoProcessHTTPResponseLogic(IAsyncResult result)
        {
            GlobalCacheHTTPRequestState State = (GlobalCacheHTTPRequestState)result.AsyncState;
            try
            {
                using (HttpWebResponse oResponse = (HttpWebResponse)State.HttpWebRequest.EndGetResponse(result))
                {
                    State.StatusCode = (int)oResponse.StatusCode;

                    bool IsGDCList = State.RequestContext == RequestContexts.List && State.TargetURLType == TargetURLType.GDC;
                    if (IsGDCList || State.IsStatusCodeOK())
                    {
                        if (State.RequestContext == RequestContexts.DownloadFile)
                        {
                            ProcessDownloadHTTPResponse(State, oResponse);
                        }
                        else if (IsGDCList || State.TargetURLType == TargetURLType.CacheFlyAPI)
                        {
                            System.Xml.XmlDocument oResponseXML = RetrieveXMLFromHTTPResponse(State, oResponse);
                            if (IsGDCList)
                            {
                                ProcessGDCServerList(State, oResponseXML);
                            }
                            else if (State.TargetURLType == TargetURLType.CacheFlyAPI)
                            {
                                // An accepted HTTP status can still carry an ERROR status
                                // attribute; it becomes State.Error, which CheckStatusCode keeps.
                                if (oResponseXML.DocumentElement.Attributes["status"].Value == "ERROR")
                                {
                                    string Message = oResponseXML.DocumentElement.SelectSingleNode("error/errmsg").InnerText;
                                    string Code = oResponseXML.DocumentElement.SelectSingleNode("error/errcode").InnerText;
                                    State.Error = new Exception("An error (" + Code + ") occurred purging from the CDN: " + Message);
                                }
                            }

                        }
                    }
                }
                // Signals only after the response is disposed and all results are stored, so the
                // waiting caller sees them complete.
                State.AutoResetEvent.Set();
            }
            catch (Exception ex)
            {
                State.HandleError(ex);
            }
        }

        /// <summary>
        /// Loads the whole response stream into an XmlDocument; a non-XML body throws, which
        /// DoProcessHTTPResponseLogic routes to HandleError, leaving Files null.
        /// </summary>
        private static System.Xml.XmlDocument RetrieveXMLFromHTTPResponse(GlobalCacheHTTPRequestState State, HttpWebResponse oResponse)
        {
            using (Stream oStream = oResponse.GetResponseStream())
            {
                System.Xml.XmlDocument oDocument = new System.Xml.XmlDocument();
                oDocument.Load(oStream);
                return oDocument;
            }
        }

        /// <summary>
        /// Each child of the document element is read for its DAV href. The href is unescaped, and
        /// the part after the first occurrence of the base path is kept, leaving out the requested
        /// path itself and any entry equal to the server host text.
        /// </summary>
        private static void ProcessGDCServerList(GlobalCacheHTTPRequestState State, XmlDocument xml)
        {
            string FilePath = State.FilePath;
            List<string> Files = new List<string>();
            XmlNamespaceManager nsMgr = new XmlNamespaceManager(xml.NameTable);
            nsMgr.AddNamespace("d", "DAV:");
            foreach (object oNode in xml.DocumentElement.ChildNodes)
            {
                string href = System.Uri.UnescapeDataString(((XmlNode)oNode).SelectSingleNode("d:href", nsMgr).InnerXml);
                string StringToRemove = (State.PathPrefixIsAlreadyPresent ? null : State.ServerInfo.BasePathURLEncoded);
                // Example: base path "base" and href "/base/dir/a.txt" split into "/" and
                // "/dir/a.txt", and the last part is kept; an href without the base path stays
                // whole.
                string[] Parts = href.Split(new string[] { StringToRemove }, 2, StringSplitOptions.RemoveEmptyEntries);
                if (Parts.Length > 0)
                {
                    if (Parts[Parts.Length - 1] != FilePath)
                    {
                        if (Parts[Parts.Length - 1] != State.ServerInfo.GlobalCacheServer)
                        {
                            Files.Add(Parts[Parts.Length - 1]);
                        }
                    }
                }

            }
            State.Files = Files;
        }

        private static void ProcessDownloadHTTPResponse(GlobalCacheHTTPRequestState State, HttpWebResponse oResponse)
        {
            string targetFile = State.FilePath;

            using (Stream oStream = oResponse.GetResponseStream())
            {
                // FileMode.Create truncates the temp file made by Download before the body is
                // copied in 4096-byte blocks.
                using (FileStream fileStream = new FileStream(targetFile, FileMode.Create, FileAccess.Write))
                {
                    byte[] Buffer = new byte[4096];
                    int BytesRead = 0;
                    do
                    {
                        // Read the file from the server
                        BytesRead = oStream.Read(Buffer, 0, Buffer.Length);

                        // Write this to the file
                        fileStream.Write(Buffer, 0, BytesRead);
                    } while (BytesRead > 0);
                }
            }
        }
    }
}
