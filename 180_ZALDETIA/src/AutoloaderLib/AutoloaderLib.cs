/*
 * Client-side fetch layer of the partial AutoloaderLib class. Each public method creates
 * m_oDataAccessModule lazily, usually checks the session, then forwards to one data access call
 * with UpdateServer and SessionID, turns the AutoloaderReturnCode into a bool and logs failures
 * through oLogUtil. GetZippedPKManifest carries the heaviest logic. It resolves up to five product
 * knowledge manifests in a fixed order (unzipped, patch, patch manual, zipped, manual). For each
 * one it picks the local cache or the server from the cache validation code, the CacheRole and a
 * parse check, and writes server copies back into the cache. The chunked download methods return
 * files or SQLToAccess table data as byte arrays, verify chunk sizes and retry once straight from
 * the server. Cache validation messages gathered during the manifest work become update error
 * records for the caller.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.Autoloader;
using ZALDETIA.Autoloader.Shared;
using Xceed.Zip;
using Xceed.FileSystem;
using Xceed.Compression;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region GetServerManifests

        /// <summary>
        /// Returns true only when the data access call reports Success, with the application
        /// manifest XML coming back through xmlApplications. An AutoloaderDisabled code both fails
        /// the call and raises isAutoloaderDisabled. The flag is never set back to false here, so
        /// the caller has to initialize it.
        /// </summary>
        public bool GetServerManifest(ref string xmlApplications, Guid userID, ref Boolean isAutoloaderDisabled)
        {
            bool blnReturn = false;

            // Data access is created lazily on first use. Each public method here that calls the
            // module directly repeats this check before touching m_oDataAccessModule.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            // An invalid session ends the call before any server request, leaving the ref
            // arguments exactly as the caller passed them.
            if (!IsSessionIdValid())
            {
                return blnReturn;
            }

            // The user ID goes out together with the current UpdateServer and SessionID, and the
            // data access layer fills xmlApplications through the ref parameter.
            AutoloaderReturnCode eReturnCode = m_oDataAccessModule.GetServerManifestForUser(ref xmlApplications, userID, this.UpdateServer, this.SessionID);

            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("Failed to get server's manifest: " + eReturnCode.ToString(), "AutoloaderLib.GetServerManifest");
            }
            else
            {
                blnReturn = true;
            }

            //autoloader is disabled
            if (eReturnCode == AutoloaderReturnCode.AutoloaderDisabled)
            {
                isAutoloaderDisabled = true; 
            }

            return blnReturn;
        }

        /// <summary>
        /// Fetches the configurator manifest and, through the ref parameters, the configurator path
        /// and version ID. Only Success yields true, and every failure is logged with the server
        /// name.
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

            AutoloaderReturnCode eReturnCode = m_oDataAccessModule.GetServerConfiguratorManifest(ref manifest, ref configuratorPath, ref configuratorVersionID, configuratorID, configuratorVersion, pkVersion, this.UpdateServer, this.SessionID);
            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("Failed to get configurator manifest from server " + this.UpdateServer, "AutoloaderLib.GetConfiguratorManifest");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Unlike the configurator call, the configurator ID is not a parameter here. It comes from
        /// the ConfiguratorID property, converted to a string for the server.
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

            AutoloaderReturnCode eReturnCode = m_oDataAccessModule.GetServerPKManifest(ref pkManifest, configuratorVersion, this.ConfiguratorID.ToString(), pkVersion, this.UpdateServer, this.SessionID);
            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                oLogUtil.PostMessage("Failed to get product knowledge manifest from server " + this.UpdateServer, "AutoloaderLib.GetPKManifest");
                return false;
            }

            return true;
        }



        /// <summary>
        /// Convenience overload for callers that only want the zipped manifest. It passes
        /// string.Empty as the brand and discards the patch, unzipped and manual outputs.
        /// </summary>
        public bool GetZippedPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion, string cachePath)
        {
            string pkPatchManifest;
            string pkUnzippedManifest;
			string pkManualManifest;
			string pkManualPatchManifest;

            return GetZippedPKManifest(ref pkManifest, configuratorVersion, pkVersion, string.Empty,out pkPatchManifest, out pkUnzippedManifest, cachePath,out pkManualManifest, out pkManualPatchManifest);
        }

        /// <summary>
        /// Supplies a fresh record list, so cache validation errors are still collected but never
        /// reach this caller.
        /// </summary>
        public bool GetZippedPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion, string sBrand, out string pkPatchManifest, out string pkUnzippedManifest, string cachePath, out string pkManualManifest, out string pkManualPatchManifest)
        {
            AutoloaderServerSideUpdateRecordList cacheValidationResults = new AutoloaderServerSideUpdateRecordList();

            return GetZippedPKManifest(ref pkManifest, configuratorVersion, pkVersion, sBrand, out pkPatchManifest, out pkUnzippedManifest, cachePath, out pkManualManifest, out pkManualPatchManifest,
                ref cacheValidationResults);
        }

        //Primarily used in the autoupdater 
        //We now store product knowledge in two manifests, one has the zipped files, the other has the files to directly update.  For clients not using this functionality the method will simply ignore the rest of the parameters and
        //send back the zip manifest
        public bool GetZippedPKManifest(ref string pkManifest, int configuratorVersion, int pkVersion, string sBrand, out string pkPatchManifest, out string pkUnzippedManifest, string cachePath, out string pkManualManifest, out string pkManualPatchManifest, 
            ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // The out manifests start empty, so a path that skips a manifest still hands back
            // defined strings. For example, UsePKPatchFiles being false leaves the patch, unzipped
            // and patch manual outputs as they are set here.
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

            // These locals are reused for each manifest in turn and reset between them, so one
            // manifest's outcome does not steer the next one's choices.
            string manifestName = string.Empty;
            // PKNotSupported and NotInCache are the neutral starting values. If no branch below
            // changes them, the manifest counts as not found and is blanked or logged as a
            // failure.
            AutoloaderReturnCode eReturnCode = AutoloaderReturnCode.PKNotSupported;
            AutoloaderCacheCode manifestValid = AutoloaderCacheCode.NotInCache;

            // Collects validation messages from every IsCacheDataValid call in this method. At the
            // end they are turned into update error records for the caller.
            List<string> alTempErrors = new List<string>();

            //flag for writing to cache - XML didn't parse correctly from cache
            bool blnWriteToCache = false;

            //this is set to true when the manifest was taken from the cache
            bool blnUsedDataCache = false;

            //this is set to true when a exception occurs during parsing of an in memory doc
            bool blnDownloadFromServer = false;

			bool blnReturnValue = false;

			//try to get the patch manifest
			if (this.UsePKPatchFiles)
			{
				// The unzipped manifest is consulted only when this instance updates from the
				// cache alone. In other roles pkUnzippedManifest stays empty.
				if (this.CacheRole == CacheRoles.UpdateFromCacheOnly)
				{
					manifestName = this.GetPKManifestName(pkVersion, sBrand, PKManifestFileType.UnzippedFiles);
					manifestValid = m_oDataAccessModule.IsCacheDataValid(cachePath, manifestName, ref alTempErrors);
					// A cache hit is read and then parsed. A parse failure does not fail the call;
					// it sets blnDownloadFromServer so the block below retries against the server.
					if (manifestValid == AutoloaderCacheCode.Valid)
					{
						blnUsedDataCache = true;
						eReturnCode = m_oDataAccessModule.GetPKManifest(ref pkUnzippedManifest, cachePath + "\\" + manifestName);

                        // CheckPKManifestCorruption reports parse problems as text, and a null or
                        // empty result is treated as a manifest that parsed.
                        string sParseErrors = CheckPKManifestCorruption(pkUnzippedManifest, manifestName, PKManifestFileType.UnzippedFiles);

                        if (!string.IsNullOrEmpty(sParseErrors))
                        {
                            oLogUtil.PostMessage(sParseErrors + " Attempting to retrieve from server instead.", "AutoloaderLib.GetZippedPKManifest");
                            blnDownloadFromServer = true;
                        }
                        else
                        {
                            blnUsedDataCache = true;
                        }
					}

					//Force operation if the manifest is invalid or we need to download from the server due to a corrupt file from the cache
					if (manifestValid == AutoloaderCacheCode.InvalidManifestOrChunk || blnDownloadFromServer)
					{
						// Example: cachePath C:\c, version 5 and brand X give C:\c\pk5.unzipped\X,
						// the folder checked to see whether the unzipped files are present in the
						// cache.
						string sManifestRoot = cachePath + "\\" + "pk" + pkVersion + ".unzipped" + "\\" + sBrand;
						AutoloaderCacheCode manifestRootValid = m_oDataAccessModule.IsCacheDataValid(sManifestRoot, null, 0, null, null, ref alTempErrors, true);

						// Valid and Invalid both send the request to the server and mark the
						// result for writing into the cache. Any other code, such as NotInCache,
						// skips the server and records a failure code instead.
						if (manifestRootValid == AutoloaderCacheCode.Valid || manifestRootValid == AutoloaderCacheCode.Invalid)
						{
                            //set blnWriteToCache = true
                            blnWriteToCache = true;

							//take a chance on the server
							eReturnCode = m_oDataAccessModule.GetServerUnzippedPKManifest(ref pkUnzippedManifest, configuratorVersion, this.ConfiguratorID.ToString(), pkVersion, this.UpdateServer, this.SessionID, sBrand);

						}
						else
						{
							// Marks the source as the cache so the log message below names the
							// cache rather than the server.
							blnUsedDataCache = true;

                            //We were unable to download the manifest from the server and we cannot use our cache.
                            if (blnDownloadFromServer == true)
                            {
                                eReturnCode = AutoloaderReturnCode.FailedToOpenManifest;
                            }
                            else
                            {
                                eReturnCode = AutoloaderReturnCode.NotFound;
                            }
						}
					}

					// Example: in the cache-only role with the unzipped manifest simply absent
					// (NotInCache and no parse error), neither block above runs. eReturnCode is
					// still PKNotSupported, so the manifest is blanked and logged here.
					if (eReturnCode != AutoloaderReturnCode.Success)
					{
						pkUnzippedManifest = string.Empty;  //sometimes we load up half a manifest with empty elements, this prevents those from getting loaded

						oLogUtil.PostMessage("Unzipped pk manifest " + manifestName + " from " + ((blnUsedDataCache == true) ? ("the cache") : ("server " + this.UpdateServer)) + " was not found. Autoloader returned code " + eReturnCode.ToString(), "AutoloaderLib.GetZippedPKManifest");
					}
                    else
                    {
                        // Only server copies are written back. A manifest read from a valid cache
                        // file is not rewritten.
                        if (blnWriteToCache == true)
                        {
                            WriteFileToCache(cachePath + "\\" + manifestName, pkUnzippedManifest);
                        }
                    }
				}

                // Reset before the patch manifest so the unzipped outcome cannot leak into its
                // decisions.
                eReturnCode = AutoloaderReturnCode.PKNotSupported;
                manifestValid = AutoloaderCacheCode.NotInCache;
                blnWriteToCache = false;
                blnUsedDataCache = false;
                blnDownloadFromServer = false;

				//Here we deal with the patches
				manifestName = this.GetPKManifestName(pkVersion, sBrand, PKManifestFileType.PatchFiles);
				// Unlike the unzipped manifest, the patch manifest is resolved in every cache
				// role. The role only changes how an invalid cache entry is handled below.
				manifestValid = m_oDataAccessModule.IsCacheDataValid(cachePath, manifestName, ref alTempErrors);
				if (manifestValid == AutoloaderCacheCode.Valid)
				{
					eReturnCode = m_oDataAccessModule.GetPKManifest(ref pkPatchManifest, cachePath + "\\" + manifestName);

					string sParseErrors = CheckPKManifestCorruption(pkPatchManifest, manifestName, PKManifestFileType.PatchFiles);

					if (!string.IsNullOrEmpty(sParseErrors))
					{
						oLogUtil.PostMessage(sParseErrors + " Attempting to retrieve from server instead.", "AutoloaderLib.GetZippedPKManifest");
						blnDownloadFromServer = true;
					}
					else
					{
						blnUsedDataCache = true;
					}
				}


				//force into this flow if the manifest is invalid or we need to download from the server due to a corrupt file from the cache
				if ((manifestValid == AutoloaderCacheCode.InvalidManifestOrChunk && this.CacheRole == CacheRoles.UpdateFromCacheOnly) || blnDownloadFromServer)
				{
					//check to see if the files have been downloaded to the cache
					string sManifestRoot = cachePath + "\\" + "pk" + pkVersion + ".patch" + "\\" + sBrand;
					// In this branch the server is consulted only if the patch folder for this
					// version and brand is reported Valid or Invalid. Here the version string is
					// passed to the validation, which the unzipped check does not do.
					AutoloaderCacheCode manifestRootValid = m_oDataAccessModule.IsCacheDataValid(sManifestRoot, null, 0, pkVersion.ToString(), null, ref alTempErrors, true);

					if (manifestRootValid == AutoloaderCacheCode.Valid || manifestRootValid == AutoloaderCacheCode.Invalid)
					{
						blnWriteToCache = true;
						eReturnCode = m_oDataAccessModule.GetServerZippedPKPatchManifest(ref pkPatchManifest, configuratorVersion, this.ConfiguratorID.ToString(), pkVersion, this.UpdateServer, this.SessionID, sBrand);
					}
					else
					{
						blnUsedDataCache = true;
						if (blnDownloadFromServer)
						{
							eReturnCode = AutoloaderReturnCode.FailedToOpenManifest;
						}
						else
						{
							eReturnCode = AutoloaderReturnCode.NotFound;
						}
					}
				}
				else
				{
					// This branch covers roles other than UpdateFromCacheOnly, and cache-only
					// cases whose entry was not flagged invalid. With InvalidManifestOrChunk the
					// manifest is fetched from the server and then cached. With NotInCache it is
					// fetched from the server but not cached, because blnWriteToCache stays false,
					// and that holds even in the cache-only role.
					blnWriteToCache = (manifestValid == AutoloaderCacheCode.InvalidManifestOrChunk);

					// A valid, uncorrupted cache read set blnUsedDataCache, so the server is
					// skipped in that case.
					if (blnUsedDataCache == false)
					{
						eReturnCode = m_oDataAccessModule.GetServerZippedPKPatchManifest(ref pkPatchManifest, configuratorVersion, this.ConfiguratorID.ToString(), pkVersion, this.UpdateServer, this.SessionID, sBrand);
					}
				}

				// A failed patch manifest is blanked and logged but does not change the method's
				// result. Only the zipped manifest and the final manual step decide the return
				// value.
				if (eReturnCode != AutoloaderReturnCode.Success)
				{
					pkPatchManifest = string.Empty;	//sometimes we load up half a manifest with empty elements, this prevents those from getting loaded
					oLogUtil.PostMessage("Patch pk manifest " + manifestName + " from " + ((blnUsedDataCache == true) ? ("the cache") : ("server " + this.UpdateServer)) + " was not found. Autoloader returned code " + eReturnCode.ToString(), "AutoloaderLib.GetZippedPKManifest");
				}
				else
				{
					if (blnWriteToCache == true)
					{
						WriteFileToCache(cachePath + "\\" + manifestName, pkPatchManifest);
					}
				}

				// Loads the patch variant of the manual manifest from the .patch.manual folder.
				// Any change it makes to blnReturnValue does not carry over, since the flag is
				// reset to false right after.
				GetManualPKManifest(pkVersion, sBrand, cachePath, out pkManualPatchManifest, ref blnReturnValue, true, ref alTempErrors);
			}

            // The result starts false so that the manual step at the end can tell whether the
            // zipped manifest succeeded.
            blnReturnValue = false;

            //get the zipped manifest
            try
            { 
                eReturnCode = AutoloaderReturnCode.PKNotSupported;
                manifestValid = AutoloaderCacheCode.NotInCache;
                blnWriteToCache = false;
                blnUsedDataCache = false;
                blnDownloadFromServer = false;

                // The zipped manifest is resolved exactly like the patch manifest but inside a try
                // block, so an exception anywhere turns into a logged false result. Its name has
                // no type suffix: brand X and version 5 give Xmanifest5.xml.
                manifestName = this.GetPKManifestName(pkVersion, sBrand, PKManifestFileType.ZipFiles);
                manifestValid = m_oDataAccessModule.IsCacheDataValid(cachePath, manifestName, ref alTempErrors);

                if (manifestValid == AutoloaderCacheCode.Valid)
                {
                    eReturnCode = m_oDataAccessModule.GetPKManifest(ref pkManifest, cachePath + "\\" + manifestName);

                    string sParseErrors = CheckPKManifestCorruption(pkManifest, manifestName, PKManifestFileType.ZipFiles);

                    if (!string.IsNullOrEmpty(sParseErrors))
                    {
                        oLogUtil.PostMessage(sParseErrors + " Attempting to retrieve from server instead.", "AutoloaderLib.GetZippedPKManifest");
                        blnDownloadFromServer = true;
                    }
                    else
                    {
                        blnUsedDataCache = true;
                    }
                }

                //Force operation if the manifest is invalid or we need to download from the server due to a corrupt file from the cache
                if ((manifestValid == AutoloaderCacheCode.InvalidManifestOrChunk && this.CacheRole == CacheRoles.UpdateFromCacheOnly) || blnDownloadFromServer)
                {
                    //check to see if the files have been downloaded to the cache
                    string sManifestRoot = cachePath + "\\" + "pk" + pkVersion + "\\" + sBrand;
                    // Here the root is pk<version>\<brand> with no suffix, matching the layout of
                    // the zipped files.
                    AutoloaderCacheCode manifestRootValid = m_oDataAccessModule.IsCacheDataValid(sManifestRoot, null, 0, pkVersion.ToString(), null, ref alTempErrors, true);

                    if (manifestRootValid == AutoloaderCacheCode.Valid || manifestRootValid == AutoloaderCacheCode.Invalid)
                    {
                        blnWriteToCache = true;
                        eReturnCode = m_oDataAccessModule.GetServerZippedPKManifest(ref pkManifest, configuratorVersion, this.ConfiguratorID.ToString(), pkVersion, this.UpdateServer, this.SessionID, sBrand);
                    }
                    else
                    {
                        blnUsedDataCache = true;
                        if (blnDownloadFromServer)
                        {
                            eReturnCode = AutoloaderReturnCode.FailedToOpenManifest;
                        }
                        else
                        {
                            eReturnCode = AutoloaderReturnCode.NotFound;
                        }
                    }
                }
                else
                {
                    blnWriteToCache = (manifestValid == AutoloaderCacheCode.InvalidManifestOrChunk);

                    if (blnUsedDataCache == false)
                    {
                        eReturnCode = m_oDataAccessModule.GetServerZippedPKManifest(ref pkManifest, configuratorVersion, this.ConfiguratorID.ToString(), pkVersion, this.UpdateServer, this.SessionID, sBrand);
                    }
                }

                // This outcome alone sets the return value before the manual step. Success is
                // logged as well as failure, so the log shows whether the cache or the server
                // served the manifest.
                if (eReturnCode != AutoloaderReturnCode.Success)
                {
                    oLogUtil.PostMessage("Failed to download product knowledge manifest " + manifestName + " from " + ((blnUsedDataCache == true) ? ("the cache") : ("server " + this.UpdateServer))
                        + ". Autoloader returned code " + eReturnCode.ToString(), "AutoloaderLib.GetZippedPKManifest");
                    blnReturnValue = false;
                }
                else
                {
                    oLogUtil.PostMessage("Successfully retrieved product knowledge manifest " + manifestName + " from " + ((blnUsedDataCache == true) ? ("the cache") : ("server " + this.UpdateServer)), 
                        "AutoloaderLib.GetZippedPKManifest");
                    if (blnWriteToCache == true)
                    {
                        WriteFileToCache(cachePath + "\\" + manifestName, pkManifest);
                    }
                    blnReturnValue = true;
                }
            }
            catch (Exception e)
            {    
                // The stack trace is logged with the message. The source named in the message
                // reflects how far the flags had got before the throw.
                oLogUtil.PostMessage("Exception occurred while getting the pk manifest " + manifestName + " from " + ((blnUsedDataCache == true) ? ("the cache") : ("server " + this.UpdateServer))
                    + ": " + e.Message + Environment.NewLine + e.StackTrace.ToString(), "AutoloaderLib.GetZippedPKManifest");
                blnReturnValue = false;
            }

            // Runs even after a failure or an exception. In the cache-only role a readable manual
            // manifest can turn a false result into true.
            GetManualPKManifest(pkVersion, sBrand, cachePath, out pkManualManifest, ref blnReturnValue, false, ref alTempErrors);
            // Errors are copied only when the caller supplied a list. Each message gets the record
            // returned for the CacheValidation update type, stamped with this PK version and
            // brand.
            if (cacheValidationErrors != null && alTempErrors.Count > 0)
            {
                foreach (string sTempError in alTempErrors)
                {
                    AutoloaderServerSideUpdateRecord cacheValidationRec =
                        cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                    cacheValidationRec.PKVersion = pkVersion;
                    cacheValidationRec.PKBrands = sBrand;
                    cacheValidationErrors.RecordUpdateError(cacheValidationRec, sTempError);
                }
            }

            return blnReturnValue;
        }

		/// <summary>
		/// Loads a manual manifest from the cache folders only, with no server request.
		/// bUsePKPatchFiles picks the patch manual or the plain manual name and folder. A missing
		/// or unreadable manifest is only logged and leaves bReturnFlag unchanged.
		/// </summary>
		private void GetManualPKManifest(int pkVersion, string sBrand, string cachePath, out string pkManualManifest, ref bool bReturnFlag, bool bUsePKPatchFiles, ref List<string> alTempErrors)
		{
			//Here we deal the the manual patches/files list
			//Manual patches/files are only need for full activation mobile products and actually are individual released patches and fixes.
			//It allows the back end side to continue to update files that do not belong to the current released product version(Actual files are zipped and update side is unzipped)
			AutoloaderReturnCode eReturnCode;
			AutoloaderCacheCode manifestValid;
			string sManifestFilePath = string.Empty;
			string sManifestName = string.Empty;
			pkManualManifest = string.Empty;

			sManifestName = this.GetPKManifestName(pkVersion, sBrand, (bUsePKPatchFiles) ? PKManifestFileType.PatchManual : PKManifestFileType.Manual);
			// Example: cachePath C:\c, version 5 and brand X give C:\c\pk5.patch.manual\X for
			// patch files and C:\c\pk5.manual\X otherwise. The manifest file is looked up inside
			// that folder, whereas the other manifests sit directly in cachePath.
			sManifestFilePath = cachePath + "\\" + "pk" + pkVersion + ((bUsePKPatchFiles) ? ".patch" : string.Empty) + ".manual" + "\\" + sBrand;
			manifestValid = m_oDataAccessModule.IsCacheDataValid(sManifestFilePath, sManifestName, ref alTempErrors, false);
			if (manifestValid == AutoloaderCacheCode.Valid)
			{
				eReturnCode = m_oDataAccessModule.GetPKManifest(ref pkManualManifest, sManifestFilePath + "\\" + sManifestName);

				if (eReturnCode.Equals(AutoloaderReturnCode.Success))
				{
					string sParseErrors = CheckPKManifestCorruption(pkManualManifest, sManifestName, (bUsePKPatchFiles) ? PKManifestFileType.PatchManual : PKManifestFileType.Manual);

					// A manual manifest that fails to parse is blanked so callers get an empty
					// string instead of a broken document.
					if (!string.IsNullOrEmpty(sParseErrors))
					{
						pkManualManifest = string.Empty;
						oLogUtil.PostMessage("Product knowledge manifest " + sManifestName + " is corrupted.", "AutoloaderLib.GetZippedPKManifest");
					}

					oLogUtil.PostMessage("Successfully retrieved product knowledge manifest " + sManifestName + " from the cache.", "AutoloaderLib.GetZippedPKManifest");

					//if the users don't use the source cache and psp host has manual
					//files, we will exit safely.
					if (this.CacheRole == CacheRoles.UpdateFromCacheOnly && bReturnFlag == false)
					{
						bReturnFlag = true;
						return;
					}
				}
				else
				{
					oLogUtil.PostMessage("Failed to retrieve product knowledge manifest " + sManifestName + " from the cache.", "AutoloaderLib.GetZippedPKManifest");
				}
			}
			else
			{
				oLogUtil.PostMessage("Product knowledge manifest " + sManifestName + " not present in cache.", "AutoloaderLib.GetZippedPKManifest");
			}
		}

		/// <summary>
		/// Builds the name as brand, then "manifest", then the version, an optional type suffix and
		/// ".xml". With brand X and version 5, PatchFiles gives Xmanifest5.patch.xml and
		/// PatchManual gives Xmanifest5.patch.manual.xml. ZipFiles, or any value without a case,
		/// gives Xmanifest5.xml.
		/// </summary>
		public string GetPKManifestName(int pkVersion, string brandName, PKManifestFileType manifestFileType)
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
                //default zipfiles
            }

            manifestName += ".xml";

            return manifestName;
        }

        #region Manual Files
		/// <summary>
		/// Reads the manual image manifest from the given cache file path. No session check is made
		/// here, unlike the server calls.
		/// </summary>
		public bool GetManualImageManifest(string ManifestCacheFilePath, out string manualImageManifest)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

			AutoloaderReturnCode eReturnCode = m_oDataAccessModule.GetManualImageManifest(out manualImageManifest, ManifestCacheFilePath);
            if (!eReturnCode.Equals(AutoloaderReturnCode.Success))
            {
                return false;
            }

            return true;
        }
        #endregion

        #region Chunked Downloader

        #region Files

        /// <summary>
        /// fileSize is zeroed only after the session check passes, so on an expired session the
        /// caller's value is left untouched.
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
            AutoloaderReturnCode eReturnCode = m_oDataAccessModule.GetFileSize(ref fileSize, fileName, this.UpdateServer, this.SessionID);

            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Passes an empty second name, which the three-argument overload treats as absent.
        /// </summary>
        public bool GetTotalFileChunk(ref int totalChunk, string filename)
        {
            return GetTotalFileChunk(ref totalChunk, filename, "");
        }
        #endregion

        #region SQLToAccess
        /* Description:  Gets the totalChunks on the server used for SQLioAccess 
         * Calls: fills (ref totalChunk, DatabaseName+","+TableName+","+IsInternalUser+","+Version, UpdateServer,SessionID)
         */
        public AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool IsInternalUser, Guid FilterRecord, string Version, out bool Base64)
        {
            // Base64 is set before any exit, so the out value is defined even when the session has
            // expired; the data access call may change it afterwards. Unlike the bool methods,
            // this one hands the raw return code to the caller, with SessionExpired for a bad
            // session.
            Base64 = true;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return AutoloaderReturnCode.SessionExpired;
            }

            totalChunk = 0;
            AutoloaderReturnCode eReturnCode = AutoloaderReturnCode.InvalidFile;
            eReturnCode = m_oDataAccessModule.GetTotalFileChunkForSQLToAccess(ref totalChunk, DatabaseName, 
                TableName, IsInternalUser, FilterRecord, Version, this.UpdateServer, this.SessionID, ref Base64);
            return eReturnCode;
        }

        //Gets the List of the Incremental Updates for an update
        [Obsolete]
        public bool GetXMLRowUpdates(ref List<string> XMLUpdates,  string DatabaseName, string TableName, bool IsInternalUser, 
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

            // The initial InvalidFile is always overwritten by the data access result, and only
            // Success gives true.
            AutoloaderReturnCode eReturnCode = AutoloaderReturnCode.InvalidFile;
            eReturnCode = m_oDataAccessModule.GetXMLRowUpdates(ref XMLUpdates, DatabaseName, TableName, IsInternalUser,
                 FilterRecord, StartingVersion, EndingVersion, this.UpdateServer, this.SessionID);

            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        //Gets the List of the Incremental Updates for an update
        public bool GetListOfXMLRowUpdates(ref SqlToAccessIncrementalUpdateList IncrementalUpdates, string DatabaseName, string TableName, 
            bool IsInternalUser, Guid FilterRecord, int StartingVersion, int EndingVersion)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            // Starts null, so an empty reply leaves IncrementalUpdates untouched while the call
            // still returns true.
            string sIncrementalUpdatesString = null;

            AutoloaderReturnCode eReturnCode = AutoloaderReturnCode.InvalidFile;
            eReturnCode = m_oDataAccessModule.GetListOfXMLRowUpdates(ref sIncrementalUpdatesString, DatabaseName, TableName, IsInternalUser,
                 FilterRecord, StartingVersion, EndingVersion, this.UpdateServer, this.SessionID);

            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            if (!string.IsNullOrEmpty(sIncrementalUpdatesString))
            {
				// The compression library license is set before every decompression, so this
				// method does not depend on other code having set it first.
				Xceed.Compression.Licenser.LicenseKey = XCEED_LICENSE;
                //Unzip the list
                byte[] DecompData = QuickCompression.Decompress(Convert.FromBase64String(sIncrementalUpdatesString));

                // The server sends the list Base64-encoded and compressed. The string is decoded,
                // decompressed with QuickCompression, then turned back into text with the default
                // encoding. ASCIIEncoding.Default resolves to the static Encoding.Default.
                // LoadSerialization then parses the result.
                sIncrementalUpdatesString = System.Text.ASCIIEncoding.Default.GetString(DecompData);

                IncrementalUpdates.LoadSerialization(sIncrementalUpdatesString);
            }

            return true;
        }
        #endregion

        //makes a call for the total file chunks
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
            AutoloaderReturnCode eReturnCode = AutoloaderReturnCode.InvalidFile;
            string sep = "|";
            // Example: filename a.zip and filename2 b.zip send a.zip|b.zip, while a null or empty
            // second name sends a.zip alone.
            string s = filename;
            if (filename2 != null && filename2 != "")
                s += sep + filename2;

            eReturnCode = m_oDataAccessModule.GetTotalFileChunk(ref totalChunk, s, this.UpdateServer, this.SessionID);

            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Converts the numeric version to text and routes the call through the string overload,
        /// passing -1 as IgnoredVersion.
        /// </summary>
        public bool GetTotalFileChunk(ref int totalChunk, string filename, long version)
        {
            return GetTotalFileChunk(ref totalChunk, filename,    -1, version.ToString());
        }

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
            AutoloaderReturnCode eReturnCode = AutoloaderReturnCode.InvalidFile;

            // Example: filename data.mdb and version 42 become data.mdb\42|data.mdb, the versioned
            // path and the bare name joined by the same | separator used above.
            filename = filename + "\\" + version + "|" + filename;
            eReturnCode = m_oDataAccessModule.GetTotalFileChunk(ref totalChunk, filename, this.UpdateServer, this.SessionID);

            if (eReturnCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        //makes a call for a chunk
        public bool GetChunked(ref FileStream fileStream, string fileName, int offset, int chunkSize)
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

            // offset is passed to the server as given and also names the chunk in the log. The
            // returned object is cast to a byte array.
            fileChunk = (byte[])m_oDataAccessModule.GetFileChunk(fileName, offset, chunkSize, this.UpdateServer, this.SessionID);

            if (fileChunk == null)
            {
                oLogUtil.PostMessage("Failed getting chunk " + offset + " for file " + fileName, "AutoloaderLib.GetChunked");
                return false;
            }
            else
            {
                // A chunk of the wrong length is rejected before anything is written, so this
                // method writes only whole chunkSize blocks. Example: chunkSize 65536 with 65000
                // bytes back writes nothing and returns false.
                if (fileChunk.Length != chunkSize)
                {
                    oLogUtil.PostMessage("Failed getting chunk " + offset + " for file " + fileName, "AutoloaderLib.GetChunked");
                    return false;
                }
                fileStream.Write(fileChunk, 0, chunkSize);
            }

            return true;
        }

        //makes a call for a chunk
        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, int chunkSize)
        {
            // Short form that uses the default server, validates the session and skips the data
            // cache, passing through the full chain of overloads below.
            return GetChunkedNZipped(ref fileChunkNZip, fileName, chunkSize, this.UpdateServer, true, false);
        }

        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, int chunkSize, string bestServer,
            bool Validate, bool UseDataCache)
        {
            DownloadSources DownloadSource = DownloadSources.None;
            AutoloaderReturnCode eRC = AutoloaderReturnCode.Success;
            // Discards the download source and the return code.
            return GetChunkedNZipped(ref fileChunkNZip, fileName, chunkSize, bestServer, Validate, UseDataCache, out DownloadSource, ref eRC);
        }

        //makes a call for a chunk
        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, int chunkSize, string bestServer,
            bool Validate, bool UseDataCache, out DownloadSources DownloadSource, ref AutoloaderReturnCode Arc)
        {
            bool FileInCache = false;
            bool useGlobalDataCache = false;
            // The cache-hit flag starts false and the global data cache is off.
            return GetChunkedNZipped(ref fileChunkNZip, fileName, chunkSize, bestServer, Validate, UseDataCache, ref FileInCache, out DownloadSource, ref Arc, useGlobalDataCache);
        }

        //get file from the cache if it exists, if not download it if the cacherole = updateonly.  Attempt to download it if cacherole = updatefromcacheonly
        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, int chunkSize, string bestServer,
            bool Validate, bool UseDataCache, ref bool FileInCache, out DownloadSources DownloadSource, ref AutoloaderReturnCode Arc,
            bool useGlobalDataCache)
        {
            // In the cache-only role, downloads from the web server are turned off; every other
            // role allows them.
            return GetChunkedNZipped(ref fileChunkNZip, fileName, chunkSize, bestServer, Validate, UseDataCache, ref FileInCache,
                out DownloadSource, ref Arc, useGlobalDataCache, (this.CacheRole != CacheRoles.UpdateFromCacheOnly));
        }

        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName, int chunkSize, string bestServer, 
            bool Validate, bool UseDataCache, ref bool FileInCache, out DownloadSources DownloadSource, ref AutoloaderReturnCode Arc, 
            bool useGlobalDataCache, bool allowDownloadFromWebServer)
        {
            // Set first, so the out value holds None on every early return.
            DownloadSource = DownloadSources.None;

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            // Validation checks the session against bestServer rather than UpdateServer. With
            // Validate false, no session check is done at all.
            if (Validate)
            {
                if (!IsSessionIdValid(bestServer))
                {
                    return false;
                }
            }

            Int32 temp = 0;

            // temp receives the numeric download source, and FileInCache reports whether the data
            // came from the cache. Arc carries the data access return code out to the caller.
            byte[] fileChunk = this.m_oDataAccessModule.GetFileChunkNZip(fileName, bestServer, this.SessionID, chunkSize, 
                UseDataCache, ref FileInCache, ref temp, ref Arc, useGlobalDataCache, allowDownloadFromWebServer);

            //if blnAllowAccessDownload is true, and we eventually cannot find the file, there will not be a need to
            //verify the data since it will be empty
            if (Arc == AutoloaderReturnCode.AutoloaderDisabled || Arc == AutoloaderReturnCode.NotFound)
            {
                // Disabled and NotFound end the call at once without verification, leaving
                // DownloadSource at None and fileChunkNZip unchanged.
                return false;
            }

            //Check to see if the download is corrupted
            bool bDownloadValid = VerifyFileChunkData(fileChunk, chunkSize, fileName, bestServer);

            //Re-attempt the download btw.w/ server and declare a failure if it doesn't match
            if (!bDownloadValid)
            {
                // A failed verification triggers one retry that bypasses both data caches, so a
                // bad cached copy is not served again. Only NotFound ends the retry early; any
                // other code goes through verification again.
                oLogUtil.PostMessage("Reattempting download for file " + fileName + ".", "AutoloaderLib.GetChunkedNZipped");
                FileInCache = false;
                fileChunk = this.m_oDataAccessModule.GetFileChunkNZip(fileName, bestServer, this.SessionID, chunkSize, false, 
                    ref FileInCache, ref temp, ref Arc, false, allowDownloadFromWebServer);
                if (Arc == AutoloaderReturnCode.NotFound)
                {
                    return false;
                }
                bDownloadValid = VerifyFileChunkData(fileChunk, chunkSize, fileName, bestServer);
            }

            // DownloadSource reflects the last attempt and is set even when verification fails.
            DownloadSource = (DownloadSources)temp;

            if (bDownloadValid)
            {
                // fileChunkNZip is replaced only on success. On failure the caller's array is left
                // as it was.
                fileChunkNZip = fileChunk;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Both copy methods only ensure the data access module exists and forward the call; no
        /// session check is made.
        /// </summary>
        public bool CopyFilesFromCache(string SourcePath, string DestPath, List<string> FoldersToSkip)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            return m_oDataAccessModule.CopyFilesFromCache(SourcePath, DestPath, FoldersToSkip);
        }

        public bool CopyFilesToCache(string SourcePath, string DestPath, List<string> FoldersToSkip)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            return m_oDataAccessModule.CopyFilesToCache(SourcePath, DestPath, FoldersToSkip);
        }

        /// <summary>
        /// Example: ChunkSize 4096 with 4096 bytes passes and 4000 bytes fails. ChunkSize -1 or 0
        /// skips the length test, so any non-null array passes.
        /// </summary>
        private bool VerifyFileChunkData(byte[] FileChunkData, int ChunkSize, string FileName, string BestServer)
        {
            if (FileChunkData != null)
            {
                // ChunkSize = -1 for non verifying download
                if (ChunkSize > 0 && FileChunkData.Length != ChunkSize)
                {
                    oLogUtil.PostMessage("Failed getting zip and chunk for file " + FileName + " because the file size does not match the server [" + BestServer + "]", "AutoloaderLib.VerifyFileChunkData");
                    return false;
                }
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed getting zip and chunk for file " + FileName + " [" + BestServer + "]!", "AutoloaderLib.VerifyFileChunkData");
                return false;
            }
        }

        public bool GetChunkedNZipped(ref byte[] fileChunkNZip, string fileName)
        {
            // Passes -1 as the chunk size, so only a null result counts as a failed download.
            return GetChunkedNZipped(ref fileChunkNZip, fileName, -1, this.UpdateServer, true, false);
        }

        #region SQLToAccess

        /*
         GetSqlToAccessIncrementalUpdateNoChunkedNZipped
         Description:  Makes a Get call for a SQLToAccess incremental update
         */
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

            // Fetches a whole incremental update in one call, without chunks or cache.
            // fileChunkNZip changes only when an array comes back.
            Byte[] ZippedByteArray = this.m_oDataAccessModule.GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID, this.UpdateServer, this.SessionID);

            if (ZippedByteArray != null)
            {
                fileChunkNZip = ZippedByteArray;
            }
            else
            {
                oLogUtil.PostMessage("Failed getting incremental update " + UpdateID, "AutoloaderLib.GetSqlToAccessIncrementalUpdateNoChunkedNZipped");
                return false;
            }

            return true;
        }

        //IF NOT  FileInCache then it uses the chunk
        public bool GetSqlToAccessIncrementalUpdateChunkedNZipped(ref byte[] fileChunkNZip, int UpdateID, int ChunkNumber, string CacheFileLocation,
            ref bool FileInCache, bool Base64, out DownloadSources DownloadSource)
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

            Int32 temp = 0;

            // FileInCache and temp are filled by the data access call. DownloadSource is set from
            // temp before the null check, so it is reported even on failure.
            byte[] ZippedByteArray = this.m_oDataAccessModule.GetSqlToAccessIncrementalUpdateChunkNZipFromCacheOrServer(UpdateID,
                this.UpdateServer, this.SessionID, ChunkNumber, CacheFileLocation, ref FileInCache, Base64, ref temp);

            DownloadSource = (DownloadSources)temp;
            if (ZippedByteArray != null)
            {
                fileChunkNZip = ZippedByteArray;
            }
            else
            {
                oLogUtil.PostMessage("Failed getting zip and chunk for incremental update " + UpdateID, "AutoloaderLib.GetSqlToAccessIncrementalUpdateChunkedNZipped");
                return false;
            }

            return true;
        }

        //Used by SQLToAccess, gets the live or cache download of the individual chunks
        public bool GetSqlToAccessChunkedNZipped(ref byte[] fileChunkNZip, string DatabaseName, string TableName, Guid FilterRecord, bool IsInternalUser, 
            string Version, int ChunkNumber, string CacheFileLocation, ref bool FileInCache, bool Base64, out DownloadSources DownloadSource)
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

            Int32 temp = 0;

            // Identifies the data by database, table, internal-user flag, filter record and
            // version, the same values the SQLToAccess chunk count uses, plus the chunk number to
            // fetch.
            byte[] ZippedByteArray = this.m_oDataAccessModule.GetSqlToAccessFileChunkNZipFromCacheOrServer(DatabaseName, TableName, 
                IsInternalUser, FilterRecord, Version, this.UpdateServer, this.SessionID, ChunkNumber, CacheFileLocation, ref FileInCache, Base64, ref temp);

            DownloadSource = (DownloadSources)temp;
            if (ZippedByteArray != null)
            {
                fileChunkNZip = ZippedByteArray;
            }
            else
            {
                // The log names database.table, the filter and the version, so a failing chunk can
                // be tied to its table.
                oLogUtil.PostMessage("Failed getting zip and chunk for database " + DatabaseName + "." + TableName + " Filter: " + FilterRecord.ToString() + 
                    " Version: " + Version, "AutoloaderLib.GetSqlToAccessChunkedNZipped");
                return false;
            }

            return true;
        }

        #endregion

        #endregion

        #endregion
    }
}
