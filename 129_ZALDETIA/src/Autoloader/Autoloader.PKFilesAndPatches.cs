/*
 * Installs PK file sets for a configurator and records the work for progress and performance
 * reporting. GetPKFilesNew either works through each needed PK version, copying brand files from a
 * local cache under a cache lock, sending the rest to GetPKFiles and then registering that version
 * in the local database, or hands the whole job to GetPKFiles. ApplyPKBinaryPatchFiles applies
 * binary patch files to each accessible brand and returns the IDs of the brands it patched.
 * GetChunkedNZippedFiles downloads a file list one file at a time and can read from or fill a
 * shared data cache and a global cache. The cache copy and the download both keep the lock they
 * hold in the m_sCacheLock field, and both feed m_oDownloadInfo and the performance data
 * container. UpdateManifestNode, with GetNodeName, closes the "open" status attribute of one
 * section of AutoloaderManifest.xml.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml;

using ZALDETIA.AutoloaderLib;
using System.Threading;
using ADOX;
using System.Data.OleDb;
using ADODB;
using System.ServiceProcess;
using System.Data.SqlServerCe;
using System.Management;
using System.Web;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib.Shared;
using System.Net.NetworkInformation;

namespace ZALDETIA.Autoloader
{    
    /// <summary>
    /// The Autoloader class is the main object for the Autoloader application.
    /// </summary>
    public partial class Autoloader
    {
        #region Helper Methods

        /// <summary>
        /// Local method to retrieve the PK files from the server.
        /// This method handles 2 main use cases:
        /// 1. Cache Server does not exist, or exists and a Patch does not - Methodically go through each PK Version's manifest starting with the current version..
        /// else
        /// 2. Cache Server exists and has a Patch. - We need to install PK Versions starting with the oldest and work our way up (rather than starting with the latest PK version to work down).
        /// Parameters should be self explanatory
        /// </summary>
        /// <param name="ThreadHelper"></param>
        /// <param name="newWay"></param>
        /// <param name="PKFileList"></param>
        /// <param name="BrandVersions"></param>
        /// <param name="MissingBrands"></param>
        /// <param name="updateRecord"></param>
        /// <returns></returns>
        private bool GetPKFilesNew(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, FileStructList PKFileList, BrandVersionList BrandVersions, BrandVersionList MissingBrands, AutoloaderServerSideUpdateRecord updateRecord)
        {
            // bResult starts as true, so a version whose brands all came from the cache, and that
            // needs no server delta, still reaches the registration block. bRet holds the result
            // of a CopyFilesFromCache call and stays false until a copy is attempted.
            bool bResult = true;
            bool bRet = false;

            // The cache path needs three things: patch files must be enabled, the cache role must
            // be UpdateFromCacheOnly, and at least one cached PK entry must be needed. If any of
            // these fails, the else branch passes the caller's file list and brands straight to
            // GetPKFiles.
            if (oAutoloaderLib.UsePKPatchFiles && 
                oAutoloaderLib.CacheRole == CacheRoles.UpdateFromCacheOnly && 
                oAutoloaderLib.CachePKVersionsNeeded.Count > 0)
            {
                // BaseBrand is the first brand with BrandID 0, which is the main PK. If there is
                // none it stays null, and every version's registration then ends in the "Unable to
                // copy Main PK database" branch and returns false.
                BrandVersion BaseBrand = null;
                foreach (BrandVersion brand in BrandVersions)
                {
                    if (brand.BrandID == 0)
                    {
                        BaseBrand = brand;
                        break;
                    }
                }

                //If we could use a cache, we will install every PK needed from the cache
                //Then we will finish it off with the delta (the below while loop)
                foreach(int PKVersion in oAutoloaderLib.CachePKVersionsNeeded.GetPKVersionList())
                {
                    // These are per-version accumulators. fileList receives the server delta
                    // manifest and missingBrandVersion the brands that could not come from the
                    // full cache. needCachedPatches records whether any missing brand sits in the
                    // patch cache, and it is passed on to GetPKFiles.
                    FileStructList fileList = new FileStructList();
                    BrandVersionList missingBrandVersion = new BrandVersionList();
                    bool needCachedPatches = false;
                    // Every outer pass walks the whole needed list but acts only on entries for
                    // the current PKVersion. For example, entries for versions 10 and 11 are
                    // handled in two separate passes, one per version.
                    foreach (CachePKVersion cachedPK in oAutoloaderLib.CachePKVersionsNeeded)
                    {
                        DateTime startTime = DateTime.Now;

                        String message = String.Empty;
                        String BrandName = String.Empty;
                        // BrandName is used only in log text. The main PK (BrandID 0) is logged as
                        // "MainPK".
                        if (cachedPK.BrandVersionInfo.BrandID == 0)
                        {
                            BrandName = "MainPK";
                        }
                        else
                        {
                            BrandName = cachedPK.BrandVersionInfo.BrandName;
                        }

                        // A brand whose files already exist locally for this version is skipped
                        // entirely, so it is neither copied nor added to the delta.
                        if (cachedPK.BrandVersionInfo.PKVersion == PKVersion && !oAutoloaderLib.IsPKExistForBrand(ConfiguratorPath, cachedPK.BrandVersionInfo, PKVersion))
                        {
                            // Only full-cache entries are copied here. Every other cache location
                            // falls to the else branch and becomes part of the server delta.
                            if (cachedPK.PKLocation == PKCacheLocationType.FullPKCache)
                            {
                                message = "Copying PK files for " + BrandName + " from the cache";
                                oAutoloaderLib.PostMessageToLogFile(message, "Autoloader.ApplyPKBinaryPatchFiles", false);

                                string UI_Message = String.Empty;
                                // The destination is under RootDirectory and the source under the
                                // fixed \Centerpoint root. For example, with ConfiguratorPath
                                // "cfg", version 12 and brand "X", files go from
                                // \Centerpoint\cfg\pk12.unzipped\X to RootDirectory\cfg\pk12\X.
                                // For the main PK the brand name is empty, so both paths end in a
                                // backslash.
                                string destination = RootDirectory + "\\" + ConfiguratorPath + "\\pk" + PKVersion.ToString() + "\\" + cachedPK.BrandVersionInfo.BrandName;
                                //We're always going to copy it from base camp.
                                string source = "\\Centerpoint\\" + ConfiguratorPath + "\\pk" + PKVersion.ToString() + ".unzipped" + "\\" + cachedPK.BrandVersionInfo.BrandName;
                                
                                //Setup UI
                                if (cachedPK.BrandVersionInfo.BrandID > 0)
                                {
                                    // Branded entries get a status text formatted with the brand
                                    // name, and the main PK gets the plain text.
                                    UI_Message = String.Format(AutoloaderLib.Resources.Strings.CopyingPKFilesFromCacheBranded, cachedPK.BrandVersionInfo.BrandName);
                                }
                                else
                                {
                                    UI_Message = AutoloaderLib.Resources.Strings.CopyingPKFilesFromCache;
                                }
                                // Resets the file type and file name labels to "--" and sets the
                                // status and time labels before copying starts.
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, "--");
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, "--");
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, UI_Message);
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, AutoloaderLib.Resources.Strings.Copying);

                                //Get Lock
                                string readLock = String.Empty;
                                // pkFullTransferSize stays null, so no total-size value is sent
                                // for validation here. The expected file count is the brand's
                                // number of unzipped files.
                                string writeLock = String.Empty;
                                bool canUseCache = false;
                                List<string> cacheValidationErrors = new List<string>();
                                long? pkFullTransferSize = null;
                                int pkFileCount = cachedPK.BrandVersionInfo.PkUnzippedFiles.Count;

                                // Here a write lock means the cache still has to be filled, so it
                                // cannot be copied from and canUseCache stays false. A read lock
                                // means the cache content can be copied. m_sCacheLock keeps
                                // whichever lock was granted so it can be released after the copy.
                                // If GetCacheLock fails or returns no lock, canUseCache remains
                                // false.
                                if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref readLock, ref writeLock, source, "*", pkFileCount, "", pkFullTransferSize, ref cacheValidationErrors, true))
                                {
                                    if (writeLock != null && writeLock.Length > 0)
                                    {
                                        canUseCache = false;
                                        m_sCacheLock = writeLock;
                                    }
                                    else if (readLock != null && readLock.Length > 0)
                                    {
                                        canUseCache = true;
                                        m_sCacheLock = readLock;
                                    }
                                }

                                //Log any cache validation errors we got.
                                if (cacheValidationErrors.Count > 0)
                                {
                                    // The errors collected by GetCacheLock are passed to
                                    // LogCacheValidationErrors together with
                                    // m_alCacheValidationErrors.
                                    oAutoloaderLib.LogCacheValidationErrors(cacheValidationErrors, null, null, m_alCacheValidationErrors);
                                }

                                //Preform the actual cache
                                if (cachedPK.BrandVersionInfo.BrandName == String.Empty)
                                {
                                    List<string> oSkipDirs = new List<string>();

                                    //Logic from 3039 is that the main PK skip directories should be all branded PK directories.
                                    //Reasons being is we'll use the other cache logic to download branded PKs.
                                    foreach (BrandVersion b in BrandVersions)
                                    {
                                        if (b.BrandName != String.Empty)
                                        {
                                            oSkipDirs.Add(b.BrandName);
                                        }
                                    }
                                    // The copy runs only under a read lock. Without one, bRet
                                    // keeps its earlier value.
                                    if (canUseCache)
                                    {
                                        bRet = oAutoloaderLib.CopyFilesFromCache(source, destination, oSkipDirs);
                                    }
                                }
                                else
                                {
                                    if (canUseCache)
                                    {
                                        bRet = oAutoloaderLib.CopyFilesFromCache(source, destination, null);
                                    }
                                }

                                //Did we have to go out to the server? If so, add this to our master file list.
                                if (!canUseCache || !bRet)
                                {
                                    // Any brand that could not be copied goes onto the missing
                                    // list for this version, so the delta step below fetches it
                                    // from the server.
                                    if (cachedPK.PKLocation == PKCacheLocationType.FullPKCache)
                                    {
                                        bResult = true;
                                        missingBrandVersion.Add(cachedPK.BrandVersionInfo);
                                        missingBrandVersion.PKVersion = PKVersion;
                                        if (cachedPK.PKLocation == PKCacheLocationType.PatchCache)
                                        {
                                            needCachedPatches = true;
                                        }
                                    }
                                }

                                //Progress bar
                                foreach (FileStruct f in cachedPK.BrandVersionInfo.PkUnzippedFiles)
                                {
                                    // The loop moves the total progress bar once per unzipped file
                                    // and stops the timer with size 0. Copied files therefore
                                    // count toward progress without adding transferred size.
                                    m_oDownloadInfo.StartTimer();
                                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
                                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());
                                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                                    m_oDownloadInfo.StopTimer(0);
                                }


                                //Remove lock
                                oAutoloaderLib.RemoveLock(m_sCacheLock);
                                


                                // The recorded size is the total FileSize of the caller's
                                // PKFileList in KB, rounded by formatting to "#0.00" and parsing
                                // it back. For example, 1,536,000 bytes becomes 1500.00.
                                double sizeToDownloadFromCacheInKB = PKFileList.Sum(x => x.FileSize) / 1024.0;
                                DateTime endTime = DateTime.Now;

                                // One performance record is added per cached brand copy, marked as
                                // not being a binary patch, and it reuses the same KB figure for
                                // download size and cache total.
                                AutoloaderDownloadPerformanceData oDownloadPerformance = new AutoloaderDownloadPerformanceData()
                                {
                                    StartTime = startTime,
                                    EndTime = endTime,
                                    AutoloaderDownloadSize = Convert.ToDouble(sizeToDownloadFromCacheInKB.ToString("#0.00")),
                                    AutoloaderDownloadAvgTransferRate = Convert.ToDouble(m_oDownloadInfo.CurrentAvgTransferRate.ToString("#0.00")),
                                    RunningFromService = this.RunningFromService,
                                    TotalsFilesKBFromCache = Convert.ToDouble(sizeToDownloadFromCacheInKB.ToString("#0.00")),
                                    CacheType = oAutoloaderLib.GetCacheType(),
                                    RunFromBaseCamp = Autoloader.m_bRunFromBaseCamp,
                                    RunWithUI = !IsSilentMode,
                                    TotalChunks = PKFileList.Count,
                                    BrandID = cachedPK.BrandVersionInfo.BrandID,
                                    IsBinaryPatch = false
                                };
                                m_oAutoloaderPerformanceDataContainer.Add(oDownloadPerformance);
                            }
                            else
                            {
                                // Entries that are not in the full cache always become part of the
                                // server delta. A PatchCache location also sets needCachedPatches
                                // for the GetPKFiles call.
                                missingBrandVersion.Add(cachedPK.BrandVersionInfo);
                                missingBrandVersion.PKVersion = PKVersion;
                                if (cachedPK.PKLocation == PKCacheLocationType.PatchCache)
                                {
                                    needCachedPatches = true;
                                }
                            }
                        }
                        
                    } //end foreach (CachePKVersion cachedPK in oAutoloaderLib.CachePKVersionsNeeded)

                    //Do the delta out to the server.
                    if (missingBrandVersion.Count > 0)
                    {
                        // ProcessBrandManifests fills fileList with the files the missing brands
                        // need for this version. That list is saved as PKManifest.xml and then
                        // downloaded by GetPKFiles. A failed download returns false at once and
                        // leaves any later PK versions unprocessed.
                        oAutoloaderLib.ProcessBrandManifests(ConfiguratorID, ConfiguratorVersion, PKVersion, fileList, missingBrandVersion, null, ConfiguratorPath);
                        SaveSecondaryManifest("PKManifest.xml", fileList);

                        //If we got to this point... it didn't work. Actually hit the server and needed to get new files.
                        bResult = GetPKFiles(ThreadHelper, newWay, fileList, missingBrandVersion, null, updateRecord, PKVersion, needCachedPatches);
                        if (!bResult)
                        {
                            return false;
                        }
                    }

                    //If the step above worked, we still need to do hooking logic
                    if (bResult)
                    {
                        //The below logic is all used to perform a full PK install locally. Should only get in these set of blocks if we get all PK files from a cache.
                        String configuratorPath = string.Empty;
                        // Registration runs for every version that reaches this point. It gathers
                        // version metadata from the server and writes it into the local database.
                        int maxCollectionNumber = 0;
                        int minCollectionNumber = 0;
                        int minPK = 0;
                        int maxPK = 0;
                        Guid ReportVersion = Guid.Empty;
                        PKDLLInfoList infoList = new PKDLLInfoList();
                        PKDependencyList pkDependencyList = new PKDependencyList();
                        string ConfiguratorDLLs = "";
                        BrandVersionList brandVersions = new BrandVersionList();
						Guid configuratorID = ConfiguratorID;
						int configuratorVersion = ConfiguratorVersion;
						int pkVersion = PKVersion;
						DateTime pubDate = DateTime.MinValue;
						// This refreshes the brand list for the current version using the user ID.
						// It is this refreshed list, not the caller's BrandVersions, that is later
						// written by UpdateLocalBrandVersions.
						if (!oAutoloaderLib.GetBrandVersions(ref brandVersions, configuratorID, pkVersion, this.UserID)) //This step gets PK set and validates if user has a valid seat for any brands it can see.
						{
							oAutoloaderLib.PostMessageToLogFile("Failed to get brand version information from the server for PK version " + pkVersion.ToString(), "Autoloader.GetPKFilesNew", true);
							return false;
						}

						// GetPKVersionInformation and GetConfiguratorVersionID take the same
						// variables by ref. The second call therefore starts from whatever the
						// first call filled in.
						if (!GetPKVersionInformation(configuratorID, configuratorVersion, pkVersion, ref ReportVersion, ref configuratorPath, ref maxCollectionNumber, ref minCollectionNumber, ref minPK, ref maxPK, ref pubDate))
						{
							m_sAutoloaderErrorMessage = "Unable to retrieve PK information from the server for PK version " + pkVersion.ToString();
							oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.GetPKData", true);
							return false;
						}

						// This call also fills infoList, ConfiguratorDLLs and pkDependencyList,
						// and the two local updates below consume them.
						if (!oAutoloaderLib.GetConfiguratorVersionID(ref ReportVersion, ref configuratorPath, configuratorID, configuratorVersion, pkVersion, ref maxCollectionNumber, ref minCollectionNumber, ref minPK, ref infoList, ref ConfiguratorDLLs, ref maxPK, ref pkDependencyList, ref pubDate))
						{
							oAutoloaderLib.PostMessageToLogFile("Failed to get configurator version information from the server for PK version " + pkVersion.ToString(), "Autoloader.GetPKFilesNew", true);
							return false;
						}

						// Both table updates must succeed before database processing, and because
						// of && the dependency update is skipped if the DLL list update fails.
						// When either fails, the else branch only logs, so the method does not
						// return and still deletes the temp directory.
						if (oAutoloaderLib.UpdateConfiguratorPKDLLList(ConfiguratorDLLs, pkVersion) &&
							oAutoloaderLib.UpdatePKDependencies(pkDependencyList, pkVersion))
						{
							if (BaseBrand != null)
							{
								// Database processing uses BaseBrand from the caller's
								// BrandVersions, with its source and brand PK versions, together
								// with the publication date read from the server.
								if (!oAutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing(pkVersion, ConfiguratorPath, BaseBrand.BrandName, BaseBrand.BrandID, BaseBrand.SourcePKVersion, BaseBrand.BrandPKVersion, pubDate))
								{
									oAutoloaderLib.PostMessageToLogFile("Unable to apply DB patches.", "Autoloader.GetPKFilesNew", true);
									return false;
								}

								if (oAutoloaderLib.UpdateLocalBrandVersions(brandVersions))
								{
									// The new PK version row is written only after the local
									// BrandVersions table update succeeds.
									oAutoloaderLib.UpdateLocalDatabaseNewPKVersion(ReportVersion, ConfiguratorVersion, configuratorPath, pkVersion, maxCollectionNumber, minCollectionNumber, minPK, maxPK, pubDate);
									oAutoloaderLib.PostMessageToLogFile("Successfully downloaded PK files using patch and cache only method.", "Autoloader.GetPKFilesNew", false);
								}
								else
								{
									oAutoloaderLib.PostMessageToLogFile("Unable to update local BrandVersions table.", "Autoloader.GetPKFilesNew", true);
									return false;
								}
							}
							else
							{
								oAutoloaderLib.PostMessageToLogFile("Unable to copy Main PK database.", "Autoloader.GetPKFilesNew", true);
								return false;
							}
						}
						else
						{
							oAutoloaderLib.PostMessageToLogFile("Unable to update local pk dll tables.", "Autoloader.GetPKFilesNew", true);
						}

						// The temp directory is deleted recursively after each registered version,
						// including the case where the DLL table update failed.
						DirectoryInfo tempDirectory = new DirectoryInfo(TempDirectory);
						if (tempDirectory.Exists)
						{
							tempDirectory.Delete(true);
						}
						tempDirectory = null;
						oAutoloaderLib.PostMessageToLogFile("PK version " + pkVersion.ToString() + " files have been installed successfully.", "Autoloader.GetPKFilesNew", false);
                    }


                }
            }
            else
            {
                //We will install the PK like usual when we don't use the cache.
                bResult = GetPKFiles(ThreadHelper, newWay, PKFileList, BrandVersions, MissingBrands, updateRecord, PKVersion, true);
            }

            // On the cache path, this is the bResult of the last processed version. Otherwise it
            // is the result of the single GetPKFiles call.
            return bResult;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="ThreadHelper"></param>
        /// <param name="BrandVersions"></param>
        /// <param name="MissingBrands"></param>
        /// <param name="PKVersionToCheck"></param>
        /// <returns></returns>
        private List<int> ApplyPKBinaryPatchFiles(AutoloaderStatusThreadHelper ThreadHelper, BrandVersionList BrandVersions, BrandVersionList MissingBrands, int PKVersionToCheck)
        {
            // bResult holds the outcome of the current brand's patch call and is overwritten for
            // each brand.
            bool bResult = false;

            // This collects the BrandIDs whose patch applied successfully. It is empty when no
            // brand qualifies or every patch fails.
            List<int> brandsPatched = new List<int>();

			// The library filters the caller's brands into the accessible set. It is told whether
			// a missing-brands list was given and receives that list's brand IDs.
			var accessibleBrands = oAutoloaderLib.GetAccessibleBrandVersions(BrandVersions, MissingBrands != null, BrandVersionList.GetBrandIDs(MissingBrands));
			string strPatchDirectory = string.Empty;
			foreach (BrandVersion brandVersion in accessibleBrands)
            {
                String brandName = brandVersion.BrandName;
                if (brandName == String.Empty)
                    brandName = "Main PK";

                String message = "Applying patch files for " + brandName;
                // This log line is written for every accessible brand, including those the version
                // and patch-file check below then skips.
                oAutoloaderLib.PostMessageToLogFile(message, "Autoloader.ApplyPKBinaryPatchFiles", false);

                // The patch directory is computed once, from the list-level
                // BrandVersions.PKVersion rather than each brand's version, and is deleted after
                // the loop. If there are no accessible brands it stays empty, and Directory.Exists
                // on an empty string returns false, so nothing is deleted.
                if (strPatchDirectory == string.Empty)
                {
                    strPatchDirectory = RootDirectory + "\\" + ConfiguratorPath + "\\pk" + BrandVersions.PKVersion.ToString() + ".patch";
                }

                // A brand is patched only when its BrandPKVersion equals PKVersionToCheck and it
                // carries at least one patch file.
                if (brandVersion.BrandPKVersion == PKVersionToCheck && brandVersion.PkPatchFiles != null && brandVersion.PkPatchFiles.Count > 0)
                {
                    // For list version 12 and brand "X", sPatchPath becomes \pk12\X and
                    // sPatchFileName becomes \pk12.patch\X. The main PK keeps \pk12 and
                    // \pk12.patch.
                    string sPatchPath = "\\pk" + BrandVersions.PKVersion.ToString();
                    string sPatchFileName = "\\pk" + BrandVersions.PKVersion.ToString() + ".patch";
                    string sStatusMessage = string.Empty;
                    if (brandVersion.BrandID > 0)
                    {
                        sPatchFileName += "\\" + brandVersion.BrandName;
                        sPatchPath += "\\" + brandVersion.BrandName;

                        sStatusMessage = String.Format(AutoloaderLib.Resources.Strings.PatchingThePKFilesBranded, brandVersion.BrandName);
                    }
                    else
                    {
                        sStatusMessage = AutoloaderLib.Resources.Strings.PatchingThePKFiles;
                    }

                    //Begin setup UI
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, "--");
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, "--");
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, sStatusMessage);
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, AutoloaderLib.Resources.Strings.Patching);


                    //Fire off brand patching
                    AutoloaderBinaryPatchPerformanceData apd = new AutoloaderBinaryPatchPerformanceData();
                    apd.BrandID = brandVersion.BrandID;
                    apd.StartTime = DateTime.Now;
                    apd.RunWithUI = !IsSilentMode;
                    apd.RunFromBaseCamp = Autoloader.m_bRunFromBaseCamp;
                    apd.RunningFromService = this.RunningFromService;
                    apd.BinaryPatchDBResult = AutoloaderBaseCampBinaryPatchResult.NotIncluded;
                    string sPatchLogMessage = string.Empty;

                    // The patch format is detected from the brand's patch path before applying,
                    // and the flag is passed on so the library can read the matching format.
                    bool new_fmt = BinaryPatch.IsUsingNewPatchFormat(RootDirectory + "\\" + ConfiguratorPath + sPatchFileName);
                    bResult = oAutoloaderLib.ApplyPKBinaryPatchFiles(RootDirectory + "\\" + ConfiguratorPath + sPatchFileName, brandVersion.PKVersion, brandVersion.BinaryDiffVersion, brandVersion.BrandID, accessibleBrands, apd, new_fmt, ref sPatchLogMessage);
                    apd.EndTime = DateTime.Now;
                    apd.Successful = bResult;

                    if (bResult)
                    {
                        // The database size is taken from paradigmplus.db3 if present, otherwise
                        // from paradigmplus.mdb. DBSizeKB stays unset when neither exists.
                        string sDatabasePath = RootDirectory + "\\" + ConfiguratorPath + sPatchPath;
                        FileInfo paradigmDB = new FileInfo(Path.Combine(sDatabasePath, "paradigmplus.db3"));
                        if (!paradigmDB.Exists)
                        {
                            paradigmDB = new FileInfo(Path.Combine(sDatabasePath, "paradigmplus.mdb"));
                        }

                        if (paradigmDB.Exists)
                            apd.DBSizeKB = paradigmDB.Length / 1024.0;

                        // DLL sizes are measured only in silent mode.
                        if (IsSilentMode)
                        {
                            List<string> brandedDirectoriesForSearch = new List<string>();
                            // For the main PK, each subdirectory is searched except those whose
                            // name matches an accessible branded brand, compared
                            // case-insensitively. Files directly in sDatabasePath are not counted.
                            // A branded brand searches its whole directory.
                            if (brandVersion.BrandID == 0)
                            {
                                DirectoryInfo[] directories = new DirectoryInfo(sDatabasePath).GetDirectories();
                                foreach (DirectoryInfo dInfo in directories)
                                {
                                    bool skipDir = false;
                                    foreach (BrandVersion b in accessibleBrands)
                                    {
                                        if (b.BrandID != 0 && dInfo.Name.Equals(b.BrandName, StringComparison.OrdinalIgnoreCase))
                                        {
                                            skipDir = true;
                                            break;
                                        }
                                    }
                                    if (!skipDir)
                                    {
                                        brandedDirectoriesForSearch.Add(dInfo.FullName);
                                    }
                                }
                            }
                            else
                            {
                                brandedDirectoriesForSearch.Add(sDatabasePath);
                            }

                            long totalDLLSizeInBytes = 0;
                            foreach (string sPath in brandedDirectoriesForSearch)
                            {
                                DirectoryInfo dirInfo = new DirectoryInfo(sPath);
                                // This gets all DLL files under each chosen directory,
                                // recursively, and adds their byte lengths. For example, 2,048,000
                                // bytes gives DLLTotalSizeKB 2000.
                                FileInfo[] dllFiles = dirInfo.GetFiles("*.dll", SearchOption.AllDirectories);

                                foreach (FileInfo fileInfo in dllFiles)
                                {
                                    totalDLLSizeInBytes += fileInfo.Length;
                                }
                            }
                            apd.DLLTotalSizeKB = totalDLLSizeInBytes / 1024.0;
                        }
                    }


                    // The record is stored whether the patch succeeded or failed, with Successful
                    // telling them apart.
                    m_oAutoloaderPerformanceDataContainer.BinaryPatchPerformanceData.Add(apd);

                    if (bResult)
                    {
                        oAutoloaderLib.PostMessageToLogFile("Apply patch succeeded for " + brandName, "Autoloader.ApplyPKBinaryPatchFiles", false);
                        brandsPatched.Add(brandVersion.BrandID);
                    }
                    else
                    {
                        // A failure writes two log lines, and the second carries the message the
                        // library returned through sPatchLogMessage.
                        oAutoloaderLib.PostMessageToLogFile("Apply patch failed for " + brandName, "Autoloader.ApplyPKBinaryPatchFiles", true);
                        oAutoloaderLib.PostMessageToLogFile("Error: " + sPatchLogMessage, "Autoloader.ApplyPKPatchFiles", true);
                    }
                }
            }

            // Progress is updated once after all brands, not per brand.
            m_oDownloadInfo.UpdatePercentCompleted();
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());

            // The whole .patch directory is removed recursively whatever the per-brand results
            // were.
            if (Directory.Exists(strPatchDirectory))
            {
                Directory.Delete(strPatchDirectory, true);
            }

            return brandsPatched;
        } //end ApplyPKBinaryPatchFiles()

        /// <summary>
        /// 
        /// </summary>
        /// <param name="fileList"></param>
        /// <param name="cacheValidationErrors"></param>
        /// <param name="downloadSource"></param>
        /// <returns></returns>
        private bool GetChunkedNZippedFiles(AutoloaderStatusThreadHelper ThreadHelper, 
                                            FileStructList fileList, 
                                            ref List<string> cacheValidationErrors, 
                                            ref DownloadSources downloadSource)
        {
            // canWriteToCache and canUse record which cache lock was granted.
            // validGlobalCacheResponse records whether the global cache holds this version.
            // isFirstTry is passed by ref to every download and then to AddToTotalFilesKB.
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, AutoloaderLib.Resources.Strings.Downloading);
            bool bResult = false;
            bool canWriteToCache = false;
            bool canUse = false;
            bool validGlobalCacheResponse = false;
            bool isFirstTry = false;
            string sLocalFilePath, readLock, writeLock, downloadPath;
            long? pkFullTransferSize;
            bool getLocalFileSuccess;
            int pkFileCount;
            string downloadServerIP;
            bool retFunction;
            try
            {
                // The cache lock name and folder come from the first file's path. For example,
                // "\pk12\a\b.cab" gives sLocalFilePath "\b" and downloadPath AppPath + "\pk12\a".
                // On an empty list, Substring(-1) throws, so the catch block logs the error and
                // the method returns false.
                string relativeFilePath = fileList.Count > 0 ? fileList[0].FileName : string.Empty;
                sLocalFilePath = relativeFilePath.Substring(relativeFilePath.LastIndexOf("\\"));
                sLocalFilePath = sLocalFilePath.Substring(0, sLocalFilePath.LastIndexOf("."));
                downloadPath = relativeFilePath.Remove(relativeFilePath.IndexOf(sLocalFilePath));
                downloadPath = fileList.AppPath + downloadPath;

                // This block runs only with the data cache enabled. A write lock makes this run
                // fill the cache, and a read lock lets downloads come from it. m_sCacheLock keeps
                // the lock for release in finally.
                if (oAutoloaderLib.DataCacheEnabled)
                {
                    //Account for a server bug. Sometimes the server misses a few files. Sadily we can't use the TotalFileSize/FileCount,
                    //We must use the Transfer Size, which will allow us to use the manifest->sql to filter out files that are outdated.
                    readLock = writeLock = string.Empty;
                    pkFullTransferSize = null;
                    pkFileCount = fileList.Count;

                    // A total transfer size is sent for validation only when the library asks for
                    // it, and it is the sum of FileSize over all listed files.
                    if (oAutoloaderLib.DoValidateCacheTotalFileSize())
                    {
                        pkFullTransferSize = fileList.Sum(x => x.FileSize);
                    }

                    // The lock is requested for the download folder and the file name without its
                    // leading backslash, with the file count and list version as strings.
                    if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref readLock, ref writeLock, downloadPath, sLocalFilePath.TrimStart(new[] { '\\' }), pkFileCount, fileList.Version.ToString(), pkFullTransferSize, ref cacheValidationErrors, false))
                    {
                        if (writeLock != null && writeLock.Length > 0)
                        {
                            canWriteToCache = true;
                            m_sCacheLock = writeLock;
                        }
                        else if (readLock != null && readLock.Length > 0)
                        {
                            canUse = true;
                            m_sCacheLock = readLock;
                        }
                    }
                }

                // The global cache is checked only when its server info is valid and the user is
                // not internal. The dedicated status text is shown only when the local data cache
                // is off.
                if (oAutoloaderLib.GlobalDataCacheServerInfo.IsValid(false) && !oAutoloaderLib.IsInternalUser)
                {
                    validGlobalCacheResponse = oAutoloaderLib.IsGlobalDataCacheValid(downloadPath + "\\" + fileList.Version.ToString(), fileList.Count, fileList.Version.ToString());
                    if (validGlobalCacheResponse && !oAutoloaderLib.DataCacheEnabled)
                    {
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, AutoloaderLib.Resources.Strings.DownloadingFromGlobalCache);
                    }
                }

                // bResult starts true and is ANDed with each file's outcome. Every file is fetched
                // through the same update server.
                getLocalFileSuccess = false;
                bResult = true;
                int fileCounter = 0;
                downloadServerIP = this.UpdateServer;

                foreach (FileStruct fileStruct in fileList)
                {
                    // A cancel returns false at once. The finally block still releases the cache
                    // lock and re-enables the cancel button.
                    if (ThreadHelper.oThreadedUI.Canceled)
                    {
                        retFunction = false;
                        return retFunction;
                    }

                    fileCounter++;
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetupSetupProgressBar, new object[] { 0, 1, 1 });
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, fileStruct.FileName);

                    // Temp folders are created and marked hidden only when not running as a
                    // service, because only then are downloaded files written to TempDirectory.
                    if (!RunningFromService)
                    {
                        DirectoryInfo temp = new DirectoryInfo(TempDirectory);
                        if (!temp.Exists)
                        {
                            temp.Create();
                            temp.Attributes = FileAttributes.Hidden;
                        }
                        temp = null;

                        FileInfo fi = new FileInfo(TempDirectory + fileStruct.FileName);
                        DirectoryInfo dir = new DirectoryInfo(fi.DirectoryName);
                        if (!dir.Exists)
                        {
                            dir.Create();
                            dir.Attributes = FileAttributes.Hidden;
                        }
                        dir = null;
                    }

                    byte[] tempBuf = null;

                    m_oDownloadInfo.StartTimer();
                    
                    // The network check flag is true only for files 50, 100, 150 and so on.
                    bool useNetIO = (fileCounter % 50 == 0);  // Every 50 files we will call this to check our network status. 

                    AutoloaderReturnCode resultCode = AutoloaderReturnCode.Success;
                    // tempBuf receives the file bytes. downloadSource, resultCode and isFirstTry
                    // are filled by the call. When the global cache is valid, its path is
                    // downloadPath\version plus the file name, for example "...\pk12\a\7\b.cab".
                    getLocalFileSuccess = oAutoloaderLib.GetChunkedNZipped(ref tempBuf,
                                                                fileList.AppPath + fileStruct.FileName,
                                                                fileStruct.FileSize,
                                                                downloadServerIP, useNetIO,
                                                                canUse, ref isFirstTry, out downloadSource, ref resultCode, validGlobalCacheResponse,
                                                                validGlobalCacheResponse ? downloadPath + "\\" + fileList.Version.ToString() + fileStruct.FileName.Substring(fileStruct.FileName.LastIndexOf("\\")) : null);

                    // ServerUpdating stops the whole download. In silent mode the Autoloader is
                    // cancelled directly; with a UI a message box is shown first and the cancel
                    // runs through the UI thread.
                    if (resultCode == AutoloaderReturnCode.ServerUpdating)
                    {
                        m_sAutoloaderErrorMessage = AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage;
                        oAutoloaderLib.PostMessageToLogFile(AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, "Autoloader.GetFileChunkedNZipped", false);
                        if (IsSilentMode)
                        {
                            m_oALThreadHelper.oThreadedUI.CancelAutoloader(AutoloaderBaseCampCancelType.AutoCancel);
                        }
                        else
                        {
                            MessageBox.Show(AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.None);
                            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDCancelAutoloader, new object[] { AutoloaderBaseCampCancelType.AutoCancel });
                        }

                        retFunction = false;
                        return retFunction;
                    }

                    // A single failed file turns bResult false. The else branch then breaks, so
                    // later files are not attempted.
                    bResult &= getLocalFileSuccess;

                    if (getLocalFileSuccess)
                    {
                        // sizeInMB is the byte length divided by 1024, and it feeds both the timer
                        // and the total files KB counter.
                        double sizeInMB = tempBuf.Length / 1024.0;
                        m_oDownloadInfo.StopTimer(sizeInMB);
                        m_oDownloadInfo.AddToTotalFilesKB(isFirstTry, sizeInMB);

                        // Only the holder of the write lock stores the downloaded bytes in the
                        // cache.
                        if (canWriteToCache)
                        {
                            oAutoloaderLib.WriteFileToCache(fileList.AppPath + fileStruct.FileName, tempBuf);
                        }

                        if (!RunningFromService)
                        {
                            File.WriteAllBytes(TempDirectory + fileStruct.FileName, tempBuf);
                        }

                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, m_oDownloadInfo.PercentCompleted.ToString());
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, m_oDownloadInfo.EstTimeLeft);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetTransferRate, m_oDownloadInfo.CurrentAvgTransferRate.ToString("f2"));

                        // Each downloaded file is recorded in the list's manifest when a manifest
                        // file name is set.
                        if (fileList.ManifestFileName != null && fileList.ManifestFileName.Length > 0)
                        {
                            oAutoloaderLib.UpdateFilesManifest(fileStruct.FileName, fileList.ManifestFileName);
                        }
                    }
                    else
                    {
                        m_oDownloadInfo.StopTimer(0);
                        string message = "Failed to update file " + fileStruct.FileName + ".[Download Source: " + downloadSource.ToString() + "]";
                        // ?? keeps the first error message already recorded, so later failures do
                        // not replace it.
                        m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? message;
                        oAutoloaderLib.PostMessageToLogFile(message, "AutoloaderManager.GetChunkedNZippedFiles", true);
                        break;
                    }
                }

                // The cache version file is written only after every file succeeded, under a write
                // lock, and for a positive list version.
                if (bResult && canWriteToCache && fileList.Version > 0)
                    oAutoloaderLib.UpdateVersionFile(downloadPath, fileList.Version.ToString());


                return bResult;
            }

            catch (Exception ex)
            {
                bResult = false;
                String message = "Exception Occurred: " + ex.Message;
                m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? message;
                oAutoloaderLib.PostMessageToLogFile(message, "AutoloaderManager.GetChunkedNZippedFiles", true);
            }
            finally
            {
                // The lock is released and m_sCacheLock cleared so a later call does not release
                // it again. The cancel button is re-enabled after validation had disabled it.
                if (m_sCacheLock != null && m_sCacheLock.Length > 0)
                {
                    oAutoloaderLib.RemoveLock(m_sCacheLock);
                    m_sCacheLock = String.Empty;
                    
                    //Before we unlink we must end the process by allowing a cancel to exit the process. During IsFileUpdated in validation, we would set the button to be disabled.
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
                }

                //Before we unlink we must end the process by allowing a cancel to exit the process. During IsFileUpdated in validation, we would set the button to be disabled.
                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
            }

            // This is reached only after the catch block, which has set bResult to false.
            return bResult;
        }

        /// <summary>
        /// Utility method to update the manifest.xml
        /// </summary>
        /// <param name="nodeType">The node in the xml doc that corresponds to what area of release the Autoloader is in.</param>
        private void UpdateManifestNode(NodeTypes nodeType)
        {
            try
            {
                bool Found = false;
                // The manifest is read from and saved back to AutoloaderManifest.xml in
                // RootDirectory.
                String manifestFile = Path.Combine(RootDirectory, "AutoloaderManifest.xml");
                XmlDocument xDoc = new XmlDocument();
                // With no resolver, the document loads without fetching external entities or DTDs.
                xDoc.XmlResolver = null;
                xDoc.Load(manifestFile);
                XmlNodeList xNodeList = null;

                //DocumentElement is essentially the root node in the xml doc.
                if (xDoc.DocumentElement != null)
                    xNodeList = xDoc.DocumentElement.SelectNodes(GetNodeName(nodeType));

                // Nothing is saved when the root is missing or no nodes match.
                if (xNodeList != null)
                {
                    foreach (XmlNode xNode in xNodeList)
                    {
                        // Every attribute of every matching node whose value is exactly "open" is
                        // set to "closed". The match is case-sensitive, and more than one
                        // attribute can change.
                        foreach (XmlAttribute att in xNode.Attributes)
                        {
                            //UI Status 'Open' is the most current segment of the application being updated
                            if (att.Value == "open")
                            {
                                Found = true;
                                att.Value = "closed";
                            }
                        }
                    }

                    // When no "open" attribute exists, the failure is logged and the file is left
                    // unchanged on disk.
                    if (!Found)
                    {
                        oAutoloaderLib.PostMessageToLogFile("Failed to update status for " + nodeType.ToString(), "Autoloader.UpdateManifestNode", true);
                        return;
                    }

                    xDoc.Save(manifestFile);
                }
            }
            catch (Exception ex)
            {
                // Load, select and save errors are logged here and not rethrown, so the caller
                // continues.
                oAutoloaderLib.PostMessageToLogFile("Error occurred trying to update the manifest node: " + ex.Message, "Autoloader.UpdateManifestNode", true);
            }
        }

        /// <summary>
        /// Utility method to get the node name in the manifest, given its type.
        /// </summary>
        /// <param name="nodeType">The node's type.</param>
        /// <returns>Returns the name of the node.</returns>
        private String GetNodeName(NodeTypes nodeType)
        {

            // An enum value with no case returns the empty string.
            string sRet = string.Empty;

            switch (nodeType)
            {
                default:
                    break;
                case NodeTypes.PK:
                    sRet = "ProductKnowledge";
                    break;
                case NodeTypes.Configurator:
                    sRet = "Configurator";
                    break;
                case NodeTypes.CenterpointDB:
                    sRet = "CenterpointDB";
                    break;
                case NodeTypes.ReportingDB:
                    sRet = "ReportingDB";
                    break;
                case NodeTypes.ConvertCenterpointDB:
                    sRet = "ConvertCenterpointDB";
                    break;
                case NodeTypes.ChangeCenterpointDBPassword:
                    sRet = "ChangeCenterpointDBPassword";
                    break;
                // Most names equal the enum member name. Databases maps to "DBIntegration" and
                // SqlToAccessDatabases maps to "SqlToAccess".
                case NodeTypes.Databases:
                    sRet = "DBIntegration";
                    break;
                case NodeTypes.SqlToAccessDatabases:
                    sRet = "SqlToAccess";
                    break;
                case NodeTypes.BrandedDatabases:
                    sRet = "BrandedDatabases";
                    break;
                case NodeTypes.AutoloaderUpdates:
                    sRet = "AutoloaderUpdates";
                    break;
            }
            return sRet;
        }

        #endregion Helper Methods
    } //end class Autoloader
} //end namespace ZALDETIA.Autoloader
