/*
 * Downloads the chunked, zipped product-knowledge files of one version, optionally for one brand
 * or for the patch or manual set, into a temp folder, and coordinates that download with a shared
 * data cache. GetChunkedNZippedPKFilesForBrand picks a server, builds a cache path and asks
 * GetCacheLock whether this run must fill the cache or can read an existing copy. It then walks
 * the file list: it reuses a same-size copy from an earlier temp directory, otherwise copies from
 * the cache (manual files) or fetches through GetChunkedNZipped, then updates progress and the
 * manifest and writes to the cache while it holds the write lock. The caller's ref cacheLock
 * carries the held lock and is released in the finally block. LogCacheValidationErrors turns
 * validation messages into server-side records, UpdateFilesManifest closes a file's entry in the
 * XML manifest, and the rest declares enums, a marshaling struct and a delegate.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Windows.Forms;
using System.Xml;
using System.Xml.XPath;

using ZALDETIA.WebDav;
using ZALDETIA.AutoloaderLib.Shared;
using System.Data.SqlClient;

using Ionic.Zip;
using System.ServiceModel;
using Microsoft.Win32;


namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Data Cache Methods
        /// <summary>
        /// Returns true only when every processed file succeeded. It stops at the first failed file
        /// and returns false on cancel, on a ServerUpdating reply, on manual files that would need
        /// a fresh cache write, or on any exception. An empty pkFileList skips the loop and returns
        /// true. cacheLock is passed by ref so the caller sees which lock is held; the finally
        /// block releases it and resets it to empty.
        /// </summary>
        public bool GetChunkedNZippedPKFilesForBrand(AutoloaderStatusThreadHelper pkDownloadThreadHelper, string tempPath, bool usingPkDownloadThread, FileStructList pkFileList, BrandVersion brandToDownload, bool getPatchFiles, bool handleManualFiles, string configuratorPath, ref string cacheLock, AutoloaderServerSideUpdateRecordList serverSideCacheValidationErrors, AutoloaderStatusThreadHelper overallStatusThreadHelper, bool isSilentMode, List<string> previousTempDirectories, clsDownloadInfo downloadInfo, AutoloaderPerformanceData autoloaderPerformanceDataContainer, bool runFromBaseCamp)
        {
            // Result for the current file only; blnFinalReturn below starts true and is ANDed with
            // it after each file.
            bool blnReturn = false;
            bool blnFinalReturn = true;
            // Manifest whose per-file status is closed off after each successful file, unless
            // manual files are being handled.
            string manifestPath = RootDirectory + "\\PKManifest.xml";
            int processedCnt = 0;
            // Set through ref by GetChunkedNZipped and passed on to AddToTotalFilesKB so the KB
            // totals can tell whether the cache was reachable.
            bool noAccessRightsToCache = false;

            // True only when GetCacheLock handed out a new lock, which means every fetched file is
            // also written into the cache and the version file is updated at the end.
            bool UpdatingSomethingInCache = false;
            // True when the cache already holds a directory for this version; it is passed to
            // GetChunkedNZipped for each file.
            bool cachedSomethingForOnDemandCachedFile = false;
            bool UpdatingFromGlobalCache = false;
            string server; //if it's not the default repository (user or global), we want to know that
            // Only non-internal users get a server chosen for this file list; an empty or null
            // choice falls back to UpdateServer.
            if (!InternalUser)
            {
                server = PickBestServerForPK(pkFileList);
                if (server == null || server.Length == 0)
                {
                    server = UpdateServer;
                }
            }
            else
            {
                server = UpdateServer;
            }

            // The status line names the server only when it differs from the default UpdateServer.
            if (server != UpdateServer)
            {
                try
                {
                    string serverip = server.Substring(0, server.IndexOf("/", 7, server.Length - 7));
                    AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateStatus, String.Format(Resources.Strings.DownloadingFromServerIP, serverip));
                }
                catch
                {
                    AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateStatus, Resources.Strings.DownloadingFromServer);
                }
            }


            try
            {
                // Branded downloads get their own cache subfolder "\BrandName"; no brand or a
                // BrandID of zero or less adds nothing.
                string available = brandToDownload == null || brandToDownload.BrandID <= 0 ? String.Empty : "\\" + brandToDownload.BrandName ;
                // Cache path is base\configurator\pk<version>[.patch][.manual][\Brand]; for
                // example version 12, patch files and brand "X" give "...\pk12.patch\X". The same
                // path is later used by the global cache check and UpdateVersionFile.
                string cacheFilePath = CENTERPOINT_BASE_PATH + "\\" + configuratorPath + "\\pk" + pkFileList.Version.ToString();
                if (getPatchFiles)
                {
                    cacheFilePath += ".patch";
                }
                if (handleManualFiles)
                {
                    cacheFilePath += ".manual";
                }
                cacheFilePath += available; 
                // Cache handling runs only with the data cache enabled; otherwise the user just
                // sees a connecting message.
                if (DataCacheEnabled)
                {
                    // Check to see if a new version of pk exists in the cache
                    string existingDir = String.Empty;
                    string newLock = String.Empty;
                    string fileOfInterest = String.Empty;
                    // For unbranded lists the file of interest is a name prefix ending in a dot,
                    // e.g. version 12 gives "pk12.zip." or "pk12.patch.zip.". The manual flag does
                    // not change this name.
                    if (brandToDownload == null || brandToDownload.BrandID <= 0)
                    {
                        if (getPatchFiles)
                        {
                            fileOfInterest = "pk" + pkFileList.Version.ToString() + ".patch.zip.";
                        }
                        else
                        {
                            fileOfInterest = "pk" + pkFileList.Version.ToString() + ".zip.";
                        }
                    }
                    else
                    {

                        // For a brand, the first entry of the matching list (manual patch, manual,
                        // or regular PK files) is taken; if that list is null or empty,
                        // fileOfInterest stays empty.
                        if (handleManualFiles)
                        {
                            if (getPatchFiles)
                            {
                                if ((brandToDownload.PkManualPatchFiles != null) && (brandToDownload.PkManualPatchFiles.Count > 0))
                                {
                                    fileOfInterest = brandToDownload.PkManualPatchFiles[0].FileName;
                                }
                            }
                            else
                            {
                                if ((brandToDownload.PkManualFiles != null) && (brandToDownload.PkManualFiles.Count > 0))
                                {
                                    fileOfInterest = brandToDownload.PkManualFiles[0].FileName;
                                }
                            }
                        }
                        else
                        {
                            if ((brandToDownload.PkFiles != null) && (brandToDownload.PkFiles.Count > 0))
                            {
                                fileOfInterest = brandToDownload.PkFiles[0].FileName;
                            }
                        }
                        // Keeps the part after the last backslash, then cuts after the last dot,
                        // so "dir\brandA.zip.003" becomes "brandA.zip.". An empty name stays empty
                        // because both LastIndexOf calls return -1.
                        fileOfInterest = fileOfInterest.Substring(fileOfInterest.LastIndexOf("\\") + 1);
                        fileOfInterest = fileOfInterest.Substring(0, fileOfInterest.LastIndexOf(".") + 1);
                    }

                    List<String> cacheValidationErrors = new List<string>();
                    long? totalexpectedsize = null;
                    // The expected total is the sum of all chunk sizes in the list; it stays null
                    // when size validation is turned off.
                    if (DoValidateCacheTotalFileSize())
                    {
                        totalexpectedsize = (long?)pkFileList.Sum(x => x.FileSize);
                    }
                    // The cache is not recorded on getting a lock for manual files or when this
                    // client only updates from the cache.
                    bool RecordCacheOnGetLock = true;
                    if (handleManualFiles || CacheRole.Equals(CacheRoles.UpdateFromCacheOnly))
                    {
                        RecordCacheOnGetLock = false;
                    }


                    // GetCacheLock fills either newLock or existingDir through ref and adds any
                    // validation messages to cacheValidationErrors.
                    if (GetCacheLock(pkDownloadThreadHelper, ref existingDir, ref newLock, cacheFilePath, fileOfInterest, pkFileList.Count, pkFileList.Version.ToString(), totalexpectedsize, ref cacheValidationErrors, false, RecordCacheOnGetLock))
                    {
                        // A non-empty newLock means this run holds the write lock and must fill
                        // the cache as it downloads.
                        if (newLock != null && newLock.Length > 0)
                        {
                            UpdatingSomethingInCache = true;
                            cacheLock = newLock;
                            if (handleManualFiles)
                            {
                                PostMessageToLogFile(String.Format("Failed to get a read lock for file {0}", pkFileList[0].FileName), "GetChunkedNZippedPKFilesForBrand", true);
                                // Deleting the lock file here does not clear cacheLock, so the
                                // finally block still calls RemoveLock on it after this return.
                                File.Delete(cacheLock);

                                // Reminder: We are not going to download Manual Update files from the Master because the client needs the Manual Update files to be pulled
                                // from where the IT techs have put the files manually -- on their local, internal network
                                if (cacheValidationErrors.Count > 0)
                                {
                                    LogCacheValidationErrors(cacheValidationErrors, brandToDownload, default(ZipFileStruct?), serverSideCacheValidationErrors);
                                }
                                return false;
                            }
                        }
                        else if (existingDir != null && existingDir.Length > 0)
                        {
                            cachedSomethingForOnDemandCachedFile = true;
                            cacheLock = existingDir;
                            if (handleManualFiles)
                            {
                                PostMessageToLogFile(String.Format("Manual File: {0} is present in cache, will use Manual Files instead of Managed Files", pkFileList[0].FileName), "GetChunkedNZippedPKFilesForBrand", false);
                            }
                        }
                    }

                    // Validation errors are reported whether or not a lock or directory was
                    // granted.
                    if (cacheValidationErrors.Count > 0)
                    {
                        LogCacheValidationErrors(cacheValidationErrors, brandToDownload, default(ZipFileStruct?), serverSideCacheValidationErrors);
                    }
                }
                else
                {
                    AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateStatus, Resources.Strings.ConnectingToTheServer);
                }

                // The global cache is consulted only for non-internal users and counts as valid
                // only for the same path, chunk count and version; the status message appears only
                // when the local cache is off.
                if (GlobalDataCacheServerInfo.IsValid(false) && !IsInternalUser)
                {
                    UpdatingFromGlobalCache = IsGlobalDataCacheValid(cacheFilePath, pkFileList.Count, pkFileList.Version.ToString());
                    if (UpdatingFromGlobalCache && !DataCacheEnabled)
                    {

                        AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateStatus, Resources.Strings.DownloadingFromGlobalCache);
                    }
                }

                // With the PK thread, each file adds Max/3 + 1 to the bar, e.g. a maximum of 300
                // gives an increment of 101.
                int totalProgressBarUpdateFrequencyCounter = 0;
                int totalPkProgressBarValueIncrement = 1;
                // Setup the pk/cpm overall progress bar stuff
                if (usingPkDownloadThread)
                {
                    totalProgressBarUpdateFrequencyCounter = 0;
                    totalPkProgressBarValueIncrement = pkDownloadThreadHelper.oTStatus.MaxProgressBarValue / 3 + 1;
                    AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetupSetupProgressBar, 0, pkDownloadThreadHelper.oTStatus.MaxProgressBarValue, totalPkProgressBarValueIncrement);
                    AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetFileType, Resources.Strings.ProductKnowledge);
                }

                // Loop through the rest of the files in the list.                
                DateTime pkUpdateStartDT = DateTime.Now;
                // Files are processed in list order; processedCnt counts them from 1.
                foreach (FileStruct file in pkFileList)
                {
                    bool UsedCachedFile = false;
                    // If the user clicked the cancel button, then bail
                    if (pkDownloadThreadHelper.oThreadedUI.Canceled)
                    {
                        return false;
                    }

                    processedCnt++;
                    
                    // Without the PK thread, each file gets its own 0..1 progress bar; in both
                    // cases the file name is shown.
                    if (!usingPkDownloadThread)
                    {
                        AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetupSetupProgressBar, 0, 1, 1);
                        AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetFileName, file.FileName);
                    }
                    else
                    {
                        AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetFileName, file.FileName);
                    }

                    // Outside the service, both tempPath and the file's own subfolder are created
                    // if missing and marked hidden before anything is written there.
                    if (!RunningFromService)
                    {
                        FileInfo fi = new FileInfo(tempPath + file.FileName);
                        DirectoryInfo dir = new DirectoryInfo(tempPath);
                        if (!dir.Exists)
                        {
                            dir.Create();
                            dir.Refresh();
                            dir.Attributes = FileAttributes.Hidden;
                        }
                        dir = null;


                        dir = new DirectoryInfo(fi.DirectoryName);
                        if (!dir.Exists)
                        {
                            dir.Create();
                            dir.Refresh();
                            dir.Attributes = FileAttributes.Hidden;
                        }
                        dir = null;

                    }
                    //Check the local drive's temp folder if another Downloader Instance has n-1 pk on the drive
						// If cached file (in other directory) matches size and does not exist in new folder -> copy file to folder.
                    byte[] Payload = null;
                    // The per-file timer is stopped again after a success or a failure.
                    if (!usingPkDownloadThread)
                    {
                        downloadInfo.StartTimer();
                    }                    
                    // True on every 50th file (50, 100, ...), which is what GetChunkedNZipped
                    // receives as its notify flag.
                    bool notifyOnManagedPKChunk = processedCnt % 50 == 0;

                    string dlFilePath;
                    // Names that do not already contain CENTERPOINT_BASE_PATH get it prepended;
                    // names that do are used unchanged.
                    if (file.FileName.IndexOf(CENTERPOINT_BASE_PATH) == -1)
                    {
                        dlFilePath = CENTERPOINT_BASE_PATH + file.FileName;
                    }
                    else
                    {
                        dlFilePath = file.FileName;
                    }

                    bool AutoloaderFileCopiedFromExistingFile = false;

                    // An earlier temp directory may already hold the chunk; the path drops leading
                    // and trailing backslashes and every case-sensitive "Centerpoint" from the
                    // combined path.
                    foreach (string dir in previousTempDirectories)
                    {
                        FileInfo matchingFile = new FileInfo(Path.Combine(dir, dlFilePath.Trim('\\')).Replace("Centerpoint", String.Empty));
                        if (matchingFile.Exists)
                        {
                            // Only an equal byte length is checked; the first matching directory
                            // wins and the file is copied over any existing temp copy.
                            if (matchingFile.Length == file.FileSize)
                            {
                                matchingFile.CopyTo(tempPath + file.FileName, true);
                                PostMessageToLogFile("A Copy of " + file.FileName + " already exists.", "GetChunkedNZippedPKFilesForBrand", false);
                                blnFinalReturn = true;
                                blnReturn = true;
                                AutoloaderFileCopiedFromExistingFile = true;
                                UsedCachedFile = true;
                                break;
                            }
                        }
                    }
                    // ds stays None when the file came from an earlier temp directory, so the log
                    // then shows "None" as the download source.
                    DownloadSources ds = DownloadSources.None;
                    AutoloaderReturnCode updatingPKReturnCode = AutoloaderReturnCode.Success;

                    if (!AutoloaderFileCopiedFromExistingFile)
                    {
                        // Manual files come only from the cache; if CopyFileChunkFromCache fails,
                        // the file fails and the loop stops.
                        if (handleManualFiles)
                        {
                            // Reminder -- if the Manual Update file isn't in the cache, it will never get there -- IT guy has to put it into cache.
                            blnReturn = CopyFileChunkFromCache(dlFilePath, tempPath + file.FileName, file.FileSize);
                            if (blnReturn)
                            {
                                UsedCachedFile = true;
                                ds = DownloadSources.FromCache;
                            }
                        }
                        else
                        {
                            // Fills Payload with the file's bytes and sets ds to where they came
                            // from; a ServerUpdating reply arrives through updatingPKReturnCode.
                            blnReturn = GetChunkedNZipped(ref Payload, dlFilePath, file.FileSize, server, notifyOnManagedPKChunk, cachedSomethingForOnDemandCachedFile, ref noAccessRightsToCache, out ds, ref updatingPKReturnCode, UpdatingFromGlobalCache, null);
                        }
                    }

                    // A server-side update in progress cancels the whole autoloader: directly in
                    // silent mode, otherwise after a message box and through the UI thread.
                    if (updatingPKReturnCode == AutoloaderReturnCode.ServerUpdating)
                    {
                        PostMessageToLogFile(Resources.Strings.AutoloaderDisabledMessage, "AutoloaderLib.GetChunkedNZippedPKFilesForBrand", false);
                        if (isSilentMode)
                        {
                            overallStatusThreadHelper.oThreadedUI.CancelAutoloader(AutoloaderBaseCampCancelType.AutoCancel);
                            return false;
                        }
                        else
                        {
                            MessageBox.Show(Resources.Strings.AutoloaderDisabledMessage, "Autoloader", MessageBoxButtons.OK);
                            AutoloaderStatus.RunDelegateOnThreadedUI(overallStatusThreadHelper.oThreadedUI, overallStatusThreadHelper.oDCancelAutoloader, AutoloaderBaseCampCancelType.AutoCancel);
                            return false;
                        }
                    }

                    // One failed file makes the overall result false for good, even though earlier
                    // files succeeded.
                    blnFinalReturn &= blnReturn;

                    if (blnReturn)
                    {
                        PostMessageToLogFile("Updated file " + file.FileName + ".[Download Source: " + ds.ToString() + "]", "Autoloader.GetChunkedNZippedPKFilesForBrand", false);
                        double Buffer_Length;
                        // The size in KB comes from the file on disk when it was copied, otherwise
                        // from the payload, e.g. 2048 bytes give 2.0.
                        if (UsedCachedFile)
                        {
                            FileInfo savedFile = new FileInfo(tempPath + file.FileName);
                            Buffer_Length = savedFile.Length / 1024.0;
                        }
                        else
                        {
                            Buffer_Length = Payload.Length / 1024.0;
                        }
                        if (!usingPkDownloadThread)
                        {
                            downloadInfo.StopTimer(Buffer_Length);
                        }
                        // Totals are added in both progress modes, even though the timer runs only
                        // without the PK thread.
                        downloadInfo.AddToTotalFilesKB(noAccessRightsToCache, Buffer_Length);

                        // A downloaded payload is written to the temp folder only outside the
                        // service; copied files are already there.
                        if (!RunningFromService && !UsedCachedFile)
                        {
                            File.WriteAllBytes(tempPath + file.FileName, Payload);
                        }

                        if (!usingPkDownloadThread)
                        {
                            //File was successfully fetched
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateTotalProgressBar);
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateProgressBar);
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetPercentCompleted, downloadInfo.PercentCompleted.ToString());
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetEstTimeLeft, downloadInfo.EstTimeLeft);
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetTransferRate, downloadInfo.CurrentAvgTransferRate.ToString("f2"));

                            // If we are manually updating, do not bother updating the status file
                            if (!handleManualFiles)
                            {
                                // Closes this file's entry in the manifest using
                                // UpdateFilesManifest, while the threaded branch uses
                                // UpdatePKManifest.
                                UpdateFilesManifest(file.FileName, manifestPath);
                            }
                        }
                        else
                        {
                            // Every third file the overall bar is set up again with the current
                            // maximum and advanced once.
                            totalProgressBarUpdateFrequencyCounter++;

                            // Update the progress bars:
                            // So.. we know that we have three steps, pk download, cpm download, cpm setup.  Each is weighted at how long it takes, so
                            // we will add 1 cpm bar for pk and 2 cpm bar for cpm every time we have downloaded a file.
                            //
                            // There is a little problem with this is that the total maximum for pk can change over the course of the 
                            // download process.  During the pk -> cpm switch phase it doesn't work well, same with the cpm download -> setup phase.
                            // So we'll check it here to ensure that each is updated to this time.
                            if (totalProgressBarUpdateFrequencyCounter == 3)
                            {
                                totalProgressBarUpdateFrequencyCounter = 0;
                                AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetupSetupProgressBar, 0, pkDownloadThreadHelper.oTStatus.MaxProgressBarValue, totalPkProgressBarValueIncrement);
                                AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateTotalProgressBar);
                            }

                            // The PK bar moves by the increment computed before the loop.
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDUpdateProgressBarInt, totalPkProgressBarValueIncrement);

                            //Next, we have to calculate % complete for overall PK/Cpm.
                            //The problem is the the pk bar may have a different maximum than the cpm bar so we can't take the progress bar value.
                            // Get the pk/cpm overall progress percentage complete.
                            //
                            float fTemp = Convert.ToSingle(Convert.ToSingle(AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDGetCurrentTotalProgressBarValue)) / pkDownloadThreadHelper.oTStatus.MaxTotalProgressBarValue);
                            fTemp *= 100;

                            //...and set it..
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetPercentCompleted, System.Convert.ToString(Math.Round(Convert.ToDecimal(fTemp), 2)));

                            // Time left and transfer rate are not estimated in threaded mode, so
                            // "--" is shown.
                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetEstTimeLeft, "--");

                            AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDSetTransferRate, "--");

                            // If we are manually updating, do not bother updating the status file
                            if (!handleManualFiles)
                            {
                                UpdatePKManifest(file.FileName, manifestPath);
                            }
                        }

                        // If we are updating the cache, stuff it
                        if (UpdatingSomethingInCache)
                        {
                            if (AutoloaderFileCopiedFromExistingFile)
                            {
                                Payload = System.IO.File.ReadAllBytes(tempPath + file.FileName);
                            }
                            // The cache write goes to the base path plus the file's list name,
                            // whatever source supplied the bytes.
                            WriteFileToCache(CENTERPOINT_BASE_PATH + file.FileName, Payload);
                            // For now I am going to assume that writing to a cache will work each time
                        }
                    }
                    else
                    {
                        // A failed file records zero KB on the timer, logs its source and ends the
                        // loop; later files are not tried.
                        downloadInfo.StopTimer(0d);
                        PostMessageToLogFile("Failed to update file " + file.FileName + ".[Download Source: " + ds.ToString() + "]", "Autoloader.GetChunkedNZippedPKFilesForBrand", true);
                        break;
                    }

                }

                // We're done here
                if (blnFinalReturn && UpdatingSomethingInCache)
                {
                    // The cache's version file is updated only when every file succeeded and this
                    // run held the write lock.
                    UpdateVersionFile(cacheFilePath, pkFileList.Version.ToString());
                }

                // Performance data is recorded only after full success and only when a container
                // was passed in.
                if (blnFinalReturn && autoloaderPerformanceDataContainer != null)
                {
                    // Size comes from the list's declared chunk sizes, not from bytes actually
                    // moved, in KB.
                    double totalFilesKBFromWebSvc = pkFileList.Sum(x => x.FileSize) / 1024.0;
                    DateTime pkUpdateEndDT = DateTime.Now;
                    AutoloaderDownloadPerformanceData autoloaderPerfData = new AutoloaderDownloadPerformanceData();
                    autoloaderPerfData.StartTime = pkUpdateStartDT;
                    autoloaderPerfData.EndTime = pkUpdateEndDT;
                    // The string round trip rounds to two decimals, e.g. 1234.5678 becomes
                    // "1234.57" and then 1234.57.
                    autoloaderPerfData.AutoloaderDownloadSize = Convert.ToDouble(totalFilesKBFromWebSvc.ToString("#0.00"));
                    autoloaderPerfData.AutoloaderDownloadAvgTransferRate = Convert.ToDouble(downloadInfo.CurrentAvgTransferRate.ToString("#0.00"));
                    autoloaderPerfData.RunningFromService = RunningFromService;
                    autoloaderPerfData.TotalsFilesKBFromWebServices = Convert.ToDouble(totalFilesKBFromWebSvc.ToString("#0.00"));
                    autoloaderPerfData.CacheType = GetCacheType();
                    autoloaderPerfData.RunFromBaseCamp = runFromBaseCamp;
                    autoloaderPerfData.RunWithUI = !isSilentMode;
                    autoloaderPerfData.TotalChunks = pkFileList.Count;
                    // BrandID keeps its default when no brand was given.
                    if (brandToDownload != null)
                    {
                        autoloaderPerfData.BrandID = brandToDownload.BrandID;
                    }
                    autoloaderPerfData.IsBinaryPatch = getPatchFiles;
                    autoloaderPerformanceDataContainer.Add(autoloaderPerfData);
                }

                if (!blnFinalReturn)
                {
                    // Lets log something if we didn't update all the way properly
                    PostMessageToLogFile("Some parts of updating PK failed", "AutoloaderLib.GetChunkedNZippedPKFilesForBrand", true);
                }

            }
            catch (Exception Ex)
            {
                // Any exception is logged with its message and makes the result false; the finally
                // block still releases the lock.
                PostMessageToLogFile("Exception Occurred: " + Ex.Message, "AutoloaderLib.GetChunkedNZippedPKFilesForBrand", true);
                blnFinalReturn = false;
            }
            finally
            {
                // Runs on every exit path; clearing the ref string tells the caller that no lock
                // is held anymore. The cancel button is re-enabled only in the non-threaded mode.
                if (cacheLock != null && cacheLock.Length > 0)
                {
                    RemoveLock(cacheLock);
                    cacheLock = String.Empty;
                    if (!usingPkDownloadThread)
                    {
                        AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI, pkDownloadThreadHelper.oDEnableCancelBtn);
                    }
                }
            }

            return blnFinalReturn;
        }
        #endregion

        /// <summary>
        /// Plain field holder for a file's size as an int, a hash string, an assembly file version
        /// and a last-modified time.
        /// </summary>
        private class AutoloaderFileComparisonData
        {
            public int FileSize;
            public string HashValue;
            public string AssemblyFileVersion;
            public DateTime LastModifiedTimeStamp;
        }

        /// <summary>
        /// Each message becomes a CacheValidation update record tagged with brand and PK version,
        /// is logged, and then all records are inserted server-side. The list is cleared afterwards
        /// so later calls do not insert the same records again.
        /// </summary>
        public void LogCacheValidationErrors(List<String> cacheValidationErrors, BrandVersion brandToDownload, ZipFileStruct? fsFile, AutoloaderServerSideUpdateRecordList serverSideCacheValidationErrors)
        {
            // A null record list ends the call before anything is logged.
            if (serverSideCacheValidationErrors == null)
            {
                return;
            }
            foreach (string c in cacheValidationErrors)
            {
                // Each message gets a record of type CacheValidation, that is 16.
                AutoloaderServerSideUpdateRecord record = serverSideCacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                // Brand data comes from brandToDownload when given, otherwise it is derived from
                // the zip file's base path.
                if (brandToDownload != null)
                {
                    record.PKBrands = brandToDownload.BrandName;
                    record.PKVersion = brandToDownload.PKVersion;
                }
                else if (fsFile != null)
                {
#region derive the PK file's brand
                    string rfort = String.Empty;
                    // For paths under "Images\" the brand is the next path segment, e.g.
                    // "Data\Images\BrandA\x" gives "BrandA".
                    if ((fsFile != null) && (fsFile.Value.BasePath.Contains("Images\\")))
                    {
                        rfort = fsFile.Value.BasePath.Substring(fsFile.Value.BasePath.IndexOf("Images\\") + @"Images\".Length);
                        if (rfort.Contains("\\"))
                        {
                            rfort = rfort.Substring(0, rfort.IndexOf("\\"));
                        }
                    }
                    else if ((fsFile != null) && (fsFile.Value.BasePath.Contains("CentralizedProductFilterRuleVersions\\")))
                    {
                        // Filter-rule files use "MainPK" for BrandID 0, otherwise the backend name
                        // looked up from the brand ID; any other path leaves the brand empty.
                        rfort = (fsFile.Value.BrandID == 0 ? "MainPK" : GetBackendNameFromBrandID(Convert.ToInt32(fsFile.Value.BrandID)));
                    }
#endregion
                    record.RecordBrandProcessed(rfort);
                    record.PKVersion = fsFile.Value.Version;
                }
                serverSideCacheValidationErrors.RecordUpdateError(record, c);
                PostMessageToLogFile(c.Trim(), "Autoloader.CacheValidationError", true);
            }
                
            // Runs even when the message list was empty.
            InsertAutoloaderServerSideRecords(serverSideCacheValidationErrors);
            serverSideCacheValidationErrors.Clear();
        }

        /// <summary>
        /// Marks one file's entry as done by changing an attribute value from "open" to "closed" in
        /// the XML manifest and saves the file only when such an entry was found.
        /// </summary>
        public void UpdateFilesManifest(string finishedFile, string manifestFile)
        {
            #region updates the manifest that describes pk downloads status, type, etc. as well as xml file readiness
            try
            {
                bool entryFound = false;
                XmlDocument XMLDOC = new XmlDocument();
                // A missing or malformed manifest throws, and the catch only logs it as
                // non-critical.
                XMLDOC.Load(manifestFile);
                foreach (XmlNode Node in XMLDOC.SelectNodes("/AutoloaderManifest/Files/File"))
                {
                    bool DoUpdateStatus = false;
                    // Attributes are checked in document order: once the "name" attribute matches,
                    // any later attribute on the same node whose value is "open" is closed. A
                    // status attribute placed before "name" is therefore not changed.
                    foreach (XmlAttribute Attribute in Node.Attributes)
                    {
                        if (Attribute.Name == "name" & Attribute.Value == finishedFile)
                        {
                            DoUpdateStatus = true;
                        }
                        if (Attribute.Value == "open" & DoUpdateStatus)
                        {
                            entryFound = true;
                            Attribute.Value = "closed";
                        }
                    }
                }
                // If no node matched, nothing is saved and a non-error message is logged.
                if (!entryFound)
                {
                    PostMessageToLogFile("Failed to update status for file " + finishedFile, "AutoloaderLib.UpdateFileManifest", false);
                }
                else
                {
                    XMLDOC.Save(manifestFile);
                }
            }
            catch(Exception ex)
            {
                PostMessageToLogFile(String.Format("Ignoring non-critical issue updating {0}: {1}", manifestFile, ex.Message), "AutoloaderLib.UpdateFileManifest", false);
            }
            #endregion
        }

        /// <summary>
        /// Explicit values fix the stored numbers for each status.
        /// </summary>
        public enum AutoloaderProgressStatusTypes
        {
            InProgress = 0,
            Successful = 1,
            Unsuccessful = 2,
        }

        /// <summary>
        /// Explicit values fix the number stored for each kind of PK manifest entry.
        /// </summary>
        public enum PKManifestFileType
        {
            ZipFiles = 0,
            PatchFiles = 1,
            UnzippedFiles = 2,
            Manual = 3,
            PatchManual = 4,
        }

        /// <summary>
        /// Marshaling layout for reparse point data: a 4-byte tag and six 2-byte fields make a
        /// 16-byte header, so with the 16368-byte buffer the struct is 16384 bytes.
        /// </summary>
        private struct REPARSE_GUID_DATA_BUFFER
        {
            public uint ReparseTag;
            public ushort ReparseDataLength;
            public ushort Reserved;
            public ushort SubstituteNameOffset;
            public ushort SubstituteNameLength;
            public ushort PrintNameOffset;
            public ushort PrintNameLength;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16368)]
            public byte[] PathBuffer;
        }

        /// <summary>
        /// Signature for showing an install form for an application; it returns the dialog result
        /// and reports through NeverInstall whether the user declined for good.
        /// </summary>
        private delegate DialogResult ShowInstallApplicationFormDelegate(ApplicationInstall ApplicationInstall, Icon Icon, Form ParentForm, out bool NeverInstall);

        /// <summary>
        /// Values match the Windows TOKEN_ELEVATION_TYPE numbering, which starts at 1.
        /// </summary>
        private enum TokenElevationType
        {
            TokenElevationTypeDefault = 1,
            TokenElevationTypeFull = 2,
            TokenElevationTypeLimited = 3,
        }

        /// <summary>
        /// Values match the Windows TOKEN_INFORMATION_CLASS numbering used with
        /// GetTokenInformation, starting at 1.
        /// </summary>
        private enum TokenInformationClass
        {
            TokenUser = 1,
            TokenGroups = 2,
            TokenPrivileges = 3,
            TokenOwner = 4,
            TokenPrimaryGroup = 5,
            TokenDefaultDacl = 6,
            TokenSource = 7,
            TokenType = 8,
            TokenImpersonationLevel = 9,
            TokenStatistics = 10,
            TokenRestrictedSids = 11,
            TokenSessionId = 12,
            TokenGroupsAndPrivileges = 13,
            TokenSessionReference = 14,
            TokenSandBoxInert = 15,
            TokenAuditPolicy = 16,
            TokenOrigin = 17,
            TokenElevationType = 18,
            TokenLinkedToken = 19,
            TokenElevation = 20,
            TokenHasRestrictions = 21,
            TokenAccessInformation = 22,
            TokenVirtualizationAllowed = 23,
            TokenVirtualizationEnabled = 24,
            TokenIntegrityLevel = 25,
            TokenUiAccess = 26,
            TokenMandatoryPolicy = 27,
            TokenLogonSid = 28,
            MaxTokenInfoClass = 29,
        }

        /// <summary>
        /// Numeric update kinds; LogCacheValidationErrors converts CacheValidation to its int value
        /// to get a record.
        /// </summary>
        public enum UpdateTypes
        {
            PK = 1,
            Configurator = 2,
            CenterpointDB = 3,
            ReportingDB = 4,
            Databases = 5,
            DotNetFramework = 6,
            SqlToAccessDatabases = 7,
            BrandedDatabases = 8,
            Application = 9,
            ConvertCenterpointDB = 10,
            ChangeCenterpointDBPassword = 11,
            ZipFile = 12,
            AdditionalFile = 13,
            AdditionalBrandedDatabases = 14,
            CentralizedProductFilteringRules = 15,
            CacheValidation = 16,
            ObtainCenterpointPassword = 17,
        }

    }
}
