/*
 * Brings the local configurator and product-knowledge (PK) files up to date through a chain of
 * calls. UpdateConfiguratorOrPK collects the PK versions it depends on, from cached transformation
 * releases and from the mainline version. It fetches each one through GetPKData, then pulls the
 * newest file lists, writes the results to the local database, and records the outcome. When the
 * cache role calls for it, it also copies brand files back to the cache.
 * UpdateFileWithManualFileCheck prefers a manual zip held in the cache and falls back to the
 * managed file, both through UpdateFile. UpdateFile assembles a chunked zip in the temp directory,
 * unzips it into RootDirectory and applies a deleted-files list. Every method shares m_sCacheLock,
 * m_sAutoloaderErrorMessage, m_oDownloadInfo and the progress UI reached through
 * RunDelegateOnThreadedUI, and each cache lock is released and m_sCacheLock cleared before the
 * next one is taken.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.ServiceModel;
using System.ServiceProcess;
using System.Windows.Forms;

using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Resources;
using ZALDETIA.AutoloaderLib.Shared;


namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// This is the worker class that actually does updates to the various
    /// files (i.e., the primary AutoLoader process)
    /// </summary>
    public partial class Autoloader
    {
        #region "Private Functions"

        /// <summary>
        /// Updates the configurator or PK files.  Handles whether we are Brand specific or Data Access Type based.
        /// </summary>
        /// <param name="ThreadHelper">UI helper object</param>
        /// <param name="newWay">Whether this is an Update Exe or Loader form</param>
        /// <param name="IsPKUpdate">Is this a PK Update(true) or Configurator Update(false)</param>
        /// <param name="MostRecentPKFiles">List of Files from PK Mgr to retrieve new configurator with</param>
        /// <param name="MostRecentPKBrandVersions">A collection of Brands and their versions from the new PK Manifest</param>
        /// <param name="MostRecentPKMissingBrands">A collection of Brands and their versions from the new PK Manifest, only includes brands that we don't have</param>
        /// <returns>If the overall update was successful</returns>
        public bool UpdateConfiguratorOrPK(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, bool IsPKUpdate, FileStructList MostRecentPKFiles, BrandVersionList MostRecentPKBrandVersions, BrandVersionList MostRecentPKMissingBrands)
        {
            #region Initial Setup

            // A lock left in m_sCacheLock by an earlier step is released before anything else, and
            // the field is emptied so later non-empty checks do not remove it a second time.
            if (m_sCacheLock != null && m_sCacheLock.Length > 0)
            {
                oAutoloaderLib.RemoveLock(m_sCacheLock);
                m_sCacheLock = string.Empty;
            }

            bool Success = true;
            string message;
            // Looks up the update record for PK or configurator from the enum value as an int. The
            // same record goes to GetPKFilesNew and is marked finished or errored at the end, so
            // every exit after this point should record against it.
            AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(IsPKUpdate ? Convert.ToInt32(UpdateTypes.PK) : Convert.ToInt32(UpdateTypes.Configurator));

            // The record is stamped with the target PKVersion before any download starts.
            oUpdateRecord.PKVersion = PKVersion;

            // Shows which kind of update is running in the progress UI before any lookups begin.
            RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetFileType,
                            IsPKUpdate ? Strings.ProductKnowledge : Strings.Configurator);


            // Filled by the call below with one entry per cached brand version; it is read by the
            // dependency loop and, if everything succeeds, saved back by
            // UpdateLocalSynchronizedPKBrandVersionInfo.
            SynchronizedPKBrandVersionInfoList cachedBrandVersions = new SynchronizedPKBrandVersionInfoList();

            // This result is the starting value of Success. If it is false, the dependency loop
            // below still runs, but Success can no longer become true, so the file downloads and
            // database writes are skipped.
            Success = oAutoloaderLib.GetCurrentTransformationPKInformation(out cachedBrandVersions);


            #endregion Initial Setup

            // Accumulates every (PK version, brands) dependency to fetch. Transformation-release
            // dependencies are added first and the mainline dependencies are appended after them,
            // so the download loop handles them in that order.
            PKBrandDependenciesList MainlinePKBrandDependenciesTemp = new PKBrandDependenciesList();
            PKBrandDependenciesList TransformationBrandDependenciesTemp;

            foreach (var transformationPKInfo in cachedBrandVersions)
            {
                // Only entries with ConfiguratorType 0 take part. Any other configurator type is
                // skipped whether or not it is a transformation release.
                if (transformationPKInfo.ConfiguratorType != 0) // 0: the default configurator type
                    continue;

                if (transformationPKInfo.IsTransformationRelease == true)
                {
                    TransformationBrandDependenciesTemp = new PKBrandDependenciesList();

                    // Each transformation release is resolved on its own with a one-element
                    // version array. A failed lookup marks the whole update as failed but does not
                    // stop the loop, so the remaining entries are still gathered.
                    if (oAutoloaderLib.GetAllRelatedVersions3(new int[] { transformationPKInfo.PKVersion }, out TransformationBrandDependenciesTemp, false))
                    {
                        MainlinePKBrandDependenciesTemp.AddRange(TransformationBrandDependenciesTemp);
                    }
                    else
                    {
                        Success = false;
                    }
                }
            }

            PKBrandDependenciesList tempMainlinePkBranddependencies;
            // The mainline dependencies are fetched only while the field is still null, so a value
            // from an earlier call is reused. If the fetch fails, the field stays null and the
            // else branch below aborts the update.
            if (MainlinePKBrandDependencies == null
                && oAutoloaderLib.GetAllRelatedVersions3(new int[] { PKVersion }, out tempMainlinePkBranddependencies, false))
            {
                MainlinePKBrandDependencies = tempMainlinePkBranddependencies;
            }

            if (MainlinePKBrandDependencies != null)
            {
                // The mainline list is appended to the transformation list rather than replacing
                // it.
                MainlinePKBrandDependenciesTemp.AddRange(MainlinePKBrandDependencies);

                // With an empty combined list nothing is fetched and Success keeps its value, so
                // the flow goes straight to the file-list and database steps.
                if (MainlinePKBrandDependenciesTemp.Count > 0)
                {
                    // A GUID without dashes gives a 32-character hex name for a backup copy of
                    // PKManifest.xml. The backup is taken before the dependency downloads and
                    // copied back over the manifest after them, so the manifest as it stood before
                    // the loop is restored.
                    Guid gSaveFileGuid = Guid.NewGuid();
                    string sSaveFileName = gSaveFileGuid.ToString().Replace("-", "");

                    if (File.Exists(RootDirectory + "\\PKManifest.xml"))
                    {
                        try
                        {
                            File.Copy(RootDirectory + "\\PKManifest.xml", RootDirectory + "\\" + sSaveFileName);
                        }
                        catch (Exception oException)
                        {
                            // A failed backup is only logged. With no backup file on disk, the
                            // restore step below finds nothing and leaves the manifest as the
                            // downloads left it.
                            oAutoloaderLib.PostMessageToLogFile(string.Format("Ignoring non-critical issue copying {0} to {1}: {2}",
                                "PKManifest.xml",
                                sSaveFileName,
                                oException.Message), "Autoloader.UpdateConfiguratorOrPK", false);
                        }
                    }

                    // The configurator type is looked up once for ConfiguratorID and passed
                    // unchanged to every GetPKData call in the loop.
                    int configuratorType = oAutoloaderLib.GetConfiguratorType(ConfiguratorID);

                    // The cancel button is disabled for the length of the dependency downloads and
                    // enabled again once the loop completes.
                    RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDDisableCancelBtn,
                            null);

                    foreach (PKBrandDependencies oDependency in MainlinePKBrandDependenciesTemp)
                    {
                        // Each dependency carries its own PK version, which may differ from the
                        // target PKVersion that appears in the log line.
                        int prereqPkVersion = oDependency.PKVersion;

                        // Cancellation is polled before each dependency. It returns false at once,
                        // skipping the manifest restore, the update record and the final log
                        // entry.
                        if (ThreadHelper.oThreadedUI.Canceled)
                            return false;

                        oAutoloaderLib.PostMessageToLogFile("PK Version " + PKVersion.ToString() + " Requires PKVersion " + prereqPkVersion, "Autoloader.UpdatePK", false);

                        // With patch files in use and a cache-only role, no per-version data is
                        // fetched here. The same condition later drives the copy of brand files
                        // back into the cache.
                        if (oAutoloaderLib.UsePKPatchFiles && oAutoloaderLib.CacheRole == CacheRoles.UpdateFromCacheOnly)
                            continue;

                        //get a true AND of whether we are okay
                        Success &= GetPKData(ThreadHelper, prereqPkVersion, configuratorType, oDependency.Brands, IsPKUpdate);
                    }

                    RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDEnableCancelBtn,
                            null);

                    // Copies the backup over the manifest with overwrite and then deletes the
                    // backup. A failure in either step is logged as non-critical and the update
                    // continues.
                    if (File.Exists(RootDirectory + "\\" + sSaveFileName))
                    {
                        try
                        {
                            File.Copy(RootDirectory + "\\" + sSaveFileName, RootDirectory + "\\PKManifest.xml", true);
                            File.Delete(RootDirectory + "\\" + sSaveFileName);
                        }
                        catch (Exception oException)
                        {
                            oAutoloaderLib.PostMessageToLogFile(string.Format("Ignoring non-critical issue moving {0} to {1}: {2}",
                                sSaveFileName,
                                "PKManifest.xml",
                                oException.Message), "Autoloader.UpdateConfiguratorOrPK", false);
                        }
                    }
                }
            }
            else
            {
                // Reached only when the mainline dependency list could not be obtained. The ??
                // keeps any error message already set, so the first failure reported in the
                // session is the one recorded.
                message = "Unable to download list of child PK versions from server";
                m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? message;
                oAutoloaderLib.PostMessageToLogFile(message, "Autoloader.UpdatePK", true);
                m_lAutoloaderUpdateRecords.RecordUpdateError(
                    oUpdateRecord, m_sAutoloaderErrorMessage);
                // Sets the shared progress status to Unsuccessful before returning false without
                // the closing log entry.
                m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                return false;
            }

            // Download of the file lists happens only when every dependency step succeeded. The
            // error message is cleared first so a stale message from earlier does not attach to
            // this run.
            if (Success)
            {
                //if we are here, we made it and have the latest configurator or PK, so:
                // Get Files from the PK Mgr
                // Use the Files from the PK Mgr to get the new Configurator

                m_sAutoloaderErrorMessage = null;
                // Only configurator updates fetch the configurator files. Their result replaces
                // Success, which is true at this point, and the PK file-list result is ANDed onto
                // it.
                if (!IsPKUpdate)
                {
                    Success = GetConfiguratorFiles(ThreadHelper, newWay);
                }
                // The file list is stamped with the target PKVersion before it is handed to
                // GetPKFilesNew.
                MostRecentPKFiles.Version = PKVersion;
                // Missing brands are passed only when the cache role is not
                // UpdateFromServerAndPopulateFullCache; in that role null is passed in their
                // place.
                Success &= GetPKFilesNew(ThreadHelper, newWay, MostRecentPKFiles, MostRecentPKBrandVersions, oAutoloaderLib.CacheRole != CacheRoles.UpdateFromServerAndPopulateFullCache ? MostRecentPKMissingBrands : null, oUpdateRecord);

                // Local database bookkeeping runs only outside the service. The chain of && stops
                // at the first step that returns false: for example, if UpdateLocalBrandVersions
                // fails, the new PK version, the configurator PK version and the synchronized
                // brand info are not written.
                if (Success && !RunningFromService)
                {
                    Success = oAutoloaderLib.UpdateConfiguratorPKDLLList(m_sPKDLLListXML, PKVersion) &&
                                oAutoloaderLib.UpdateConfiguratorPKDLLVersions(m_oPKDLLInfo, PKVersion) &&
                                oAutoloaderLib.UpdatePKDependencies(m_lPKDependencies, PKVersion) &&
                                oAutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing(
                                    PKVersion,
                                    ConfiguratorPath,
                                    MostRecentPKBrandVersions,
                                    MostRecentPKMissingBrands != null,
                                    BrandVersionList.GetBrandIDs(MostRecentPKMissingBrands),
                                    m_dtPKReleaseDate) &&
                                oAutoloaderLib.UpdateLocalBrandVersions(MostRecentPKBrandVersions) &&
                                oAutoloaderLib.UpdateLocalDatabaseNewPKVersion(ConfiguratorVersionID, ConfiguratorVersion, ConfiguratorPath, PKVersion, LocalDataAccessType, PKType, IncrementalPKType, CompiledDLLType, m_dtPKReleaseDate)
                                && oAutoloaderLib.UpdateConfiguratorPKVersion(ConfiguratorVersionID)
                                && oAutoloaderLib.UpdateLocalSynchronizedPKBrandVersionInfo(cachedBrandVersions);
                }
            }

            if (Success)
            {
                // On success the manifest node for the update type is refreshed before the record
                // is marked finished.
                UpdateManifestNode(IsPKUpdate ? NodeTypes.PK : NodeTypes.Configurator);

                message = IsPKUpdate ? "Product knowledge successfully updated" : "Configurator successfully updated";

                m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
            }
            else
            {
                // On failure the first error message recorded in the session wins over this
                // generic one, through the same ?? rule used above.
                message = IsPKUpdate ? "Error updating product knowledge" :
                          "Error updating configurator";
                m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? message;

                m_lAutoloaderUpdateRecords.RecordUpdateError(
                    oUpdateRecord, m_sAutoloaderErrorMessage);
                m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
            }

            // Add logging event at the end of the session logging activities.
            if (!oAutoloaderLib.SkipAutoLoaderUpdateLogging && oUpdateRecord.BrandVersions != null && oUpdateRecord.BrandVersions.Count > 0 && oUpdateRecord.Status == 3)
            {
                // The download log list is created on first use with the current SessionID and
                // then shared across calls.
                if (m_lAutoLoaderDownloadLogs == null)
                {
                    m_lAutoLoaderDownloadLogs = new AutoLoaderUpdateLogList(SessionID);
                }
                // Adds one Catalog log entry per brand/version pair in the record, stamped with
                // local time and this machine's ID.
                foreach (KeyValuePair<int, int> item in oUpdateRecord.BrandVersions)
                {
                    AutoLoaderUpdateLog logItem = new AutoLoaderUpdateLog()
                    {
                        BrandID = item.Key,
                        Version = item.Value,
                        LogType = VersionType.Catalog,
                        LastUpdated = DateTime.Now,
                        MachineID = m_gMachineID
                    };
                    m_lAutoLoaderDownloadLogs.Add(logItem);
                }
            }

            // Runs only after a successful update with patch files and a cache-only role, which is
            // the case in which the dependency downloads were skipped.
            if (Success && oAutoloaderLib.UsePKPatchFiles && oAutoloaderLib.CacheRole == CacheRoles.UpdateFromCacheOnly)
            {
                //Now copy the specific brand files back to the cache
                foreach (var iPKVersionToGet in oAutoloaderLib.CachePKVersionsNeeded.GetPKVersionList())
                {
                    // For example, with RootDirectory "C:\R", ConfiguratorPath "cfg" and version
                    // 12, the source is "C:\R\cfg\pk12" and the target is
                    // "\Centerpoint\cfg\pk12.unzipped". Each brand folder is combined under both.
                    var sourceRoot = RootDirectory + "\\" + ConfiguratorPath + "\\pk" + iPKVersionToGet.ToString();
                    var destRoot = "\\Centerpoint\\" + ConfiguratorPath + "\\pk" + iPKVersionToGet.ToString() + ".unzipped";
                    var cacheMessage = "Copying PK" + iPKVersionToGet.ToString() + " files to cache";

                    oAutoloaderLib.PostMessageToLogFile(cacheMessage, "Autoloader.UpdateConfiguratorOrPK", false);

                    // Clears the file type and file name fields before showing the copy status, so
                    // stale download details are not left on screen.
                    RunDelegateOnThreadedUI(
                        ThreadHelper.oThreadedUI,
                        ThreadHelper.oDSetFileType,
                        "--");

                    RunDelegateOnThreadedUI(
                        ThreadHelper.oThreadedUI,
                        ThreadHelper.oDSetFileName,
                        "--");

                    RunDelegateOnThreadedUI(
                        ThreadHelper.oThreadedUI,
                        ThreadHelper.oDUpdateStatus,
                        string.Format(Strings.CopyingPKFilesBackToCache, iPKVersionToGet.ToString()));

                    RunDelegateOnThreadedUI(
                        ThreadHelper.oThreadedUI,
                        ThreadHelper.oDSetEstTimeLeft,
                        Strings.Copying);

                    // Selects the cache entries whose brand PK version equals the current version.
                    // The query is deferred and is evaluated by the foreach below.
                    var currentCacheVersion = from br in oAutoloaderLib.CachePKVersionsNeeded where br.BrandVersionInfo.BrandPKVersion == iPKVersionToGet select br;

                    foreach (var cpkv in currentCacheVersion)
                    {
                        // Each brand gets its own lock and copy under the version's destination
                        // root.
                        string destination = Path.Combine(destRoot, cpkv.BrandVersionInfo.BrandName);
                        string temp = string.Empty;
                        string release = string.Empty;

                        bool releaseLockCreated = false;
                        var fileList = new List<string>();

                        try
                        {
                            // Asks for a lock on all files ("*") of the brand folder, expecting as
                            // many files as the brand's unzipped file list holds. Only a non-empty
                            // release value allows the copy; a temp value is stored only so the
                            // finally block can remove it.
                            if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref temp, ref release, destination, "*",
                                                            cpkv.BrandVersionInfo.PkUnzippedFiles.Count, "", null, ref fileList, true))
                            {
                                if (!string.IsNullOrEmpty(release))
                                {
                                    releaseLockCreated = true;
                                    m_sCacheLock = release;
                                }
                                else if (!string.IsNullOrEmpty(temp))
                                {
                                    m_sCacheLock = temp;
                                }
                            }

                            // Validation errors reported by the lock call are logged whether or
                            // not a lock was granted.
                            if (fileList.Count > 0)
                            {
                                oAutoloaderLib.LogCacheValidationErrors(fileList, null, null, m_alCacheValidationErrors);
                            }

                            if (releaseLockCreated)
                            {
                                // Copies the brand folder from the local PK tree into the cache
                                // destination. Success or failure only changes the log text, not
                                // Success.
                                if (oAutoloaderLib.CopyFilesToCache(Path.Combine(sourceRoot, cpkv.BrandVersionInfo.BrandName), destination, null))
                                {
                                    cacheMessage = "Copying PK" + iPKVersionToGet.ToString() + " files to cache was successful";
                                }
                                else
                                {
                                    cacheMessage = "ERROR: Copying PK" + iPKVersionToGet.ToString() + " files to cache failed";
                                }

                                // The log entry is flagged as an error exactly when the message
                                // text contains "ERROR".
                                oAutoloaderLib.PostMessageToLogFile(cacheMessage, "Autoloader.UpdateConfiguratorOrPK", cacheMessage.Contains("ERROR"));
                            }
                        }
                        finally
                        {
                            // The finally block removes the held lock even if the copy throws.
                            if (!string.IsNullOrEmpty(m_sCacheLock))
                            {
                                oAutoloaderLib.RemoveLock(m_sCacheLock);
                            }
                        }
                    }
                    // Progress advances once per PK version, after all of its brands have been
                    // handled.
                    m_oDownloadInfo.UpdatePercentCompleted();

                    RunDelegateOnThreadedUI(
                        ThreadHelper.oThreadedUI,
                        ThreadHelper.oDUpdateTotalProgressBar,
                        null);

                    RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetEstTimeLeft,
                            m_oDownloadInfo.EstTimeLeft);

                    RunDelegateOnThreadedUI(
                                ThreadHelper.oThreadedUI,
                                ThreadHelper.oDSetPercentCompleted,
                                m_oDownloadInfo.PercentCompleted.ToString());
                }
            }

            // Every path that reaches here logs the final message. The flag marks it as an error
            // when Success is false.
            oAutoloaderLib.PostMessageToLogFile(message, "Autoloader.UpdateConfiguratorOrPK", !Success);
            return Success;
        }

        /// <summary>
        /// The cache path filter is built from the file's base path and version. For example,
        /// BasePath "\pk\a" and Version 5 give "\centerpoint\pk\a\5".
        /// </summary>
        private bool UpdateFileWithManualFileCheck(AutoloaderStatusThreadHelper threadHelper, ZipFileStruct fsFile, bool updateLocal, out DownloadSources downloadSource, bool allowDownLoadFromServer)
        {
            bool fileResults = false;
            downloadSource = AutoloaderLib.DownloadSources.None;
            var pathFilter = "\\centerpoint" + fsFile.BasePath + "\\" + fsFile.Version;

            //So check the manual files first
            if (oAutoloaderLib.DataCacheEnabled)
            {
                // A manual zip is looked for only when the data cache is enabled. If one is found,
                // it is fetched with server download disabled and with ".manual" appended to the
                // path.
                if (oAutoloaderLib.GetManualZipFileFromCache(pathFilter, out ZipFileStruct manualFile))
                {
                    fileResults = UpdateFile(threadHelper, manualFile, updateLocal, out downloadSource, false, pathFilter + ".manual", true);
                }
            }

            //Then if manual file wasn't updated, check to make sure the managed file was
            if (!fileResults)
            {
                // The managed file is tried whenever the manual attempt was skipped or failed.
                // This second call overwrites downloadSource, so the caller sees the source of
                // whichever attempt ran last.
                fileResults = UpdateFile(threadHelper, fsFile, updateLocal, out downloadSource, allowDownLoadFromServer, pathFilter, false);
            }

            return fileResults;
        }

        /// <summary>
        /// Downloads a chunked file in binary from the Update Server.
        /// </summary>
        /// <param name="ThreadHelper">UI helper object</param>
        /// <param name="fsFile">details on the file to assemble</param>
        /// <param name="UpdateLocal">Is this file to be saved to the local repository ..or just a check</param>
        /// <returns>true if successful</returns>
        private bool UpdateFile(AutoloaderStatusThreadHelper ThreadHelper, ZipFileStruct fsFile, bool UpdateLocal, out DownloadSources DownloadSource, bool AllowDownLoadFromServer, string filePath, bool isManualFile)
        {
            // Becomes true when the current chunk is already on disk at its temp path, either
            // reused from an earlier temp directory or copied from the cache. When it stays false,
            // the chunk's bytes are in fsFileData instead.
            bool b = false;
            DownloadSource = AutoloaderLib.DownloadSources.None;

            bool bUnzipped = false;
            RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetFileType,
                            fsFile.FileName + "...");

            RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDUpdateStatus,
                            Strings.Downloading);

            // Filled by GetChunkedNZipped through ref with one chunk's bytes, and reused for each
            // chunk in turn.
            byte[] fsFileData = null;

            string sWebFile = "";
            // Chunks are numbered from 1 through FileChunk. A count of zero means the loop never
            // runs.
            int Chunks = fsFile.FileChunk;
            int curchunk = 1;  // current chunk being downloaded...

            // Manual files start unsuccessful and can proceed only if the cache lock step below
            // finds a release lock. Managed files start successful.
            bool bSuccess = !isManualFile;
            // Passed to GetChunkedNZipped to tell it a release lock is held on this file in the
            // cache.
            bool bCacheLocked = false;
            // When set, every assembled chunk is also written into the cache and the cache version
            // file is updated at the end.
            bool isManagedFileCachedLocked = false;
            bool bGetFromGlobalDataCache = false;
            // Set by GetChunkedNZipped and passed to the download statistics, which use it to
            // split the totals by source.
            bool wasFileLoadedFromLocalCache = false;

            try
            {

                if (oAutoloaderLib.DataCacheEnabled)
                {
                    string lockRelease = string.Empty,
                            lockTemp = string.Empty;

                    var fileList = new List<string>();

                    // A total size is sent for validation only when cache size validation is
                    // switched on; otherwise null is passed.
                    long? fileTotalSize = null;
                    if (oAutoloaderLib.DoValidateCacheTotalFileSize())
                    {
                        fileTotalSize = fsFile.FileSize;
                    }

                    // Files need not already exist in the cache for manual files, or for a
                    // cache-only role that is not allowed to fall back to the server.
                    bool requireFileExists = true;
                    if (isManualFile || (oAutoloaderLib.CacheRole.Equals(CacheRoles.UpdateFromCacheOnly) && !AllowDownLoadFromServer))
                        requireFileExists = false;

                    // The chunk count and version are passed along with the lock request. Any
                    // validation problems come back in fileList.
                    if (oAutoloaderLib.GetCacheLock(ThreadHelper,
                                                 ref lockRelease, ref lockTemp, filePath,
                                                 fsFile.FileName + ".", Chunks, fsFile.Version.ToString(), fileTotalSize, ref fileList, false, requireFileExists))
                    {
                        // A temp lock means the chunks will be written into the cache as they
                        // arrive. A release lock means the file is read from the cache, which is
                        // also the only way a manual file gets bSuccess set to true.
                        if (lockTemp != null && lockTemp.Length > 0)
                        {
                            //If we get the temp file, then we will copy that down to the client machine
                            isManagedFileCachedLocked = true;
                            m_sCacheLock = lockTemp;
                        }
                        else if (lockRelease != null && lockRelease.Length > 0)
                        {
                            bCacheLocked = true; // set that the file is currently locked.
                            m_sCacheLock = lockRelease;

                            //Copying from a cached file instead of doing a server update.
                            bSuccess = true;

                            if (isManualFile)
                            {
                                oAutoloaderLib.PostMessageToLogFile(
                                string.Format("Manual File: {0} is present in cache, will use Manual Files instead of Managed Files.", fsFile.FileName),
                                "Autoloader.UpdateFile", false);
                            }
                        }
                    }

                    // Cache validation errors are logged together with the file details whenever
                    // any were reported.
                    if (fileList.Count > 0)
                        oAutoloaderLib.LogCacheValidationErrors(fileList, null, fsFile, m_alCacheValidationErrors);
                }

                // The global data cache is consulted only when the file is still eligible, its
                // server info is valid and the user is not internal. The status text is changed
                // only when the local data cache is off.
                if (bSuccess
                    && oAutoloaderLib.GlobalDataCacheServerInfo.IsValid(false)
                    && !oAutoloaderLib.IsInternalUser)
                {
                    bGetFromGlobalDataCache = oAutoloaderLib.IsGlobalDataCacheValid(filePath, Chunks, fsFile.Version.ToString());

                    if ((bGetFromGlobalDataCache) && (!oAutoloaderLib.DataCacheEnabled))
                    {
                        RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDUpdateStatus,
                            Strings.DownloadingFromGlobalCache);
                    }
                }

                // The per-file progress bar runs from 0 to the chunk count, advancing one step per
                // chunk.
                RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetupSetupProgressBar,
                            new object[] { 0, Chunks, 1 });

                RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetFileName,
                            fsFile.FileName);

                FileStream fs = null;

                // The unzip destination folder is created up front: RootDirectory\BasePath\Version
                // when the version is appended to the base path, otherwise RootDirectory joined
                // directly with BasePath.
                if (UpdateLocal)
                {
                    //If this is a single file, then add the version to the base path
                    if (fsFile.AddVersionToBasePath)
                    {
                        var pathToEnsure = ZALDETIA.AutoloaderLib.AutoloaderLib.CombinePath(RootDirectory, fsFile.BasePath);
                        pathToEnsure = ZALDETIA.AutoloaderLib.AutoloaderLib.CombinePath(pathToEnsure, fsFile.Version.ToString());

                        if (!Directory.Exists(pathToEnsure))
                        {
                            Directory.CreateDirectory(pathToEnsure);
                        }
                    }
                    else
                    {
                        if (!Directory.Exists(RootDirectory + fsFile.BasePath))
                        {
                            Directory.CreateDirectory(RootDirectory + fsFile.BasePath);
                        }
                    }
                }

                //******* DOWNLOAD THE CHUNKS AND ASSEMBLE THE BINARY FILE

                while (bSuccess && curchunk <= Chunks)
                {
                    // Cancellation is checked before each chunk. Returning here still runs the
                    // finally block, which releases any cache lock.
                    if (ThreadHelper.oThreadedUI.Canceled)
                    {
                        return false;
                    }

                    // For example, TempDirectory "C:\T", BasePath "\pk", FileName "a.zip" and
                    // chunk 2 give "C:\T\pk\a.zip.2". Its folder is created if missing.
                    string sDestFileName = TempDirectory + fsFile.BasePath + "\\" + fsFile.FileName + "." + curchunk.ToString();

                    FileInfo fiDestFile = new FileInfo(sDestFileName);

                    if (!Directory.Exists(fiDestFile.DirectoryName))
                    {
                        Directory.CreateDirectory(fiDestFile.DirectoryName);
                    }

                    // The same chunk name under filePath is the source for the cache or server
                    // copy and the target when writing back to the cache.
                    sWebFile = filePath + "\\" + fsFile.FileName + "." + curchunk.ToString();

                    m_oDownloadInfo.StartTimer();

                    bool fileLoaded = false;
                    b = false;
                    // A chunk left in any earlier temp directory is reused by copying it over the
                    // destination. The first match wins and no download is made for that chunk.
                    foreach (string localTempDirectory in m_alPreviousTempDirectories)
                    {
                        FileInfo localTempDirectoryFile = new FileInfo(localTempDirectory + "\\" + fsFile.BasePath + "\\" + fsFile.FileName + "." + curchunk.ToString());

                        if (localTempDirectoryFile.Exists)
                        {
                            localTempDirectoryFile.CopyTo(sDestFileName, true);

                            oAutoloaderLib.PostMessageToLogFile("A copy of " + localTempDirectoryFile.Name + " already exists.", "UpdateFile", false);

                            bSuccess = true;
                            fileLoaded = true;
                            b = true;
                            break;
                        }

                    }

                    // Stays Success unless GetChunkedNZipped reports a different code, so reused
                    // chunks and manual copies never trigger the server-updating exit below.
                    AutoloaderReturnCode oReturnCode = AutoloaderReturnCode.Success;
                    if (!fileLoaded)
                    {
                        // Manual chunks are copied straight from the cache to the temp file.
                        // Managed chunks are returned in fsFileData by GetChunkedNZipped, which
                        // may take them from the cache, the global cache or the server.
                        if (isManualFile)
                        {
                            bSuccess &= oAutoloaderLib.CopyFileChunkFromCache(sWebFile, sDestFileName, -1);
                            if (bSuccess)
                            {
                                b = true;
                                DownloadSource = AutoloaderLib.DownloadSources.FromCache;
                            }
                        }
                        else
                        {
                            bSuccess &= oAutoloaderLib.GetChunkedNZipped(ref fsFileData, sWebFile, -1, UpdateServer, true,
                                                                       bCacheLocked, ref wasFileLoadedFromLocalCache, out DownloadSource, ref oReturnCode, bGetFromGlobalDataCache, null, AllowDownLoadFromServer);
                        }
                    }

                    // When the server reports it is updating, the autoloader is cancelled:
                    // silently in silent mode, otherwise after a message box. The method returns
                    // false without touching the remaining chunks.
                    if (oReturnCode == AutoloaderReturnCode.ServerUpdating)
                    {
                        oAutoloaderLib.PostMessageToLogFile(Strings.AutoloaderDisabledMessage, "Autoloader.GetFileChunkedNZipped", true);

                        if (IsSilentMode)
                        {
                            //cancel autoloader without showing UI
                            m_oALThreadHelper.oThreadedUI.CancelAutoloader(AutoloaderBaseCampCancelType.AutoCancel);
                        }
                        else
                        {
                            MessageBox.Show(Strings.AutoloaderDisabledMessage, "Autoloader", MessageBoxButtons.OK);
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDCancelAutoloader,
                                new object[] { AutoloaderBaseCampCancelType.AutoCancel });
                        }

                        return false;
                    }

                    if (bSuccess)
                    {
                        double dFileChunkLength;

                        // The chunk size in KB comes from the file on disk when the chunk was
                        // copied, otherwise from the buffer. For example, 2048 bytes gives 2.0.
                        if (b)
                        {
                            FileInfo fiWrittenChunk = new FileInfo(sDestFileName);
                            dFileChunkLength = (double)fiWrittenChunk.Length / 1024.0;
                        }
                        else
                        {
                            dFileChunkLength = (double)fsFileData.Length / 1024.0;
                        }

                        m_oDownloadInfo.StopTimer(dFileChunkLength);

                        m_oDownloadInfo.AddToTotalFilesKB(wasFileLoadedFromLocalCache, dFileChunkLength);

                        RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDUpdateTotalProgressBar,
                            null);

                        RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDUpdateProgressBar,
                            null);

                        RunDelegateOnThreadedUI(
                                    ThreadHelper.oThreadedUI,
                                    ThreadHelper.oDSetPercentCompleted,
                                    m_oDownloadInfo.PercentCompleted.ToString());

                        RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetEstTimeLeft,
                            m_oDownloadInfo.EstTimeLeft);

                        RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetTransferRate,
                            m_oDownloadInfo.CurrentAvgTransferRate.ToString("f2"));

                        // With a temp cache lock, each chunk is also written into the cache. A
                        // chunk reused from an earlier temp directory is read back from disk
                        // first, because fsFileData does not hold it.
                        if (isManagedFileCachedLocked)
                        {
                            if (fileLoaded)
                            {
                                //So copy from the local file....
                                fsFileData = File.ReadAllBytes(sDestFileName);
                            }

                            oAutoloaderLib.WriteFileToCache(
                                sWebFile, fsFileData);
                        }

                        // Only downloaded buffers are written to the temp file, since copied
                        // chunks are already there. With UpdateLocal false the buffer is not
                        // written at all.
                        if (UpdateLocal && !b)
                        {
                            fs = fiDestFile.Create();

                            fs.Write(fsFileData, 0, fsFileData.Length);
                            fs.Flush();
                            fs.Close();
                        }

                        // The chunk number advances only on success. A failure logs the chunk
                        // number and breaks out with bSuccess false.
                        curchunk += 1;
                    }
                    else
                    {
                        m_oDownloadInfo.StopTimer(0);
                        oAutoloaderLib.PostMessageToLogFile(
                            "Failed getting chunk " + curchunk.ToString() + " for file " + fsFile.FileName,
                            "Autoloader.UpdateFile",
                            true);
                        break;
                    }
                }//end chunk while loop

                // Writes close their stream inside the loop, so this only closes the handle from
                // the last chunk written.
                if (fs != null)
                    fs.Close();

                // The cache version file is updated only when all chunks were written into the
                // cache and the file carries a positive version.
                if (bSuccess && isManagedFileCachedLocked && fsFile.Version > 0)
                {
                    oAutoloaderLib.UpdateVersionFile(filePath, fsFile.Version.ToString());
                }
            }
            catch (Exception e)
            {
                // Any exception during locking or download is logged and turns the result into
                // failure. The unzip step below is then skipped.
                oAutoloaderLib.PostMessageToLogFile(
                    "Exception Occurred: " + e.Message,
                    "AutoloaderManager.UpdateFile",
                    true);
                bSuccess = false;
            }
            finally
            {
                // Runs on every exit from the try, including cancel and server-updating returns.
                // The cancel button is re-enabled only when a lock had been held.
                if (m_sCacheLock != null && m_sCacheLock.Length > 0)
                {
                    oAutoloaderLib.RemoveLock(m_sCacheLock);
                    m_sCacheLock = string.Empty;

                    RunDelegateOnThreadedUI(
                        ThreadHelper.oThreadedUI,
                        ThreadHelper.oDEnableCancelBtn,
                        null);
                }
            }

            // Unzip runs only when every chunk succeeded and local update was requested. It is
            // given the path of chunk ".1", and the other chunks sit beside it in the same temp
            // folder.
            if (bSuccess && UpdateLocal)
            {
                string sDestinationPath;

                if (fsFile.AddVersionToBasePath)
                {
                    // Uses the same destination rule as the folder creation before the chunk loop,
                    // so the archive lands in the folder made there.
                    sDestinationPath = ZALDETIA.AutoloaderLib.AutoloaderLib.CombinePath(RootDirectory, fsFile.BasePath);
                    sDestinationPath = ZALDETIA.AutoloaderLib.AutoloaderLib.CombinePath(sDestinationPath, fsFile.Version.ToString());
                }
                else
                {
                    sDestinationPath = RootDirectory + fsFile.BasePath;
                }

                bUnzipped = oAutoloaderLib.UnZip(TempDirectory + fsFile.BasePath + "\\" + fsFile.FileName + ".1",
                     sDestinationPath, ThreadHelper.oTStatus);
            }

            // The method's result is the unzip outcome, not just the download outcome.
            if (bUnzipped)
            {
                // An unzipped archive may carry a list of files to remove from the base path. Each
                // removal failure is logged as a warning and the rest of the list is still
                // processed.
                if (File.Exists(RootDirectory + fsFile.BasePath + "\\" + m_sDeletedXML))
                {
                    List<string> alFilesToDelete = new List<string>(GetFilesToDelete(RootDirectory + fsFile.BasePath, m_sDeletedXML));

                    foreach (string sFileToDelete in alFilesToDelete)
                    {
                        try
                        {
                            oAutoloaderLib.PostMessageToLogFile(
                                "Removing file " + sFileToDelete,
                                "Autoloader.UnzipChunkedFile",
                                false);

                            if (File.Exists(sFileToDelete))
                            {
                                File.Delete(sFileToDelete);
                            }
                        }
                        catch
                        {
                            oAutoloaderLib.PostMessageToLogFile(
                                "Warning - Failed to Remove file " + sFileToDelete,
                                "Autoloader.UnzipChunkedFile",
                                false);
                        }
                    }

                    //Now delete the deleted.xml, as we don't need it anymore:

                    try
                    {
                        // The list file is deleted once processed. Failure here is ignored.
                        File.Delete(RootDirectory + fsFile.BasePath + "\\deleted.xml");
                    }
                    catch
                    {
                        //Unable to delete the deleted.xml file, this is fine
                    }
                }
                // The zip entry is recorded only after a successful unzip, flagged as manual or
                // managed.
                oAutoloaderLib.UpdateZipFileEntry(fsFile, isManualFile);
            }
            else //The File failed to download\unzip properly, so delete the folder and all sub files from the temp folder:
            {
                // On failure, this file's folder is removed from every earlier temp directory, so
                // a later attempt cannot reuse possibly bad chunks from them.
                foreach (string localTempDirectory in m_alPreviousTempDirectories)
                {
                    if (Directory.Exists(localTempDirectory + fsFile.BasePath))
                    {
                        oAutoloaderLib.PostMessageToLogFile(
                            "Deleting previous temp " + fsFile.BasePath + " directory.",
                            "Autoloader.UpdateFile",
                            false);
                        Directory.Delete(localTempDirectory + fsFile.BasePath, true);
                    }
                }

            }

            // The current temp folder for this file is removed whether the unzip succeeded or
            // failed.
            if (Directory.Exists(TempDirectory + fsFile.BasePath))
            {
                Directory.Delete(TempDirectory + fsFile.BasePath, true);
            }

            return bUnzipped;
        }

        /// <summary>
        /// Handles the different ways we need to update based on download protocals
        /// </summary>
        /// <param name="ThreadHelper">UI helper object</param>
        /// <param name="fileList">FileList struct which is derived from getting a fileList of xml</param>
        /// <returns>success or failure of whether the file list got updated</returns>
        public bool UpdateFileList(AutoloaderStatusThreadHelper ThreadHelper, FileStructList fileList, ref List<string> cacheValidationErrors, ref DownloadSources downloadSource)
        {
            // Stays false for any download type other than ChunkedNZipped, so only that type can
            // report success.
            bool b = false;

            RunDelegateOnThreadedUI(
                            ThreadHelper.oThreadedUI,
                            ThreadHelper.oDSetFileType,
                            fileList.ListName + "...");

            if (fileList.DownloadType == DownloadType.ChunkedNZipped)
            {
                //just copy to temp and local, always process the whole file
                b = GetChunkedNZippedFiles(
                                    ThreadHelper,
                                    fileList,
                                    ref cacheValidationErrors,
                                    ref downloadSource);

                // The chunked files are unzipped only outside the service and only after every
                // chunk arrived.
                if (b && !RunningFromService)
                    b = UnzipChunkedFileList(ThreadHelper, fileList);
            }

            return b;
        }

        #endregion
    }
}
