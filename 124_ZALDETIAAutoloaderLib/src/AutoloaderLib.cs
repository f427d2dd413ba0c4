/*
 * Fetches manifests, file sizes and file chunks from an update server, or from a local cache,
 * through a lazily created data access module. Most public methods follow the same pattern: create
 * the module if needed, check the session, call the module with UpdateServer and SessionID, log
 * any failure and return a bool. GetZippedPKManifest runs several passes (unzipped, patch, zip and
 * manual manifests). Each pass checks the cache first, falls back to the server under set
 * conditions, and writes server copies back to the cache. Chunk downloads check what they receive
 * and retry once with caching turned off. Reporting database versions are read from SQLite or
 * Access files.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using ADODB;
using ADOX;
using System.Data.OleDb;
using System.Data.SQLite;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// Returns true only when the module returns Success. A ServerUpdating code is logged as a
        /// failure and gives false, and it also sets isAutoloaderDisabled. Because the flag is only
        /// ever set and never cleared, the caller's earlier value stays in place for every other
        /// outcome.
        /// </summary>
        public bool GetServerManifest(ref string xmlApplications, Guid userID, ref bool isAutoloaderDisabled)
        {
            bool getDataOK = false;

            // The module is created on first use, so any public entry point in this class can be
            // the first one called.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            // With an invalid session the method returns false without contacting the server, and
            // xmlApplications keeps its incoming value.
            if (!IsSessionIdValid())
            {
                return getDataOK;
            }

            AutoloaderReturnCode autoRC = m_oDataAccessModule.GetServerManifestForUser(ref xmlApplications, userID, UpdateServer, SessionID);
            if (autoRC != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("Failed to get server's manifest: " + autoRC.ToString(), "AutoloaderLib.GetServerManifest", true);
            }
            else
                getDataOK = true;

            // This check is separate from the Success test above, so a ServerUpdating result is
            // both logged as a failure and reported through the disable flag.
            if (autoRC == AutoloaderReturnCode.ServerUpdating)
            {
                isAutoloaderDisabled = true;
            }

            return getDataOK;
        }

        /// <summary>
        /// Passes the configuratorID argument given by the caller, whereas GetPKManifest and the
        /// zipped variants use the string form of the ConfiguratorID property.
        /// </summary>
        public bool GetConfiguratorManifest(ref string manifest, ref string configuratorPath, ref Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            // On any code other than Success the method returns false, and the ref outputs hold
            // whatever the module left in them.
            if (m_oDataAccessModule.GetServerConfiguratorManifest(ref manifest, ref configuratorPath, ref configuratorVersionID,
                configuratorID, configuratorVersion, pkVersion, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("Failed to get configurator manifest from server " + UpdateServer, "AutoloaderLib.GetConfiguratorManifest", true);

                return false;
            }

            return true;
        }

        /// <summary>
        /// Always asks the server. Unlike GetZippedPKManifest, it makes no cache lookup and has no
        /// brand.
        /// </summary>
        public bool GetPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            if (m_oDataAccessModule.GetServerPKManifest(ref pkManifest, configuratorVersion, 
                ConfiguratorID.ToString(), pkVersion, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("Failed to get product knowledge manifest from server " + UpdateServer, "AutoloaderLib.GetPKManifest", true);

                return false;
            }

            return true;
        }

        /// <summary>
        /// Uses an empty brand, so the manifest names carry no prefix. For example, pkVersion 12
        /// gives "manifest12.xml". The patch, unzipped and manual outputs are thrown away.
        /// </summary>
        public bool GetZippedPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion, string cachePath)
        {
            string pkPatchManifest, pkUnzippedManifest, pkManualManifest, pkManualPatchManifest;
            return GetZippedPKManifest(ref pkManifest, configuratorVersion, pkVersion, string.Empty, out pkPatchManifest, out pkUnzippedManifest, cachePath, out pkManualManifest, out pkManualPatchManifest);
        }

        /// <summary>
        /// Supplies a fresh error list, so any cache validation errors recorded during the call are
        /// lost when it returns.
        /// </summary>
        public bool GetZippedPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion, string sBrand, out string pkPatchManifest, out string pkUnzippedManifest, string cachePath, out string pkManualManifest, out string pkManualPatchManifest)
        {
            AutoloaderServerSideUpdateRecordList cacheErrors = new AutoloaderServerSideUpdateRecordList();
            return GetZippedPKManifest(ref pkManifest, configuratorVersion, pkVersion, sBrand, out pkPatchManifest, out pkUnzippedManifest, cachePath, out pkManualManifest, out pkManualPatchManifest, ref cacheErrors);
        }

        /// <summary>
        /// Fills pkManifest from the zip pass, and the optional outputs from the other passes. The
        /// return value is the zip pass result, which GetManualPKManifest can turn from false to
        /// true when the cache role is UpdateFromCacheOnly. Patch-related passes run only when
        /// UsePKPatchFiles is set. Validation messages from every pass are collected in tempErrors
        /// and copied into cacheValidationErrors at the end.
        /// </summary>
        public bool GetZippedPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion, string sBrand, out string pkPatchManifest, out string pkUnzippedManifest, string cachePath, out string pkManualManifest, out string pkManualPatchManifest, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // The out parameters are assigned before the first return, which C# requires. A caller
            // that hits the session check therefore gets empty strings rather than stale values.
            pkPatchManifest = string.Empty;
            pkUnzippedManifest = string.Empty;
            pkManualManifest = string.Empty;
            pkManualPatchManifest = string.Empty;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            // These variables are shared by all the passes and are reset before the patch pass and
            // the zip pass, so no result from one pass carries into the next.
            string manifestName = string.Empty;
            AutoloaderReturnCode returnCode = AutoloaderReturnCode.ServerError;
            AutoloaderCacheCode cacheRc = AutoloaderCacheCode.Error;
            List<string> tempErrors = new List<string>();
            bool copyToCache = false;
            bool fetchedFromCache = false;
            bool cacheDataCorrupted = false;
            bool bReturnFlag = false;

            if(UsePKPatchFiles)
            {
                // The unzipped manifest is looked up only in the UpdateFromCacheOnly role. In
                // other roles pkUnzippedManifest stays empty.
                if (CacheRole == CacheRoles.UpdateFromCacheOnly)
                {
                    manifestName = GetPKManifestName(pkVersion, sBrand, PKManifestFileType.UnzippedFiles);
                    // Throughout this method, NeedReadLock is treated as a usable cached copy and
                    // NeedWriteLock as a copy that is missing and must be fetched and written.
                    cacheRc = m_oDataAccessModule.IsCacheDataValid(cachePath, manifestName, ref tempErrors, false);

                    if (cacheRc == AutoloaderCacheCode.NeedReadLock)
                    {
                        fetchedFromCache = true;
                        returnCode = m_oDataAccessModule.GetPKManifest(out pkUnzippedManifest, cachePath + "\\" + manifestName);

                        // A non-empty message from CheckPKManifestCorruption marks the cached copy
                        // as bad, which routes the pass to the brand check and possible server
                        // fetch below.
                        string errMsg = CheckPKManifestCorruption(pkUnzippedManifest, manifestName, PKManifestFileType.UnzippedFiles);

                        if (!string.IsNullOrEmpty(errMsg))
                        {
                            oLogUtil.PostMessage(errMsg + " Attempting to retrieve from server instead.", "AutoloaderLib.GetZippedPKManifest", false);
                            cacheDataCorrupted = true;
                        }
                        else
                        {
                            fetchedFromCache = true;
                        }
                    }

                    // A missing or corrupted manifest is fetched from the server only if the brand
                    // folder in the cache validates as NeedReadLock or Success. For example,
                    // cachePath "C:\c", pkVersion 12 and brand "B" check "C:\c\pk12.unzipped\B".
                    // Any other result gives InvalidFile or FileNotFound without a server call.
                    if (cacheRc == AutoloaderCacheCode.NeedWriteLock || cacheDataCorrupted)
                    {
                        #region Check if Brand Specific files reside in cache

                        string cacheBrandLocation = cachePath + "\\pk" + pkVersion.ToString() + ".unzipped\\" + sBrand;
                        AutoloaderCacheCode cacheCode = m_oDataAccessModule.IsCacheDataValid(cacheBrandLocation, null, 0, null, null, ref tempErrors, true, false);
                        if (cacheCode == AutoloaderCacheCode.NeedReadLock || cacheCode == AutoloaderCacheCode.Success)
                        {
                            copyToCache = true;
                            returnCode = m_oDataAccessModule.GetServerUnzippedPKManifest(ref pkUnzippedManifest, configuratorVersion, ConfiguratorID.ToString(), pkVersion, UpdateServer, SessionID, sBrand);
                        }
                        else
                        {
                            fetchedFromCache = true;

                            if(cacheDataCorrupted)
                                returnCode = AutoloaderReturnCode.InvalidFile;
                            else
                                returnCode = AutoloaderReturnCode.FileNotFound;
                        }

                        #endregion
                    }

                    // On failure the output is cleared so the caller never gets partial content.
                    // On success the file is written to the cache only when it came from the
                    // server.
                    if (returnCode != AutoloaderReturnCode.Success)
                    {
                        pkUnzippedManifest = String.Empty;
                        oLogUtil.PostMessage("Unzipped pk manifest " + manifestName + " from " + (fetchedFromCache ? "the cache" : "server " + UpdateServer) + " was not found. Autoloader returned code " + returnCode.ToString(), "AutoloaderLib.GetZippedPKManifest", true);
                    }
                    else
                    {
                        if (copyToCache)
                        {
                            WriteFileToCache(cachePath + "\\" + manifestName, pkUnzippedManifest);
                        }
                    }
                }

                // Reset before the patch pass so that codes and flags from the unzipped pass
                // cannot change its outcome.
                returnCode = AutoloaderReturnCode.ServerError;
                cacheRc = AutoloaderCacheCode.Error;
                copyToCache = false;
                fetchedFromCache = false;
                cacheDataCorrupted = false;

                // With brand "B" and pkVersion 12 this gives "Bmanifest12.patch.xml".
                manifestName = GetPKManifestName(pkVersion, sBrand, PKManifestFileType.PatchFiles);
                cacheRc = m_oDataAccessModule.IsCacheDataValid(cachePath, manifestName, ref tempErrors, false);

                if (cacheRc == AutoloaderCacheCode.NeedReadLock)
                {
                    returnCode = m_oDataAccessModule.GetPKManifest(out pkPatchManifest, cachePath + "\\" + manifestName);

                    string errMsg = CheckPKManifestCorruption(pkPatchManifest, manifestName, PKManifestFileType.PatchFiles);

                    if (!string.IsNullOrEmpty(errMsg))
                    {
                        oLogUtil.PostMessage(errMsg + " Attempting to retrieve from server instead.", "AutoloaderLib.GetZippedPKManifest", false);
                        cacheDataCorrupted = true;
                    }
                    else
                    {
                        fetchedFromCache = true;
                    }
                }

                // The brand check applies to a missing file only in the UpdateFromCacheOnly role,
                // but to a corrupted file in any role. A corrupted copy may also be replaced when
                // the brand folder reports NeedWriteLock.
                if ((cacheRc == AutoloaderCacheCode.NeedWriteLock && CacheRole == CacheRoles.UpdateFromCacheOnly) || cacheDataCorrupted)
                {
                    #region Check if Brand Specific files reside in cache

                    string cacheBrandLocation = cachePath + "\\pk" + pkVersion.ToString() + ".patch\\" + sBrand;
                    AutoloaderCacheCode cacheCode = m_oDataAccessModule.IsCacheDataValid(cacheBrandLocation, null, 0, pkVersion.ToString(), null, ref tempErrors, true, false);
                    // The check folder for patch files is cachePath\pk12.patch\B for version 12
                    // and brand "B". Here the version string is also passed to the validation
                    // call.
                    if (cacheCode == AutoloaderCacheCode.NeedReadLock || cacheCode == AutoloaderCacheCode.Success || (cacheDataCorrupted && cacheCode == AutoloaderCacheCode.NeedWriteLock))
                    {
                        copyToCache = true;
                        returnCode = m_oDataAccessModule.GetServerZippedPKPatchManifest(ref pkPatchManifest, configuratorVersion, ConfiguratorID.ToString(), pkVersion, UpdateServer, SessionID, sBrand);
                    }
                    else
                    {
                        fetchedFromCache = true;

                        if(cacheDataCorrupted)
                            returnCode = AutoloaderReturnCode.InvalidFile;
                        else
                            returnCode = AutoloaderReturnCode.FileNotFound;
                    }
                    #endregion
                }
                else
                {
                    // In roles other than UpdateFromCacheOnly the server is asked whenever the
                    // cached copy was not used. The result is written back only when the cache
                    // reported NeedWriteLock, so other validation codes leave the cache untouched.
                    copyToCache = (cacheRc == AutoloaderCacheCode.NeedWriteLock);
                    if (!fetchedFromCache)
                        returnCode = m_oDataAccessModule.GetServerZippedPKPatchManifest(ref pkPatchManifest, configuratorVersion, ConfiguratorID.ToString(), pkVersion, UpdateServer, SessionID, sBrand);
                }

                // As in the unzipped pass, a failure empties pkPatchManifest and logs where the
                // lookup was attempted.
                if (returnCode != AutoloaderReturnCode.Success)
                {
                    pkPatchManifest = String.Empty;
                    oLogUtil.PostMessage("Patch pk manifest " + manifestName + " from " + (fetchedFromCache ? "the cache" : "server " + UpdateServer) + " was not found. Autoloader returned code " + returnCode.ToString(), "AutoloaderLib.GetZippedPKManifest", true);
                }
                else
                {
                    if (copyToCache)
                    {
                        WriteFileToCache(cachePath + "\\" + manifestName, pkPatchManifest);
                    }
                }

                // Reads the patch-manual manifest from the cache only. Any flag it sets is
                // overwritten just below, so it affects only pkManualPatchManifest and tempErrors.
                GetManualPKManifest(pkVersion, sBrand, cachePath, out pkManualPatchManifest, ref bReturnFlag, true, ref tempErrors);
            }

            // Reset so that the return value reflects only the zip pass and the final manual
            // lookup.
            bReturnFlag = false;
            // An exception in the zip pass is logged and gives false. The manual lookup after the
            // try block still runs and may raise the flag again.
            try
            {
                returnCode = AutoloaderReturnCode.ServerError;
                cacheRc = AutoloaderCacheCode.Error;
                copyToCache = false;
                fetchedFromCache = false;
                cacheDataCorrupted = false;

                // ZipFiles adds no suffix, so brand "B" and version 12 give "Bmanifest12.xml".
                manifestName = GetPKManifestName(pkVersion, sBrand, PKManifestFileType.ZipFiles);
                cacheRc = m_oDataAccessModule.IsCacheDataValid(cachePath, manifestName, ref tempErrors, false);

                if (cacheRc == AutoloaderCacheCode.NeedReadLock)
                {
                    returnCode = m_oDataAccessModule.GetPKManifest(out pkManifest, cachePath + "\\" + manifestName);

                    string errMsg = CheckPKManifestCorruption(pkManifest, manifestName, PKManifestFileType.ZipFiles);

                    if (!string.IsNullOrEmpty(errMsg))
                    {
                        // Corruption of the main manifest is logged with the error flag, whereas
                        // the unzipped and patch passes log it without the flag.
                        oLogUtil.PostMessage(errMsg + " Attempting to retrieve from server instead.", "AutoloaderLib.GetZippedPKManifest", true);
                        cacheDataCorrupted = true;
                    }
                    else
                    {
                        fetchedFromCache = true;
                    }

                }

                // Same routing as the patch pass. The brand check folder here has no suffix, for
                // example cachePath\pk12\B.
                if ((cacheRc == AutoloaderCacheCode.NeedWriteLock && CacheRole == CacheRoles.UpdateFromCacheOnly) || cacheDataCorrupted)
                {
                    #region Check if Brand Specific files reside in cache

                    string cacheBrandLocation = cachePath + "\\pk" + pkVersion.ToString() + "\\" + sBrand;
                    AutoloaderCacheCode cacheCode = m_oDataAccessModule.IsCacheDataValid(cacheBrandLocation, null, 0, pkVersion.ToString(), null, ref tempErrors, true, false);
                    if (cacheCode == AutoloaderCacheCode.NeedReadLock || cacheCode == AutoloaderCacheCode.Success || (cacheDataCorrupted && cacheCode == AutoloaderCacheCode.NeedWriteLock))
                    {
                        copyToCache = true;
                        returnCode = m_oDataAccessModule.GetServerZippedPKManifest(ref pkManifest, configuratorVersion, ConfiguratorID.ToString(), pkVersion, UpdateServer, SessionID, sBrand);
                    }
                    else
                    {
                        fetchedFromCache = true;

                        if (cacheDataCorrupted)
                            returnCode = AutoloaderReturnCode.InvalidFile;
                        else
                            returnCode = AutoloaderReturnCode.FileNotFound;
                    }
                    #endregion
                }
                else
                {
                    copyToCache = (cacheRc == AutoloaderCacheCode.NeedWriteLock);
                    if (!fetchedFromCache)
                        returnCode = m_oDataAccessModule.GetServerZippedPKManifest(ref pkManifest, configuratorVersion, ConfiguratorID.ToString(), pkVersion, UpdateServer, SessionID, sBrand);
                }

                // Success is logged together with its source. A server copy is written to the
                // cache only when copyToCache was set above.
                if (returnCode != AutoloaderReturnCode.Success)
                {
                    oLogUtil.PostMessage("Failed to download product knowledge manifest " + manifestName + " from " + (fetchedFromCache ? "the cache" : "server " + UpdateServer) + ". Autoloader returned code " + returnCode.ToString(), "AutoloaderLib.GetZippedPKManifest", true);
                    bReturnFlag = false;
                }
                else
                {
                    oLogUtil.PostMessage("Successfully retrieved product knowledge manifest " + manifestName + " from " + (fetchedFromCache ? "the cache" : "server " + UpdateServer), "AutoloaderLib.GetZippedPKManifest", false);
                    if (copyToCache)
                    {
                        WriteFileToCache(cachePath + "\\" + manifestName, pkManifest);
                    }
                    bReturnFlag = true;
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Exception occurred while getting the pk manifest " + manifestName + " from " + (fetchedFromCache ? "the cache" : "server " + UpdateServer) + ": " + ex.Message + Environment.NewLine + ex.StackTrace.ToString(), "AutoloaderLib.GetZippedPKManifest", true);
                bReturnFlag = false;
            }

            // Reads the regular manual manifest from the cache. In the UpdateFromCacheOnly role a
            // valid cached manual manifest turns a failed zip pass into a true result.
            GetManualPKManifest(pkVersion, sBrand, cachePath, out pkManualManifest, ref bReturnFlag, false, ref tempErrors);

            // Each message gathered during the passes, including those from the manual lookups, is
            // recorded as a CacheValidation error tagged with this pkVersion and brand. A null
            // list skips this step.
            if (cacheValidationErrors != null && tempErrors.Count > 0)
            {

                foreach (var cacheErr in tempErrors)
                {
                    var record = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                    record.PKVersion = pkVersion;
                    record.PKBrands = sBrand;

                    cacheValidationErrors.RecordUpdateError(record, cacheErr);
                }


            }
            return bReturnFlag;

        }

        /// <summary>
        /// Reads a manual manifest from the cache only and never contacts the server. For version
        /// 12 and brand "B" the folder is cachePath\pk12.manual\B, or pk12.patch.manual\B for patch
        /// files. It can only raise bReturnFlag, never lower it, and it appends validation messages
        /// to alTempErrors.
        /// </summary>
        private void GetManualPKManifest(int pkVersion, string sBrand, string cachePath, out string pkManualManifest, ref bool bReturnFlag, bool bUsePKPatchFiles, ref List<string> alTempErrors)
        {
            string manifestName = String.Empty;
            string cacheManualLocation = String.Empty;
            
            pkManualManifest = String.Empty;

            // The file type chosen here must match the one passed to CheckPKManifestCorruption
            // below, so that names and corruption checks agree.
            manifestName = GetPKManifestName(pkVersion, sBrand, (bUsePKPatchFiles ? PKManifestFileType.PatchManual : PKManifestFileType.Manual));
            cacheManualLocation = cachePath + "\\pk" + pkVersion.ToString() + (bUsePKPatchFiles ? ".patch" : String.Empty) + ".manual" + "\\" + sBrand;
            if (m_oDataAccessModule.IsCacheDataValid(cacheManualLocation, manifestName, ref alTempErrors, false) == AutoloaderCacheCode.NeedReadLock)
            {
                if (m_oDataAccessModule.GetPKManifest(out pkManualManifest, cacheManualLocation + "\\" + manifestName).Equals(AutoloaderReturnCode.Success))
                {
                    // A corrupted manual manifest is emptied and the method returns without
                    // logging success or setting the flag.
                    if (!string.IsNullOrEmpty(CheckPKManifestCorruption(pkManualManifest, manifestName, bUsePKPatchFiles ? PKManifestFileType.PatchManual : PKManifestFileType.Manual)))
                    {
                        pkManualManifest = String.Empty;
                        oLogUtil.PostMessage("Product knowledge manifest " + manifestName + " is corrupted.", "AutoloaderLib.GetZippedPKManifest", false);
                        return;
                    }

                    oLogUtil.PostMessage("Successfully retrieved product knowledge manifest " + manifestName + " from the cache.", "AutoloaderLib.GetZippedPKManifest", false);

                    // The flag is raised only for cache-only clients whose main pass failed. In
                    // other roles a successful manual read leaves the result unchanged.
                    if (CacheRole == CacheRoles.UpdateFromCacheOnly && bReturnFlag == false)
                    {
                        bReturnFlag = true;
                        return;
                    }
                }
                else
                {
                    oLogUtil.PostMessage("Failed to retrieve product knowledge manifest " + manifestName + " from the cache.", "AutoloaderLib.GetZippedPKManifest", true);
                    return;
                }
            }
            else
            {
                // A manual manifest that is absent from the cache is logged with the error flag,
                // but the return flag is not changed.
                oLogUtil.PostMessage("Product knowledge manifest " + manifestName + " not present in cache.", "AutoloaderLib.GetZippedPKManifest", true);
            }
        }
        
        /// <summary>
        /// Builds the name as brand + "manifest" + version + suffix + ".xml". For example, ("B",
        /// 12, PatchManual) gives "Bmanifest12.patch.manual.xml". ZipFiles and any other unmatched
        /// type get no suffix.
        /// </summary>
        private string GetPKManifestName(int pkVersion, string brandName, PKManifestFileType manifestFileType)
        {
            string manifestName = brandName + "manifest" + pkVersion.ToString();

            switch (manifestFileType)
            {
                case PKManifestFileType.PatchFiles:
                    manifestName += ".patch";
                    break;
                case PKManifestFileType.UnzippedFiles:
                    manifestName += ".unzipped";
                    break;
                case PKManifestFileType.Manual:
                    manifestName += ".manual";
                    break;
                case PKManifestFileType.PatchManual:
                    manifestName += ".patch.manual";
                    break;
            }

            manifestName += ".xml";

            return manifestName;
        }

        /// <summary>
        /// Reads the manifest from the given cache file path without a session check, so it works
        /// without a valid session.
        /// </summary>
        public bool GetManualImageManifest(string ManifestCacheFilePath, out string manualImageManifest)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if(!m_oDataAccessModule.GetManualImageManifest(out manualImageManifest, ManifestCacheFilePath).Equals(AutoloaderReturnCode.Success))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// fileSize is zeroed only after the session check passes, so an invalid session leaves the
        /// caller's value unchanged.
        /// </summary>
        public bool GetFileSize(ref int fileSize, string fileName)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            fileSize = 0;
            if (m_oDataAccessModule.GetFileSize(ref fileSize, fileName, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Passing an empty second name means the request carries a single file name with no
        /// separator.
        /// </summary>
        public bool GetTotalFileChunk( ref int totalChunk, string filename)
        {
            return GetTotalFileChunk(ref totalChunk, filename, "");
        }

        /// <summary>
        /// Returns the module's code instead of a bool so callers can tell an invalid session from
        /// other failures. Base64 is set to true before any early return.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool IsInternalUser, Guid FilterRecord, string Version, out bool Base64)
        {
            Base64 = true;

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return AutoloaderReturnCode.InvalidSessionID;
            }

            totalChunk = 0;

            return m_oDataAccessModule.GetTotalFileChunkForSQLToAccess(ref totalChunk , DatabaseName, TableName, IsInternalUser, 
                                                                        FilterRecord, Version, UpdateServer, SessionID, out Base64);
        }

        /// <summary>
        /// Requests the rows between StartingVersion and EndingVersion as compressed XML,
        /// decompresses them and loads them into the caller's list. A null or empty result still
        /// returns true and leaves the list untouched.
        /// </summary>
        public bool GetListOfXMLRowUpdates(ref SqlToAccessIncrementalUpdateList IncrementalUpdates, string DatabaseName, string TableName, bool IsInternalUser,
                                            Guid FilterRecord, int StartingVersion, int EndingVersion)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            string allRows_XML = null;
            int serverApiVersion;
            // When the server mapping has no "AutoloaderServices" entry, the API version falls
            // back to 1.
            if (!ZALDETIA.AutoloaderLib.Versioning.ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out serverApiVersion))
                serverApiVersion = 1;

            // The newer server call is used when versioning is disabled or the server API version
            // is 9 or higher. With versioning enabled and no mapping, the older call is used.
            var callNewMethod2 = !ZALDETIA.AutoloaderLib.Versioning.ApplicationVersioning.Enabled || serverApiVersion >= 9;

            if (m_oDataAccessModule.GetListOfXMLRowUpdates2(ref allRows_XML, DatabaseName, TableName, IsInternalUser,
                                        FilterRecord, StartingVersion, EndingVersion, UpdateServer, SessionID, callNewMethod2) != AutoloaderReturnCode.Success)
            {
                return false;
            }

            if(!string.IsNullOrEmpty(allRows_XML))
            {
                allRows_XML = DecompressData(allRows_XML);
                IncrementalUpdates.LoadSerialization(allRows_XML);
            }

            return true;
        }

        /// <summary>
        /// A non-empty second name is joined with "|". For example, "a.zip" and "b.zip" become
        /// "a.zip|b.zip".
        /// </summary>
        public bool GetTotalFileChunk(ref int totalChunk, string filename, string filename2)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            totalChunk = 0;
            string sSeparator = "|";
            string sTemp = filename;
            if (filename2 != null && filename2 != "")
            {
                sTemp = sTemp + sSeparator + filename2;
            }

            if (m_oDataAccessModule.GetTotalFileChunk(ref totalChunk, sTemp, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// IgnoredVersion is not read. The request name is built as filename\version|filename, so
        /// "data.zip" and "3" become "data.zip\3|data.zip".
        /// </summary>
        public bool GetTotalFileChunk(ref int totalChunk, string filename, long IgnoredVersion, string version)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            totalChunk = 0;

            filename = filename + "\\" + version + "|" + filename;

            if (m_oDataAccessModule.GetTotalFileChunk(ref totalChunk, filename, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Writes a chunk to the stream only when it has exactly chunkSize bytes. A null chunk, or
        /// one of any other length, is logged with its offset and returns false without writing.
        /// </summary>
        public bool GetChunked(ref System.IO.FileStream fileStream, string fileName, int offset, int chunkSize)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            byte[] fileChunk = null;

            if (!IsSessionIdValid())
            {
                return false;
            }

            fileChunk = m_oDataAccessModule.GetFileChunk(fileName, offset, chunkSize, UpdateServer, SessionID);
            if (fileChunk != null)
            {
                if (fileChunk.Length != chunkSize)
                {
                    oLogUtil.PostMessage("Failed getting chunk " + offset.ToString() + " for file " + fileName, "AutoloaderLib.GetChunked", true);

                    return false;
                }

                fileStream.Write(fileChunk, 0, chunkSize);
            }
            else
            {
                oLogUtil.PostMessage("Failed getting chunk " + offset.ToString() + " for file " + fileName, "AutoloaderLib.GetChunked", true);
                return false;
            }

            return true;
        }

        /// <summary>
        /// No global data cache is used, FileInCache starts as false, and the download source and
        /// return code are discarded.
        /// </summary>
        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, long chunkSize, string bestServer, bool Validate, bool UseDataCache)
        {
            DownloadSources DownloadSource;
            AutoloaderReturnCode Arc = AutoloaderReturnCode.Success;
            bool useGlobalDataCache = false;
            bool FileInCache = false;
            return GetChunkedNZipped(ref fileChunkNZip, fileName, chunkSize, bestServer, Validate, UseDataCache,
                ref FileInCache, out DownloadSource, ref Arc, useGlobalDataCache, null);
        }

        /// <summary>
        /// Downloads from the web server are allowed in every cache role except
        /// UpdateFromCacheOnly.
        /// </summary>
        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, long chunkSize, string bestServer, 
                                        bool Validate, bool UseDataCache, ref bool FileInCache, out DownloadSources DownloadSource, 
                                        ref AutoloaderReturnCode Arc, bool useGlobalDataCache, string sGlobalDataCacheFileName)
        {
            return GetChunkedNZipped(ref fileChunkNZip, fileName, chunkSize, bestServer,
                Validate, UseDataCache, ref FileInCache, out DownloadSource, ref Arc, useGlobalDataCache, sGlobalDataCacheFileName, CacheRole != CacheRoles.UpdateFromCacheOnly);
        }

        /// <summary>
        /// Downloads a zipped chunk, checks its length, and retries once with both data caches off
        /// if the check fails. Arc and FileInCache are reported back to the caller. The session is
        /// checked against bestServer only when Validate is true. fileChunkNZip changes only when a
        /// chunk passes the check.
        /// </summary>
        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, long chunkSize, string bestServer,
                                        bool Validate, bool UseDataCache, ref bool FileInCache, out DownloadSources DownloadSource,
                                        ref AutoloaderReturnCode Arc, bool useGlobalDataCache, string sGlobalDataCacheFileName, bool allowDownloadFromWebServer)
        {
            DownloadSource = DownloadSources.None;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (Validate && !IsSessionIdValid(bestServer))
            {
                return false;
            }
            
            int DownloadSourceTemp = 0;
            byte[] TempChunk = m_oDataAccessModule.GetFileChunkNZip(fileName, bestServer, SessionID, 
                chunkSize, UseDataCache, ref FileInCache, out DownloadSourceTemp, ref Arc, useGlobalDataCache, sGlobalDataCacheFileName, allowDownloadFromWebServer);


            bool bAbortDownloads = false;
            // These three codes stop the download at once. The return code of a non-success result
            // is logged with the error flag only when it is one of these.
            if (Arc == AutoloaderReturnCode.ServerUpdating || Arc == AutoloaderReturnCode.FileNotFound || Arc == AutoloaderReturnCode.InvalidSessionID)
            {
                bAbortDownloads = true;
            }

            if (Arc != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("File " + fileName + " returned the following return code: " + Arc.ToString(), "AutoloaderLib.GetChunkedNZipped", bAbortDownloads);
            }

            // stop here if server updating; no need to validate data...
            if (bAbortDownloads)
            {
                return false;
            }

            bool validateChunk = VerifyFileChunkData(TempChunk, chunkSize, fileName, bestServer);

            // check if caching failed; download from server instead...
            if (!validateChunk)
            {
                oLogUtil.PostMessage("Reattempting download for file " + fileName + ".", "AutoloaderLib.GetChunkedNZipped", false);
                FileInCache = false;

                // The retry turns off the local and global data caches so the chunk comes from the
                // server. After the retry only FileNotFound aborts.
                TempChunk = m_oDataAccessModule.GetFileChunkNZip(fileName, bestServer, SessionID,
                    chunkSize, false, ref FileInCache, out DownloadSourceTemp, ref Arc, false, null, allowDownloadFromWebServer);

                if (Arc == AutoloaderReturnCode.FileNotFound)
                {
                    bAbortDownloads = true;
                }

                if (Arc != AutoloaderReturnCode.Success)
                {
                    oLogUtil.PostMessage("Retrying file " + fileName + " returned the following return code: " + Arc.ToString(), "AutoloaderLib.GetChunkedNZipped", bAbortDownloads);
                }

                if (bAbortDownloads)
                {
                    return false;
                }
                validateChunk = VerifyFileChunkData(TempChunk, chunkSize, fileName, bestServer);
            }

            // Takes the source reported by the last call made, which is the retry's source when a
            // retry happened. Early returns above leave it as None.
            DownloadSource = (DownloadSources)DownloadSourceTemp;
            if (validateChunk)
            {


                fileChunkNZip = TempChunk;

                return true;
            }
            return false;
        }

        /// <summary>
        /// Passes straight to the module with no session check.
        /// </summary>
        public bool CopyFilesFromCache(string SourcePath, string DestPath, List<string> FoldersToSkip)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            return m_oDataAccessModule.CopyFilesFromCache(SourcePath, DestPath, FoldersToSkip);
        }
        /// <summary>
        /// Passes straight to the module with no session check.
        /// </summary>
        public bool CopyFilesToCache(string SourcePath, string DestPath, List<string> FoldersToSkip)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            return m_oDataAccessModule.CopyFilesToCache(SourcePath, DestPath, FoldersToSkip);
        }

        /// <summary>
        /// A null array always fails. A ChunkSize of zero or less skips the length test, so any
        /// non-null array passes. For example, ChunkSize 4096 with a 4000-byte array fails.
        /// </summary>
        private bool VerifyFileChunkData(byte[] FileChunkData, long ChunkSize, string FileName, string BestServer)
        {
            bool success = true;

            if (FileChunkData != null)
            {
                if (ChunkSize > 0 && FileChunkData.Length != ChunkSize)
                {
                    oLogUtil.PostMessage("Failed getting zip and chunk for file " + FileName + " because the file size does not match the server [" + BestServer + "]", "AutoloaderLib.VerifyFileChunkData", true);

                    success = false;
                }
            }
            else
            {
                oLogUtil.PostMessage("Failed getting zip and chunk for file " + FileName + " [" + BestServer + "]!", "AutoloaderLib.VerifyFileChunkData", true);
                success = false;
            }

            return success;
        }

        /// <summary>
        /// Fetches a whole incremental update in one call. On failure the caller's array is left as
        /// it was.
        /// </summary>
        public bool GetSqlToAccessIncrementalUpdateNoChunkedNZipped(ref byte[] fileChunkNZip, int UpdateID)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            byte[] TempChunk = m_oDataAccessModule.GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID, UpdateServer, SessionID);

            if (TempChunk != null)
            {
                fileChunkNZip = TempChunk;

                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed getting incremental update " + UpdateID.ToString(), "AutoloaderLib.GetSqlToAccessIncrementalUpdateNoChunkedNZipped", true);
            }

            return false;
        }

        /// <summary>
        /// The module reads the chunk from CacheFileLocation or the server and reports which
        /// through DownloadSource. Any non-null array is accepted here with no length check.
        /// </summary>
        public bool GetSqlToAccessIncrementalUpdateChunkedNZipped(ref byte[] fileChunkNZip, int UpdateID, int ChunkNumber, string CacheFileLocation, ref bool FileInCache, bool Base64, out DownloadSources DownloadSource)
        {
            DownloadSource = DownloadSources.None;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            int DownloadSourceTemp = 0;
            byte[] TempChunk = m_oDataAccessModule.GetSqlToAccessIncrementalUpdateChunkNZipFromCacheOrServer(UpdateID, UpdateServer, SessionID, ChunkNumber, CacheFileLocation, ref FileInCache, Base64, out DownloadSourceTemp);

            DownloadSource = (DownloadSources)DownloadSourceTemp;

            if (TempChunk != null)
            {
                fileChunkNZip = TempChunk;

                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed getting zip and chunk for incremental update " + UpdateID.ToString(), "AutoloaderLib.GetSqlToAccessIncrementalUpdateChunkedNZipped", true);
            }

            return false;
        }

        /// <summary>
        /// Any non-null array is accepted. Failures are logged with the database, table, filter and
        /// version so the failing slice can be identified.
        /// </summary>
        public bool GetSqlToAccessChunkedNZipped(ref byte[] fileChunkNZip, string DatabaseName, string TableName, Guid FilterRecord,
                                                        bool IsInternalUser, string Version, int ChunkNumber, string CacheFileLocation, ref bool FileInCache, bool Base64, out DownloadSources DownloadSource)
        {
            DownloadSource = DownloadSources.None;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            int DownloadSourceTemp = 0;
            byte[] TempChunk = m_oDataAccessModule.GetSqlToAccessFileChunkNZipFromCacheOrServer(DatabaseName, TableName, IsInternalUser, FilterRecord,
                                                                                  Version, UpdateServer, SessionID, ChunkNumber, CacheFileLocation, ref FileInCache, Base64, out DownloadSourceTemp);

            DownloadSource = (DownloadSources)DownloadSourceTemp;

            if (TempChunk != null)
            {
                fileChunkNZip = TempChunk;

                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed getting zip and chunk for database " + DatabaseName + "." + TableName + " Filter: " +
                                                FilterRecord.ToString() + " Version: " + Version, "AutoloaderLib.GetSqlToAccessChunkedNZipped", true);
            }

            return false;
        }


        /// <summary>
        /// Joins the two names with "|" as GetTotalFileChunk does. FileZipType, FileInCache and
        /// autoloaderRC are passed through to the module and reported back.
        /// </summary>
        public bool GetChunkedNCompressed(ref byte[] fileChunkNCompress, string fileName, int index, string filename2, ref int FileZipType, bool UseDataCache, ref bool FileInCache, out DownloadSources DownloadSource, ref AutoloaderReturnCode autoloaderRC, bool useGlobalDataCache, bool allowDownloadFromWebServer)
        {
            DownloadSource = DownloadSources.None;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            if (!IsSessionIdValid())
            {
                return false;
            }

            string sSeparator = "|";
            string sTemp = fileName;
            if (filename2 != null && filename2 != "")
            {
                sTemp = sTemp + sSeparator + filename2;
            }

            int DownloadSourceTemp = 0;
            fileChunkNCompress = m_oDataAccessModule.GetFileChunkNCompress(sTemp, index, ref FileZipType, UpdateServer, SessionID, UseDataCache, ref FileInCache, out DownloadSourceTemp, ref autoloaderRC, useGlobalDataCache, allowDownloadFromWebServer);

            // ServerUpdating and FileNotFound return false immediately, leaving DownloadSource as
            // None.
            if (autoloaderRC == AutoloaderReturnCode.ServerUpdating || autoloaderRC == AutoloaderReturnCode.FileNotFound)
            {
                return false;
            }

            // check if caching failed; download from server instead...
            if (fileChunkNCompress == null || fileChunkNCompress.Length == 0)
            {
                oLogUtil.PostMessage("Reattempting download for file " + fileName + ".", "AutoloaderLib.GetChunkedNCompressed", false);
                FileInCache = false;

                fileChunkNCompress = m_oDataAccessModule.GetFileChunkNCompress(sTemp, index, ref FileZipType, UpdateServer, SessionID, false, ref FileInCache, out DownloadSourceTemp, ref autoloaderRC, false, allowDownloadFromWebServer);

                if (autoloaderRC == AutoloaderReturnCode.FileNotFound)
                {
                    return false;
                }
            }

            DownloadSource = (DownloadSources)DownloadSourceTemp;
            if (fileChunkNCompress != null)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns -1 when no version can be read. The SQLite check comes first, so the Access file
        /// is opened only for non-SQLite setups.
        /// </summary>
        private int GetCurrentReportingDBVersion()
        {
            if (ReportingDatabaseIsSQLite(RootDirectory))
            {
                return GetCurrentReportingSQLiteDBVersion();
            }
            // A new installation has no reporting database yet: -1, as a failed read gives, without an Access
            // connection to a file that isn't there (under Mono its finalizer would end the run).
            if (!File.Exists(RootDirectory + REPORTING_DB))
            {
                return -1;
            }
            return GetCurrentDBVersion(RootDirectory + REPORTING_DB);
        }

        /// <summary>
        /// Uses m_oDataAccessModule without creating it, so the module must already exist. The
        /// password fetched from the server is kept in m_sReportingDBPwd for later use.
        /// </summary>
        private int GetCurrentReportingSQLiteDBVersion()
        {
            // need to retrieve the password of the reporting database...
            if (m_oDataAccessModule.GetReportingDBPassword(out m_sReportingDBPwd, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                string dbFilename = REPORTING_SQLITE_DB;
                string connStr = LocalDatabaseHelper.BuildSQLiteConnectionString(RootDirectory + dbFilename, m_sReportingDBPwd);
                return GetSQLiteCurrentDBVersion(dbFilename, connStr);
            }
            return -1;
        }
        /// <summary>
        /// Exceptions from the compaction are caught and turned into errMsg. The resulting message
        /// is then logged with the error flag whether or not compaction failed.
        /// </summary>
        public void PerformDBCompact()
        {
            string errMsg;
            try
            {
                DBFactory.CompactDatabase(m_eDataProviderType, DatabaseLocation, out errMsg);
            }
            catch (Exception ex)
            {
                errMsg = "Failed to compact and repair Centerpoint database before update: " + ex.Message + Environment.NewLine + ex.StackTrace + Environment.NewLine + (ex.InnerException != null ? ex.InnerException.Message : string.Empty);
            }

            PostMessageToLogFile(DatabaseLocation + ": " + errMsg, "AutoloaderLib.PerformDBCompact", true);
        }

        /// <summary>
        /// Saves the password to the file at directory\passwordFileName, joined with a backslash.
        /// </summary>
        public void CreateCenterpointDatFile(string directory, string passwordFileName, string password)
        {
            LocalDatabaseHelper.SaveCenterpointLocalDBPasswordToFile(directory + "\\" + passwordFileName, password);
        }
    }
}
