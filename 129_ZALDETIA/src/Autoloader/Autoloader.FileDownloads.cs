/*
 * Downloads files from the update server in numbered chunks and writes them to disk, optionally
 * through a local chunk cache and a global data cache. GetConfiguratorFiles walks the configurator
 * file list and hands each entry to GetSingleCompressedFile or GetSingleFile. Zipped files and
 * SQL-to-Access data go through GetSingleZippedFile and the two GetSingleZippedSqlToAccess
 * methods, which open a target stream in the hidden temp directory before calling a chunk loop.
 * The chunk loops, GetFileChunkedNCompressed and GetFileChunkedNZipped, take a cache lock into the
 * shared m_sCacheLock field, fetch chunks 1 to N, feed progress delegates on the threaded UI, and
 * release the lock in finally. Paths built from file names are checked against their base
 * directory by EnsurePathInsideDirectory before a file is created.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ServiceProcess;
using Microsoft.Win32;
using System.Security;
using Ionic.Zip;
using System.Data.OleDb;
using ADOX;
using Microsoft.SqlServer.Server;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Shared;
using System.Xml.Serialization;
using System.Data.SQLite;

namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        /// <summary>
        /// Downloads each configurator file in list order and records each successful one in
        /// ConfiguratorManifest.xml under RootDirectory, advancing the total progress bar. newWay
        /// picks the chunked, compressed path; otherwise the plain chunked copy is used. The first
        /// failure stops the loop, so later files are not attempted and the result is false.
        /// Cancellation returns false at once, before the summary log line is written.
        /// </summary>
        private bool GetConfiguratorFiles(AutoloaderStatusThreadHelper ThreadHelper, bool newWay)
        {
            // bSuccess holds the current file's result; blSuccess starts true and is ANDed with
            // each result, so an empty file list returns true.
            bool bSuccess=false;
            bool blSuccess=true;
            var sManifestPath = RootDirectory + @"\ConfiguratorManifest.xml";

            foreach (FileStruct fs in alConfiguratorFiles)
            {
                if (ThreadHelper.oThreadedUI.Canceled)
                {
                    return false;
                }
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, fs.FileName);
                if (newWay)
                {
                    // No data cache and no fileName2 here, so the cache key comes from the base
                    // path plus the file name; fetching from the web server is turned off only
                    // when the cache role is UpdateFromCacheOnly.
                    bSuccess = GetSingleCompressedFile(
                        ThreadHelper, fs,
                        Autoloader.CenterpointBasePath, String.Empty, 
                        ZipTypes.Compression, false, 
                        !(oAutoloaderLib.CacheRole == CacheRoles.UpdateFromCacheOnly));
                }
                else
                {
                    bSuccess = GetSingleFile(ThreadHelper, fs.FileName, Autoloader.CenterpointBasePath);
                }
                blSuccess &= bSuccess;
                if (bSuccess)
                {
                    // The manifest is updated per file, right after that file's download succeeds
                    // and before the next file starts.
                    oAutoloaderLib.UpdateFilesManifest(fs.FileName, sManifestPath);
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
                }
                else
                {
                    oAutoloaderLib.PostMessageToLogFile("Failed to update file " + fs.FileName, "Autoloader.GetConfiguratorFiles", true);
                    // blSuccess is already false at this point, so the summary message below is
                    // logged as well.
                    break;
                }
            }
            if (!blSuccess)
            {
                oAutoloaderLib.PostMessageToLogFile("Some parts of updating configurator failed", "Autoloader.GetConfiguratorFiles", true);
            }
            return blSuccess;
        }

        /// <summary>
        /// Writes one file under RootDirectory by streaming the chunks of basePath + fileName into
        /// a newly created file. fileName must contain a backslash, since its directory part is cut
        /// at the last one. The path is checked against RootDirectory before any directory or file
        /// is made, and a path outside it throws IOException.
        /// </summary>
        private bool GetSingleFile(AutoloaderStatusThreadHelper ThreadHelper,
            string fileName, string basePath)
        {
            oAutoloaderLib.PostMessageToLogFile("Updating file " + fileName, "Autoloader.GetSingleFile", false);
            EnsurePathInsideDirectory(RootDirectory, RootDirectory + fileName);
            // Example: fileName \Cfg\App.dll creates the directory RootDirectory + \Cfg if needed,
            // then the file App.dll in it.
            DirectoryInfo di =
                new DirectoryInfo(RootDirectory + fileName.Substring(0, fileName.LastIndexOf("\\")));
            if (!di.Exists)
            {
                di.Create();
            }
            FileInfo fi = new FileInfo(RootDirectory + fileName);
            // FileInfo.Create creates the file or truncates an existing one before any chunk
            // arrives.
            FileStream fs = fi.Create();

            bool bSuccess = oAutoloaderLib.GetFileChunked(ThreadHelper, ref fs, basePath + fileName);

            // The stream is closed whether or not the chunk download reported success.
            fs.Close(); fs = null;
            return bSuccess;
        }

        /// <summary>
        /// Downloads one file through GetFileChunkedNCompressed, retries once on failure, and
        /// stamps the written file with the entry's timestamp. A target FileInfo in the temp
        /// directory is prepared only for the GUI autoloader, and only when the file is versioned
        /// or missing locally. Otherwise it stays null and the chunk loop fetches without saving.
        /// When fileName2 is non-empty it becomes the cache key instead of the full path and is
        /// passed on every server request.
        /// </summary>
        private
        bool GetSingleCompressedFile(AutoloaderStatusThreadHelper ThreadHelper,
            FileStruct oFileStruct, String basePath, String fileName2, ZipTypes FileZipType, Boolean AllowDataCache, Boolean allowDownloadFromWebServer)
        {
            string fileName = oFileStruct.FileName;
            bool bSuccess = false;

            FileInfo extractedFileInfo = null;
            if (!RunningFromService)
            {
                // An unversioned file already on the machine is not written again, though its
                // chunks can still be fetched for the cache.
                if (!oFileStruct.UnversionedFile || !oFileStruct.FileExistsOnLocalMachine)
                {
                    extractedFileInfo = PrepareTempFileInfo(fileName);
                }
            }

            DownloadSources DownloadSource = DownloadSources.None;

            bSuccess = GetFileChunkedNCompressed(ThreadHelper, extractedFileInfo, 
                oFileStruct, basePath, fileName2, (int)FileZipType, 
                AllowDataCache, true, out DownloadSource, 
                        allowDownloadFromWebServer);

            if (!bSuccess)
            {
                oAutoloaderLib.PostMessageToLogFile("The previous download source (" + DownloadSource.ToString() + ") failed.  Attempting to download the file again without caching.", "Autoloader.GetSingleCompressedFile", false);
                // The retry turns off the global cache and keeps the data cache only when running
                // as a service. Example: a GUI run with AllowDataCache true retries with both
                // AllowDataCache and AllowGlobalCache false, so it asks for neither cached copy.
                bSuccess = GetFileChunkedNCompressed(ThreadHelper, extractedFileInfo,
                    oFileStruct, basePath, fileName2, (int)FileZipType,
                    AllowDataCache && RunningFromService, false, 
                    out DownloadSource,allowDownloadFromWebServer);
            }

            // DownloadSource reports whichever attempt ran last.
            oAutoloaderLib.PostMessageToLogFile("Updating file " + fileName + ".[Download Source: " + DownloadSource.ToString() + "]", "Autoloader.GetSingleCompressedFile", false);

            // The timestamp is applied only when a file was actually written. Refresh reloads the
            // FileInfo first, and any failure while setting the time is swallowed so it does not
            // change the result.
            if (bSuccess && extractedFileInfo != null && oFileStruct.TimeStamp != null)
            {
                try
                {
                    extractedFileInfo.Refresh();
                    extractedFileInfo.LastWriteTimeUtc = (DateTime)oFileStruct.TimeStamp;
                }
                catch { }
            }
            return bSuccess;
        }

        /// <summary>
        /// Creates or truncates the named file inside the hidden temp directory via
        /// PrepareTempFileInfo and returns the open stream, which the caller must dispose.
        /// </summary>
        private
            FileStream CreateTempFile(String FileName)
        {
            return  PrepareTempFileInfo(FileName).Create();
        }

        /// <summary>
        /// Maps a relative file name to a FileInfo under TempDirectory, creating and hiding the
        /// temp directory and the file's subdirectory on the way, but not the file itself. A name
        /// with no backslash gets one prepended: App.dll becomes \App.dll, its directory part is
        /// empty, and the file lands directly in the temp directory. \Cfg\App.dll gets the
        /// subdirectory TempDirectory + \Cfg. Throws IOException if the combined path leaves the
        /// temp directory.
        /// </summary>
        private
            FileInfo PrepareTempFileInfo(String FileName)
            {
                DirectoryInfo di = null;
                string tempDir = TempDirectory;
                // If the temp directory doesn't exist, create it
                di = new DirectoryInfo(tempDir);
                if (!di.Exists)
                {
                    di.Create();
                    di.Refresh();
                }
                // Assigning Hidden replaces all of the directory's other attributes rather than
                // adding a flag.
                di.Attributes = FileAttributes.Hidden;

                if (FileName.IndexOf("\\") == -1)
                {
                    FileName = "\\" + FileName;
                }
                // The check runs before the subdirectory is created, so a name such as \..\x
                // throws before anything outside the temp directory is made.
                EnsurePathInsideDirectory(tempDir, tempDir + FileName);

                // make sure that our extraction directory exists
                di = new DirectoryInfo(tempDir + FileName.Substring(0, FileName.LastIndexOf("\\")));
                if (!di.Exists)
                {
                    di.Create();
                    di.Refresh();
                }
                di.Attributes = FileAttributes.Hidden;

                return new FileInfo(tempDir + FileName);
            }

        /// <summary>
        /// Throws IOException unless path starts with baseDir plus a trailing separator, compared
        /// case-insensitively. Both are first made absolute by Path.GetFullPath, which also
        /// resolves any .. segments. The added separator keeps out siblings with the same prefix:
        /// with base C:\Temp, C:\Temp\a.dll passes, but C:\Temp2\a.dll and C:\Temp\..\a.dll fail.
        /// The base itself, C:\Temp, also fails. A null or empty baseDir is treated as the root of
        /// the current drive.
        /// </summary>
        private static void EnsurePathInsideDirectory(String baseDir, String path)
        {
            String fullBase = Path.GetFullPath(String.IsNullOrEmpty(baseDir) ? "\\" : baseDir);
            if (!fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                fullBase += Path.DirectorySeparatorChar;
            }
            String fullPath = Path.GetFullPath(path);
            if (!fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase))
            {
                throw new IOException("The path " + path + " lies outside of " + fullBase);
            }
        }


            /// <summary>
            /// Downloads a zipped file into TempDirectory + fileName + .zip through
            /// GetFileChunkedNZipped and retries once on failure. With UpdateCacheOnly, no local
            /// file is created and a null stream is passed, so the chunks only feed the cache. A
            /// bare name gets a leading backslash, which also becomes part of the server path
            /// basePath + fileName. The retry passes AllowGlobalDataCache false and keeps the data
            /// cache only for UpdateCacheOnly runs.
            /// </summary>
            private
            bool GetSingleZippedFile(AutoloaderStatusThreadHelper ThreadHelper, 
            string fileName, string basePath, string version, bool startTimer, bool AllowDataCache,
            bool UpdateCacheOnly, out DownloadSources DownloadSource)
        {
            bool bSuccess = false;

            oAutoloaderLib.PostMessageToLogFile("Updating file " + fileName, "Autoloader.GetSingleZippedFile", false);


            FileStream fs = null;
            try
            {
                if (fileName.IndexOf("\\") == -1)
                {
                    fileName = "\\" + fileName;
                }

                if (!UpdateCacheOnly)
                {
                    // The stream goes by ref to the chunk loop, which writes each chunk to it and
                    // closes it in its own finally block.
                    fs = CreateTempFile(fileName + ".zip");
                }

                bSuccess = GetFileChunkedNZipped(ThreadHelper, ref fs,
                    basePath + fileName, version, startTimer, AllowDataCache, true, 
                    out DownloadSource);
                if (!bSuccess)
                {
                    if (fs != null)
                    {
                        // Releases the first attempt's stream before the same .zip is recreated
                        // empty for the retry.
                        fs.Dispose();
                    }
                    oAutoloaderLib.PostMessageToLogFile("The previous download source (" + DownloadSource.ToString() + ") failed.  Attempting to download the file again without caching.","Autoloader.GetSingleZippedFile", false);
                    if (!UpdateCacheOnly)
                    {
                        fs = CreateTempFile(fileName + ".zip");
                    }

                    bSuccess = GetFileChunkedNZipped(ThreadHelper, 
                        ref fs, basePath + fileName, version, startTimer, 
                        AllowDataCache && UpdateCacheOnly, false, 
                        out DownloadSource);
                }
            }
            finally
            {
                // Disposes whichever stream is current, also when an exception leaves the method
                // early; the chunk loop's finally has already closed any stream it received.
                if (fs != null)
                {
                    fs.Dispose();
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Downloads one incremental SQL-to-Access update into a zip in the temp directory and
        /// stores that zip's path in IncrementalUpdate.ZippedFileLocation. Example: database Parts,
        /// external user, table Items and update version 12 give
        /// \Parts.External.Items.&lt;FilterRecord&gt;.12.zip, and a null TableName drops the Items.
        /// part. The name uses IncrementalUpdate.Version, while the Version argument is only passed
        /// on to the download. When running as a service, no file or location is set and a null
        /// stream is passed.
        /// </summary>
        private
            AutoloaderReturnCode GetSingleZippedSqlToAccessIncrementalUpdate(AutoloaderStatusThreadHelper ThreadHelper, SqlToAccessIncrementalUpdate IncrementalUpdate,
            String DatabaseName, String TableName, Guid FilterRecord, Int32 Version, Boolean IsInternalUser, bool startTimer, bool AllowDataCache)
        {
            FileStream fs = null;
            DirectoryInfo di = null;
            String sVersionFilePath;
            String sZipFileName;
            sVersionFilePath = "\\" + DatabaseName + ".";

            sVersionFilePath += IsInternalUser ? "Internal" : "External";
            sVersionFilePath += ".";
            sVersionFilePath += TableName == null ? "" : TableName + ".";

            sVersionFilePath += FilterRecord.ToString() + ".";
            sVersionFilePath += IncrementalUpdate.Version.ToString();
            if (!RunningFromService)
            {
                String TempDir = TempDirectory;
                di = new DirectoryInfo(TempDir);
                if (!di.Exists)
                {
                    di.Create();
                    di.Refresh();
                }
                di.Attributes = FileAttributes.Hidden;
                di = new DirectoryInfo(TempDir);
                if (!di.Exists)
                {
                    di.Create();
                    di.Refresh();
                }
                di.Attributes = FileAttributes.Hidden;
                sZipFileName = TempDir + sVersionFilePath + ".zip";
                EnsurePathInsideDirectory(TempDir, sZipFileName);
                FileInfo zfi = new FileInfo(sZipFileName);
                // Create makes or truncates the zip; the stream is closed below once the download
                // returns.
                fs = zfi.Create();

                IncrementalUpdate.ZippedFileLocation = sZipFileName;
            }
            AutoloaderReturnCode ReturnCode = GetSqlToAccessIncrementalUpdateChunkedNZipped(ThreadHelper, ref fs, IncrementalUpdate,
                DatabaseName, TableName, IsInternalUser, FilterRecord, Version, startTimer, AllowDataCache);
            // Only the GUI path opened a stream, so only that path closes one.
            if (!RunningFromService)
            {
                fs.Close();
                fs = null;
                di = null;
            }
            
            return ReturnCode;
        }

        /// <summary>
        /// Downloads a zipped SQL-to-Access file into TempDirectory + fileName + .zip and returns
        /// the download's return code. The temp directory and the file's subdirectory are created
        /// and hidden first. When running as a service, no file is made and the chunk loop receives
        /// a null stream. fileName only names the local file; the server request is identified by
        /// the database, table, user kind, filter record and version.
        /// </summary>
        private
            AutoloaderReturnCode GetSingleZippedSqlToAccessFile(AutoloaderStatusThreadHelper ThreadHelper,
            String fileName, String DatabaseName, String TableName, Boolean IsInternalUser, Guid FilterRecord,
            String Version, bool startTimer, bool AllowDataCache,
            out DownloadSources DownloadSource)
        {
            oAutoloaderLib.PostMessageToLogFile("Updating SQL To Access file " + fileName
                + " Database Name: " + DatabaseName + " Table Name: " + TableName + " Filter Record: " + FilterRecord.ToString(), "Autoloader.GetSingleZippedSqlToAccessFile", false);

            FileStream fs = null;
            DirectoryInfo di = null;
            if (!RunningFromService)
            {
                String TempDir = TempDirectory;
                di = new DirectoryInfo(TempDir);
                if (!di.Exists)
                {
                    di.Create();
                    di.Refresh();
                }
                di.Attributes = FileAttributes.Hidden;
                if (fileName.IndexOf("\\") == -1)
                {
                    fileName = "\\" + fileName;
                }
                // The check uses the name with its leading backslash already added, which is the
                // same path created below.
                EnsurePathInsideDirectory(TempDir, TempDir + fileName + ".zip");

                // make sure that our extraction directory exists
                String sExtractPath = TempDir + fileName.Substring(0, fileName.LastIndexOf("\\"));

                di = new DirectoryInfo(sExtractPath);
                if (!di.Exists)
                {
                    di.Create();
                    di.Refresh();
                }
                di.Attributes = FileAttributes.Hidden;
                FileInfo filename2 = new FileInfo(TempDir + fileName + ".zip");
                fs = filename2.Create();
            }

            AutoloaderReturnCode ReturnCode = GetSqlToAccessFileChunkedNZipped(ThreadHelper, ref fs,
                DatabaseName, TableName, IsInternalUser, FilterRecord, Version, startTimer, AllowDataCache, out DownloadSource);

            if (!RunningFromService)
            {
                fs.Close();
                fs = null;
                di = null;
            }

            return ReturnCode;
        }

        /// <summary>
        /// Fetches chunks 1 to N of basePath + FileName, with N taken from the server. When
        /// ExtractedFileInfo is given, it decodes the chunks into that file according to the zip
        /// type. Along the way it may read chunks from or write them to the local data cache, under
        /// a lock held in m_sCacheLock, and may read from the global data cache. Errors are logged
        /// once and become false; cancellation and ServerUpdating or FileNotFound replies also
        /// return false. The finally block releases the lock and the buffer on every exit,
        /// including returns.
        /// </summary>
        private
        Boolean GetFileChunkedNCompressed(AutoloaderStatusThreadHelper ThreadHelper, FileInfo ExtractedFileInfo,
            FileStruct oFileStruct, String basePath, String filename2, int FileZipType, Boolean AllowDataCache, Boolean AllowGlobalCache, out DownloadSources DownloadSource,
            Boolean allowDownloadFromWebServer)
        {
            // Without a target file, chunks are still fetched, and cached if allowed, but never
            // buffered or decoded.
            Boolean bSaveFile = ExtractedFileInfo != null;

            DownloadSource = DownloadSources.None;

            String sFullPath = basePath + oFileStruct.FileName;
            String Version = oFileStruct.Version;

            Int32 iStartChunk = 1;
            Int32 iEndChunk = 0;
            Boolean bSuccess = false;
            String sCacheFilePath = String.Empty;
            String sCacheFileExt = String.Empty;

            MemoryStream oSavedData=null;
            String sVersionFilePath = String.Empty;
            String sTempCacheFilePath = String.Empty;

            Boolean bCachedFileSystemAllowCaching = false;

            Boolean bUseCachedFileSystemFile = false;

            Boolean bUseCachedGlobalFile = false;

            // Set by the inner catch blocks, which log their own detail and rethrow, so the outer
            // catch does not log the same failure again.
            bool bAutoloaderConnectionProblem = false;

            try
            {
                bSuccess = false;
                try
                {
                    // iEndChunk receives the chunk count, and a false result skips the download
                    // and returns false. A count of 0 with success returns true without creating
                    // the target file.
                    bSuccess = oAutoloaderLib.GetTotalFileChunk(ref iEndChunk, sFullPath, filename2);
                }
                catch(Exception ex)
                {
                    bAutoloaderConnectionProblem = true;
                    oAutoloaderLib.PostMessageToLogFile("Failed to retrieve chunk count for " + sFullPath + ": " + ex.Message, "Autoloader.GetFileChunkedNCompressed", true);
                    throw;
                }
                if (bSuccess)
                {
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, sFullPath);
                    AutoloaderStatus.InitializeProgressBar(iEndChunk, 1, false, ThreadHelper);
                    //If we are storing this file, put it in a cache directory
                    sCacheFilePath = String.Empty;
                    sCacheFileExt = String.Empty;
                    sTempCacheFilePath = String.IsNullOrEmpty(filename2) ? sFullPath : filename2;

                    if (AllowDataCache && oAutoloaderLib.DataCacheEnabled)
                    {
                        sCacheFilePath = String.Empty;
                        String v_SavedCacheLockFilePath = String.Empty;
                        // sVersionFilePath is the key's last segment with its leading backslash;
                        // example: \Cfg\App.dll gives \App.dll.
                        sVersionFilePath = sTempCacheFilePath.Substring(sTempCacheFilePath.LastIndexOf("\\"));
                        // The zip type picks the cache file extension; an unlisted type leaves it
                        // empty.
                        ZipTypes FileType = (ZipTypes)FileZipType;
                        switch ((FileType))
                        {
                            case ZipTypes.Zip:
                                sCacheFileExt = ".zip.";
                                break;
                            case ZipTypes.Compression:
                                sCacheFileExt = ".cmp.";
                                break;
                            case ZipTypes.GZip:
                                sCacheFileExt = ".gz.";
                                break;
                            default:
                                break;
                        }
                        List<string> lstErrors = new List<string>();
                        Int64? lFileSize = null;
                        // The expected total size is passed only when cache size validation is on;
                        // otherwise null.
                        if (oAutoloaderLib.DoValidateCacheTotalFileSize())
                        {
                            lFileSize = oFileStruct.FileChunkSize;
                        }
                        // On success the lock call yields one of two paths. A saved lock path
                        // turns on writing each fetched chunk into the cache, while a cache file
                        // path is passed on so chunks are requested from the cached copy. Either
                        // path is kept in m_sCacheLock so the finally block can release it.
                        if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref sCacheFilePath, ref v_SavedCacheLockFilePath, 
                            sTempCacheFilePath, sVersionFilePath + sCacheFileExt, iEndChunk, Version, lFileSize,
                            ref lstErrors,false ))
                        {
                            if (v_SavedCacheLockFilePath != null && v_SavedCacheLockFilePath.Length > 0)
                            {
                                bCachedFileSystemAllowCaching = true;
                                this.m_sCacheLock = v_SavedCacheLockFilePath;
                            }
                            else if (sCacheFilePath != null && sCacheFilePath.Length > 0)
                            {
                                bUseCachedFileSystemFile = true;
                                this.m_sCacheLock = sCacheFilePath;
                            }
                        }
                        if (lstErrors.Count > 0)
                        {
                            // Validation errors go to LogCacheValidationErrors together with
                            // m_alCacheValidationErrors, whether or not the lock was obtained.
                            oAutoloaderLib.LogCacheValidationErrors(lstErrors, null, null, this.m_alCacheValidationErrors);
                        }
                    }
                            



                    // The global cache is consulted only when allowed, when its server info is
                    // valid, and when the user is not internal; IsGlobalDataCacheValid is asked
                    // with this key, chunk count and version.
                    if (AllowGlobalCache && oAutoloaderLib.GlobalDataCacheServerInfo.IsValid(false) && !(oAutoloaderLib.IsInternalUser))
                    {
                        bUseCachedGlobalFile = oAutoloaderLib.IsGlobalDataCacheValid(sTempCacheFilePath, iEndChunk, Version);
                        if (bUseCachedGlobalFile)
                        {
                            //this check is here to handle the following condition:
                            //I am not running as a service (I am a GUI autoloader), have the global data
                            //cache, and I have data cache enabled.  In this case, I will run into this 
                            //condition, in which I don't want to display the following message, because it 
                            //will be displayed by the loop below
                            if (AllowDataCache == false || oAutoloaderLib.DataCacheEnabled == false)
                            {
                                //This writes to the tray and the configurator
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, ZALDETIA.AutoloaderLib.Resources.Strings.DownloadingFromGlobalCache);
                            }
                        }
                    }


                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, oFileStruct.FileName);

                    byte[] blockStorage = null;

                    if (bSaveFile)
                    {
                        // Chunks are buffered in memory until decoding; for the Compression type
                        // the buffer is drained every 60 chunks below.
                        oSavedData = new MemoryStream();
                    }

                    bSuccess = true;

                    // modval is the chunk number at which buffered Compression data is next
                    // decoded: 60, then 120, 180 and so on.
                    int modval = 60;
                    while (bSuccess && iStartChunk <= iEndChunk)
                    {
                        if (ThreadHelper.oThreadedUI.Canceled)
                        {
                            // This return still runs the finally block, so the cache lock and the
                            // buffer are released.
                            return false;
                        }
                        Boolean bServerFileSuccess = false;
                        // Every chunk is timed so the rate, percentage and time left shown on the
                        // UI stay current.
                        m_oDownloadInfo.StartTimer();
                        AutoloaderReturnCode oAutoloaderReturnCode = AutoloaderReturnCode.Success;
                        try
                        {

                            // FileZipType is passed by ref, so the call can change it, which is
                            // why the cache extension is worked out again below for each chunk. A
                            // false result ends the loop at the while check after this pass.
                            bSuccess &= oAutoloaderLib.GetChunkedNCompressed(ref blockStorage, sFullPath, iStartChunk, filename2,
                                ref FileZipType,
                                bUseCachedFileSystemFile, ref bServerFileSuccess, out DownloadSource, ref oAutoloaderReturnCode, bUseCachedGlobalFile, allowDownloadFromWebServer
                                );

                            // ServerUpdating aborts the whole run: the message is logged, shown
                            // unless in silent mode, and the autoloader is cancelled through
                            // m_oALThreadHelper rather than this call's ThreadHelper.
                            if (oAutoloaderReturnCode == AutoloaderReturnCode.ServerUpdating)
                            {
                                oAutoloaderLib.PostMessageToLogFile(ZALDETIA.AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage,
                            "Autoloader.GetFileChunkedNCompressed",false);
                                if (!IsSilentMode)
                                {
                                    MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.None);
                                }
                                m_oALThreadHelper.oThreadedUI.CancelAutoloader(AutoloaderBaseCampCancelType.AutoCancel);
                                return false;
                            }

                            if (oAutoloaderReturnCode == AutoloaderReturnCode.FileNotFound)
                            {
                                oAutoloaderLib.PostMessageToLogFile("File " + sFullPath + " was not found in the cache and is unavailable from web services.",
                            "Autoloader.GetFileChunkedNCompressed", true);
                                return false;
                            }


                            // Make sure that we actually downloaded some data
                            if (bSuccess)
                            {
                                // Only successful chunks add to the size totals; a failed one
                                // stops its timer with 0 KB.
                                Double KBytesDownloaded = blockStorage.Length / 1024.0;
                                m_oDownloadInfo.StopTimer(KBytesDownloaded);
                                m_oDownloadInfo.AddToTotalFilesKB(bServerFileSuccess, KBytesDownloaded);
                            }
                            else
                            {
                                    m_oDownloadInfo.StopTimer(0);
                            }

                            if (bCachedFileSystemAllowCaching)
                            {
                                ZipTypes FileType = (ZipTypes)FileZipType;
                                switch ((FileType))
                                {
                                    case ZipTypes.Zip:
                                        sCacheFileExt = ".zip.";
                                        break;
                                    case ZipTypes.Compression:
                                        sCacheFileExt = ".cmp.";
                                        break;
                                    case ZipTypes.GZip:
                                        sCacheFileExt = ".gz.";
                                        break;
                                    default:
                                        break;
                                }
                                // Cache chunk names join the key, its last segment, the extension
                                // and the chunk number. Example: key \Cfg\App.dll, Compression,
                                // chunk 4 gives \Cfg\App.dll\App.dll.cmp.4.
                                string s_CacheFilePath = sTempCacheFilePath + sVersionFilePath + sCacheFileExt + iStartChunk.ToString();
                                oAutoloaderLib.WriteFileToCache(s_CacheFilePath, blockStorage);
                            }

                            if (bSaveFile)
                            {
                                oSavedData.Write(blockStorage, 0, blockStorage.Length);
                            }
                        }
                        catch(Exception ex)
                        {
                            bAutoloaderConnectionProblem = true;
                            oAutoloaderLib.PostMessageToLogFile("Error retrieving chunk " + iStartChunk.ToString() + " for " + sFullPath + ": " + ex.Message + " - " + ex.StackTrace,
                            "Autoloader.GetFileChunkedNCompressed", true);
                            throw;
                        }

                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);

                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetTransferRate, m_oDownloadInfo.CurrentAvgTransferRate.ToString("f2"));

                        iStartChunk++;

                        // Once every X number of blocks, we will go ahead and unzip the data
                        // from the archive.  This is because, if we do not, the buffer that we
                        // are storing the chunks in may get so large that we will run out of 
                        // memory.
                        if (iStartChunk == modval && FileZipType == ((int)ZipTypes.Compression) && bSaveFile)
                        {
                            // The batch is copied out and a fresh MemoryStream is started, so
                            // memory holds at most one batch of compressed chunks at a time.
                            Byte[] savedFileData = new Byte[oSavedData.Length];

                            oSavedData.Flush();
                            oSavedData.Position = 0;
                            oSavedData.Read(savedFileData, 0, (int)oSavedData.Length);
                            oSavedData.Close();
                            oSavedData.Dispose();

                            oSavedData = new MemoryStream();

                            //take apart the file and write it to the file system...
                            ExtractSingleFileFromCompressedBinaryData(savedFileData, ExtractedFileInfo, modval > 60);

                            //on to the next batch...
                            modval = modval + 60;
                        }
                    }
                    // Decodes whatever is still buffered. For Compression, modval > 60 means an
                    // earlier batch already created the file, so this remainder is appended.
                    // Example: 100 chunks decode 1 to 59 in the loop and append 60 to 100 here,
                    // while 30 chunks create the file here. An empty buffer, as with exactly 59
                    // chunks, is skipped.
                    if ((bSuccess && bSaveFile) && oSavedData.Length > 0)
                    {
                        try
                        {
                            oSavedData.Flush();
                            oSavedData.Position = 0;
                            ZipTypes FileType = (ZipTypes)FileZipType;
                            Byte[] savedFileData = null;
                            switch ((FileType))
                            {
                                case ZipTypes.Zip:
                                    savedFileData = new Byte[oSavedData.Length];
                                    oSavedData.Read(savedFileData, 0, (int)oSavedData.Length);
                                    ExtractSingleFileFromZippedBinaryData(savedFileData, ExtractedFileInfo);
                                    break;
                                case ZipTypes.Compression:
                                    savedFileData = new Byte[oSavedData.Length];
                                    oSavedData.Read(savedFileData, 0, (int)oSavedData.Length);
                                    ExtractSingleFileFromCompressedBinaryData(savedFileData, ExtractedFileInfo, modval > 60);
                                    break;
                                case ZipTypes.GZip:
                                    // GZip decodes straight from the buffer stream, which is at
                                    // position 0 after the reset above.
                                    ExtractSingleFileFromGZippedBinaryData(oSavedData, ExtractedFileInfo);
                                    break;
                                default:
                                    break;
                            }
                        }
                        catch (Exception ex)
                        {
                            bAutoloaderConnectionProblem = true;
                            oAutoloaderLib.PostMessageToLogFile("Error processing downloaded data for " + sFullPath + ": " + ex.Message + " - " + ex.StackTrace,
                            "Autoloader.GetFileChunkedNCompressed", true);
                            throw;
                        }
                    }
                    // The cache version file is written only when this run filled the cache and
                    // the version is set: not null, not empty and not -1.
                    if ((bSuccess && bCachedFileSystemAllowCaching)
                    && ((Version != null && Version.Length > 0) && Version != "-1"))
                    {
                        oAutoloaderLib.UpdateVersionFile(sTempCacheFilePath, Version);
                    }
                }
            }
            catch (Exception ex)
            {
                if (!bAutoloaderConnectionProblem)
                {
                    oAutoloaderLib.PostMessageToLogFile("Unexpected error retrieving " + sFullPath + ": " + ex.Message + " - " + ex.StackTrace,
                            "Autoloader.GetFileChunkedNCompressed", true);
                }
                bSuccess = false;
            }
            finally
            {
                // Releases whichever cache lock was taken and clears the shared field so the next
                // call starts without one, then runs the enable-cancel delegate on the threaded
                // UI.
                if (m_sCacheLock != null && m_sCacheLock.Length > 0)
                {
                    oAutoloaderLib.RemoveLock(m_sCacheLock);
                    m_sCacheLock = String.Empty;
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
                }
                if (oSavedData != null)
                {
                    oSavedData.Close();
                    oSavedData.Dispose();
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Writes the zip bytes to a numbered .tmp file in ZipTempDirectory and unzips it into a
        /// new, randomly named folder under the system temp path. The single extracted file is then
        /// copied over the target. The archive must yield exactly one file at the folder's top
        /// level, or an exception is thrown. ZipTempNumber is incremented on each call, so each
        /// call writes a different .tmp name.
        /// </summary>
        private void ExtractSingleFileFromZippedBinaryData(Byte[] SourceData, FileInfo ExtractedFileInfo)
        {
            DirectoryInfo dir = Directory.CreateDirectory(Path.GetTempPath() + "\\" + Path.GetRandomFileName());

            String FileName = Path.Combine(ZipTempDirectory, ZipTempNumber.ToString() + ".tmp");
            ZipTempNumber++;
            
            // OpenOrCreate plus SetLength(0) reuses a leftover file of the same name but empties
            // it first.
            using (FileStream ts = new FileStream(FileName, FileMode.OpenOrCreate))
            {
                ts.SetLength(0);
                BinaryWriter tsw = new BinaryWriter(ts);
                tsw.Write(SourceData);
                tsw.Close();
            }

            ZALDETIA.AutoloaderLib.AutoloaderLib.UnzipFiles(FileName, dir.FullName);

            String[] extractedFiles = Directory.GetFiles(dir.FullName);
            if (extractedFiles.Length != 1)
            {
                throw new Exception("error - unable to locate temp file");
            }
            
            File.Copy(extractedFiles[0], ExtractedFileInfo.FullName, true);
            try
            {
               // Removing the unzip folder is best effort; a failure here leaves the copied target
               // in place.
               Directory.Delete(dir.FullName,true);
            }
            catch { }


        }
        /// <summary>
        /// Inflates one batch of raw deflate data in memory with Ionic.Zlib's
        /// DeflateStream.UncompressBuffer; the whole inflated batch is held in memory before it is
        /// written.
        /// </summary>
        private static void ExtractSingleFileFromCompressedBinaryData(Byte[] SourceData, FileInfo ExtractedFileInfo, bool bAppend)
        {
            //Take apart the file and write it to the file system...
            // A later batch is appended to what the earlier batches wrote; the first one creates the file.
            Byte[] unzippedData = Ionic.Zlib.DeflateStream.UncompressBuffer(SourceData);
            using (FileStream fs = bAppend ? new FileStream(ExtractedFileInfo.FullName, FileMode.Append) : ExtractedFileInfo.Create())
            {
                fs.Write(unzippedData, 0, unzippedData.Length);
                fs.Flush();
                fs.Close();
            }

        }

        /// <summary>
        /// Streams the GZip data into a created or truncated target, 32 KB at a time, until Read
        /// returns 0. The caller must have positioned SourceData at its start. Disposing the
        /// GZipStream also closes SourceData, because it is opened without leaveOpen.
        /// </summary>
        private static void ExtractSingleFileFromGZippedBinaryData(MemoryStream SourceData, FileInfo ExtractedFileInfo)
        {
            using (System.IO.Compression.GZipStream decompressStream = new System.IO.Compression.GZipStream(
                SourceData, System.IO.Compression.CompressionMode.Decompress))
            {
                byte[] buffer = new byte[32768];
                using (FileStream destinationStream = ExtractedFileInfo.Create())
                {
                    while (true)
                    {
                        int read = decompressStream.Read(buffer, 0, buffer.Length);
                        if (read <= 0)
                            break;
                        destinationStream.Write(buffer, 0, read);
                    }
                }
            }
        
        }


        /// <summary>
        /// Fetches chunks 1 to N of fileName, appending each chunk to fileStream when one is given,
        /// and to the local data cache when this run holds the caching lock. A version of -1 asks
        /// for the unversioned chunk count and cache names; any other version is added to both. A
        /// failed chunk is logged and ends the loop with false, and exceptions are logged and
        /// become false. The finally block closes fileStream and releases m_sCacheLock.
        /// </summary>
        private Boolean GetFileChunkedNZipped(AutoloaderStatusThreadHelper ThreadHelper, 
            ref FileStream fileStream, 
            String fileName, String version, bool startTimer, bool AllowDataCache, bool AllowGlobalDataCache, out DownloadSources DownloadSource)
        {
            DownloadSource = DownloadSources.None;

            Int32 iStartChunk = 1;
            Int32 iEndChunk = 0;
            Boolean bSuccess = false;
            String sCacheBasePath = String.Empty;
            String sCacheBasePath2 = String.Empty;
            String sCacheVersionPath = String.Empty;

            Boolean bUseCachedFileSystemFile = false;
            Boolean bCachedFileSystemAllowCaching = false;

            Boolean bUseCachedGlobalFile = false;

            try
            {
                bSuccess = false;
                if (version == "-1")
                {
                    bSuccess = oAutoloaderLib.GetTotalFileChunk(ref iEndChunk, fileName);
                }
                else
                {
                    bSuccess = oAutoloaderLib.GetTotalFileChunk(ref iEndChunk, fileName, -1, version);
                }
                if (bSuccess)
                {
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, fileName);
                    AutoloaderStatus.InitializeProgressBar(iEndChunk, 1, false, ThreadHelper);
                    byte[] blockStorage = null;

                    sCacheBasePath = "";
                    sCacheBasePath2 = "";

                    //If we are caching this file, put it in the cache directory.
                    sCacheBasePath = fileName.Substring(fileName.LastIndexOf("\\"));
                    sCacheBasePath = sCacheBasePath.Substring(0, sCacheBasePath.LastIndexOf("."));

                    if (AllowDataCache && oAutoloaderLib.DataCacheEnabled)
                    {
                        sCacheBasePath2 = String.Empty;
                        String v_SavedCacheLockFilePath = String.Empty;
                        // With a version, the cache folder key gains it as an extra segment:
                        // \Data\Parts.mdb\7 for version 7.
                        sCacheVersionPath = fileName;
                        if (version != "-1")
                        {
                            sCacheVersionPath = sCacheVersionPath + "\\" + version;
                        }
                        List<string> lstErrors = new List<string>();
                        // Same two outcomes as in GetFileChunkedNCompressed: a saved lock path
                        // turns on writing chunks into the cache, and a cache file path is passed
                        // on so chunks come from the cached copy. No expected size is passed here.
                        if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref sCacheBasePath2, 
                            ref v_SavedCacheLockFilePath, sCacheVersionPath, sCacheBasePath + ".zip.", iEndChunk, version,null,
                            ref lstErrors,false))
                        {
                            if (v_SavedCacheLockFilePath != null && v_SavedCacheLockFilePath.Length > 0)
                            {
                                bCachedFileSystemAllowCaching = true;
                                this.m_sCacheLock = v_SavedCacheLockFilePath;
                            }
                            else if (sCacheBasePath2 != null && sCacheBasePath2.Length > 0)
                            {
                                bUseCachedFileSystemFile = true;
                                this.m_sCacheLock = sCacheBasePath2;
                            }
                        }
                        if (lstErrors.Count > 0)
                        {
                            oAutoloaderLib.LogCacheValidationErrors(lstErrors, null, null, this.m_alCacheValidationErrors);
                        }
                    }

                    if (AllowGlobalDataCache && oAutoloaderLib.GlobalDataCacheServerInfo.IsValid(false) && !(oAutoloaderLib.IsInternalUser))
                    {
                        bUseCachedGlobalFile = oAutoloaderLib.IsGlobalDataCacheValid(fileName, iEndChunk, version);
                        //this check is here to handle the following condition:
                        //I am not running as a service (I am a GUI autoloader), have the global data
                        //cache, and I have data cache enabled.  In this case, I will run into this 
                        //condition, in which I don't want to display the following message, because it 
                        //will be displayed by the loop below
                        if (bUseCachedGlobalFile && (!AllowDataCache || !oAutoloaderLib.DataCacheEnabled))
                        {
                            //This writes to the tray
                            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, ZALDETIA.AutoloaderLib.Resources.Strings.DownloadingFromGlobalCache);
                        }
                    }

                    

                    while (bSuccess && iStartChunk <= iEndChunk)
                    {
                        if (ThreadHelper.oThreadedUI.Canceled)
                        {
                            return false;
                        }
                        // sCacheBasePath2 held the path from the lock call and is overwritten here
                        // with the chunk key, which is also its cache file name. Example:
                        // \Data\Parts.mdb, version 7, chunk 3 gives \Data\Parts.mdb\7\Parts.zip.3,
                        // and version -1 gives \Data\Parts.mdb\Parts.zip.3.
                        if (version == "-1")
                        {
                            sCacheBasePath2 = fileName + sCacheBasePath + ".zip." + iStartChunk.ToString();
                        }
                        else
                        {
                            sCacheBasePath2 = fileName + "\\" + version.ToString() + sCacheBasePath + ".zip." + iStartChunk.ToString();
                        }
                        // When startTimer is false, timing and the rate, percentage and time-left
                        // updates are skipped, but the size totals are still counted.
                        if (startTimer)
                        {
                            m_oDownloadInfo.StartTimer();
                        }
                        Boolean bServerSideFileSuccess = false;
                        AutoloaderReturnCode oAutoloaderReturnCode = AutoloaderReturnCode.Success;
                        bSuccess &= oAutoloaderLib.GetChunkedNZipped(ref blockStorage, sCacheBasePath2, -1L,
                        UpdateServer, true, bUseCachedFileSystemFile, ref bServerSideFileSuccess, out DownloadSource, ref oAutoloaderReturnCode,
                        bUseCachedGlobalFile, null);
                        // ServerUpdating cancels the run. In silent mode this goes directly
                        // through the shared helper; otherwise a message box is shown first and
                        // the cancel delegate is posted to the threaded UI.
                        if (oAutoloaderReturnCode == AutoloaderReturnCode.ServerUpdating)
                        {
                            
                            oAutoloaderLib.PostMessageToLogFile(ZALDETIA.AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, "Autoloader.GetFileChunkedNZipped", false);
                            if (IsSilentMode)
                            {
                                m_oALThreadHelper.oThreadedUI.CancelAutoloader(AutoloaderBaseCampCancelType.AutoCancel);
                            }
                            else
                            {
                                MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.None);
                                RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDCancelAutoloader, AutoloaderBaseCampCancelType.AutoCancel);
                            }
                            return false;
                        }

                        if (bSuccess)
                        {
                            Double KBytesDownloaded = blockStorage.Length / 1024.0;
                            if (startTimer)
                            {
                                m_oDownloadInfo.StopTimer(KBytesDownloaded);
                            }
                            m_oDownloadInfo.AddToTotalFilesKB(bServerSideFileSuccess, KBytesDownloaded);

                            if (bCachedFileSystemAllowCaching)
                            {
                                oAutoloaderLib.WriteFileToCache(sCacheBasePath2, blockStorage);
                            }

                            // Each chunk is flushed as soon as it is written, so the file on disk
                            // grows chunk by chunk.
                            if (fileStream != null)
                            {
                                fileStream.Write(blockStorage, 0, blockStorage.Length);
                                fileStream.Flush();
                            }

                            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);

                            if (startTimer)
                            {
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetTransferRate, m_oDownloadInfo.CurrentAvgTransferRate.ToString("f2"));
                            }
                            iStartChunk++;
                        }
                        else
                        {
                            m_oDownloadInfo.StopTimer(0);
                            oAutoloaderLib.PostMessageToLogFile("Failed getting chunk " + iStartChunk.ToString() + " for file " + fileName, "Autoloader.GetFileChunkedNZipped", true);
                            //Couldn't get the next chunk, so we're finished
                            break;
                        }

                    }

                    // The cache version file is written only when this run filled the cache and
                    // the version is set: not null, not empty and not -1.
                    if ((bSuccess && bCachedFileSystemAllowCaching)
                    && ((version != null && version.Length > 0) && version != "-1"))
                    {
                        oAutoloaderLib.UpdateVersionFile(sCacheVersionPath, version);
                    }
                }
            }
            catch (Exception ex)
            {
                oAutoloaderLib.PostMessageToLogFile("An exception has occurred when getting chunk " + iStartChunk.ToString() + " for file " + fileName + ": " + ex.Message, "Autoloader.GetFileChunkedNZipped", true);
                bSuccess = false;
            }
            finally
            {
                // Closes the caller's stream on every exit, so callers that retry must pass in a
                // newly created stream.
                if (fileStream != null)
                {
                    fileStream.Close();
                }
                if (m_sCacheLock != null && m_sCacheLock.Length > 0)
                {
                    oAutoloaderLib.RemoveLock(m_sCacheLock);
                    m_sCacheLock = String.Empty;
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
                }
            }
            return bSuccess;
        }

    }
}
