using System;
using System.IO;
using System.Threading;
using System.Xml.XPath;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Cache Related Methods

        /// <summary>
        /// Checks cache for SQL to access data
        /// </summary>
        /// <param name="DbDatabase"></param>
        /// <param name="InternalUser"></param>
        /// <param name="cacheValidationErrors"></param>
        /// <returns></returns>
        private bool CheckCacheForSqlToAccessData(DBStruct DbDatabase, bool InternalUser, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            //first check the database cache
            bool bRetVal = CheckCacheForSqlToAccessData(DbDatabase, new DBTable(), InternalUser, ref cacheValidationErrors);
            // The database-level check runs first. Table checks run only for external users, and
            // only when the database cache already passed.
            if (bRetVal && !InternalUser)
            {
                foreach (DBTable oTbl in DbDatabase.alTables)
                {
                    // Tables with an empty GUID are skipped. An empty GUID makes the single-table
                    // overload validate against the database version, which the first call already
                    // did.
                    if (oTbl.GUID != Guid.Empty)
                    {
                        bRetVal &= CheckCacheForSqlToAccessData(DbDatabase, oTbl, InternalUser, ref cacheValidationErrors);
                    }
                    // The loop stops at the first table whose cache fails, so later tables are not
                    // validated and their errors are not recorded.
                    if (!bRetVal)
                    {
                        break;
                    }
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// checks cache for sql to access data
        /// </summary>
        /// <param name="DbDatabase"></param>
        /// <param name="DbTable"></param>
        /// <param name="InternalUser"></param>
        /// <returns></returns>
        private bool CheckCacheForSqlToAccessData(DBStruct DbDatabase, DBTable DbTable, bool InternalUser, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool bRetVal = false;
            // An empty table GUID marks a database-level check, which uses DBVersion. A
            // table-level check uses the table's NewVersion instead.
            string sDbVersion = DbTable.GUID == Guid.Empty ? DbDatabase.DBVersion : DbTable.NewVersion.ToString();
            int iFileChunkCount = 0;
            bool bAnySuccess;
            // The cache is validated only when the server reports the expected chunk count. On any
            // other return code the method returns false and records no validation errors.
            if (GetTotalFileChunkForSQLToAccess(ref iFileChunkCount, DbDatabase.DBName,
                                                DbTable.TableName, InternalUser, DbTable.GUID, 
                                                sDbVersion, out bAnySuccess) == ZALDETIA.Autoloader.AutoloaderReturnCode.eSuccess)
            {
                // Example: DBName "Sales", table "Orders", external user gives
                // \Centerpoint\Sales<ext>\External\Orders\<guid>. With an empty DBName the
                // database segment is dropped, giving \Centerpoint\External\... .
                string cachePath =
                    @"\Centerpoint\" +
                    ((string.IsNullOrEmpty(DbDatabase.DBName)) ? string.Empty : DbDatabase.DBName +
                        DBFactory.GetDbFileExtension(DBFactory.GetDataProviderType(DbDatabase.DBPath), true) + @"\") +
                        (InternalUser ? "Internal" : "External") + @"\" +
                        ((string.IsNullOrEmpty(DbTable.TableName)) ? string.Empty : DbTable.TableName + @"\") +
                        DbTable.GUID.ToString();

                // The conditional covers the whole rest of the expression. An empty DBName gives
                // an empty prefix even when a table name is set. Example: "Sales" and "Orders"
                // give "Sales.Orders.zip.", and "Sales" alone gives "Sales.zip.".
                string cacheFilePrefix =
                    (string.IsNullOrEmpty(DbDatabase.DBName)) ? string.Empty : DbDatabase.DBName +
                        ((string.IsNullOrEmpty(DbTable.TableName)) ? string.Empty : "." + DbTable.TableName) + ".zip.";

                //Validate the cache directory. (check the file count, total file chunk size, and make sure the file names are correct)
                System.Collections.Generic.List<string> invalidCacheReasons = new System.Collections.Generic.List<string>();
                bRetVal = (m_oDataAccessModule.IsCacheDataValid(cachePath, cacheFilePrefix, iFileChunkCount, sDbVersion, new Int64?(), ref invalidCacheReasons) == ZALDETIA.Autoloader.AutoloaderCacheCode.eSuccess);

                // Reasons are copied into the error list only when the caller supplied one. A null
                // list means the check still runs but is silent.
                if (cacheValidationErrors != null && invalidCacheReasons.Count > 0)
                {
                    foreach (string invalidCacheReason in invalidCacheReasons)
                    {
                        ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecord validationError
                            = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                        cacheValidationErrors.RecordUpdateError(validationError, invalidCacheReason);
                    }
                }
            }
            return bRetVal;
        }
        
        /// <summary>
        /// gets the local path for a brand cache
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <param name="BrandName"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <returns></returns>
        private string GetBrandCachePath(int PKVersion, string BrandName, string ConfiguratorPath)
        {
            string sBrandCachePath = string.Empty;

            sBrandCachePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString();
            if (!string.IsNullOrEmpty(BrandName))
            {
                sBrandCachePath += @"\" + BrandName;
            }
            return sBrandCachePath;
        }

        /// <summary>
        /// gets the cache path for the unzipped brand cache
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <param name="BrandName"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <returns></returns>
        private string GetBrandCacheUnzippedPath(int PKVersion, string BrandName, string ConfiguratorPath)
        {
            string sBrandCachePath = string.Empty;

            sBrandCachePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString() + @".unzipped";
            if (!string.IsNullOrEmpty(BrandName))
            {
                sBrandCachePath += @"\" + BrandName;
            }
            return sBrandCachePath;
        }

        /// <summary>
        /// gets the brand cache path for the patch files
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <param name="BrandName"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <returns></returns>
        private string GetBrandCachePatchPath(int PKVersion, string BrandName, string ConfiguratorPath)
        {
            string sBrandCachePath = string.Empty;

            sBrandCachePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString() + @".patch";
            if (!string.IsNullOrEmpty(BrandName))
            {
                sBrandCachePath += @"\" + BrandName;
            }
            return sBrandCachePath;
        }

        /// <summary>
        /// checks the cache for PK data
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <param name="ConfiguratorVersion"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <param name="UserID"></param>
        /// <param name="CheckCacheEvenIfPresentOnLocalMachine"></param>
        /// <returns></returns>
        private bool CheckCacheForPkData(int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, Guid UserID, bool CheckCacheEvenIfPresentOnLocalMachine)
        {
            bool bRetVal = false;
            bool bInvalidCache = false;
            PKBrandDependenciesList listOfPKs;
            // The requested PK is added when the related-version lookup did not return it. This
            // makes sure the requested PK itself is always checked.
            if (GetAllRelatedVersions3(new int[] { PKVersion }, out listOfPKs, false))
            {
                if (listOfPKs.GetPKBrandDependencies(PKVersion) == null)
                {
                    PKBrandDependencies newPKEntry = new PKBrandDependencies(PKVersion);
                    listOfPKs.Add(newPKEntry);
                }

                foreach (PKBrandDependencies pk in listOfPKs)
                {
                    int tmpPKVersion = pk.PKVersion;
                    BrandVersionList lstBrandVersions = new BrandVersionList();
                    bRetVal = GetBrandVersions(ref lstBrandVersions, ConfiguratorID, tmpPKVersion, UserID);
                    if (!bRetVal)
                    {
                        break;
                    }
                    else
                    {
                        //Now check if the PK is present on the local machine
                        System.Collections.Generic.List<int> lstDependentBrands = null; 
                        // Dependent brands apply only to related PKs. For the requested PK the
                        // list stays null, so no brand filter is applied.
                        if (tmpPKVersion != PKVersion)
                        {
                            lstDependentBrands = listOfPKs.GetPKBrandDependencies(tmpPKVersion).Brands;
                        }

                        BrandVersionList isTSPresentOnLocal = new BrandVersionList();

                        // The cache is validated only when the PK is not found locally and the
                        // caller did not set the flag. Otherwise this PK is passed over with
                        // bRetVal still true.
                        if (!IsPKExist(ConfiguratorPath, tmpPKVersion, lstBrandVersions, out isTSPresentOnLocal, lstDependentBrands)
                             && !CheckCacheEvenIfPresentOnLocalMachine)
                        {
                            int iFileChunkCount = 0;
                            string sFileChunkFormat = string.Empty;
                            string sLocalCachePath = string.Empty;
                            string sCachePrefix = string.Empty;
                            System.Collections.Generic.List<int> lstBrandIDs = null;
                            //Get the list of brands which are present on disk. We need to pass this list as GetTotal brand should not count
                            //files from these brands as they are already present on disk.
                            if (isTSPresentOnLocal == null)
                            {
                                //If no brands present for PK, then we have to consider only the used brands.
                                lstBrandIDs = lstDependentBrands;
                            }
                            else
                            {
                                lstBrandIDs = new System.Collections.Generic.List<int>();
                                foreach (BrandVersion oBranch in isTSPresentOnLocal)
                                {
                                    lstBrandIDs.Add(oBranch.BrandID);
                                }
                            }

                            foreach (BrandVersion lstBrand in GetAccessibleBrandVersions(lstBrandVersions, (lstBrandIDs != null), lstBrandIDs))
                            {
                                // Only brands whose PK version is the PK being examined are
                                // validated here.
                                if (lstBrand.BrandPKVersion == tmpPKVersion)
                                {
                                    sFileChunkFormat = string.Empty;

                                    //ensure that the PK Manifest file is at the latest - regardless. Actually, might mor sense to use
                                    //MD5 hash til we clean out the manifest builders not to write in each time anymore
                                    string sDownloadRootPath = @"\Centerpoint\" + ConfiguratorPath;
                                    bRetVal = GetZippedPKManifest(ref sFileChunkFormat, ConfiguratorVersion, tmpPKVersion, lstBrand.BrandName, out sCachePrefix, out sLocalCachePath, sDownloadRootPath);
                                    if (!bRetVal)
                                    {
                                        break;
                                    }

                                    // The count is reset for each brand so that a manifest without
                                    // chunks does not reuse the previous brand's count.
                                    iFileChunkCount = 0;
                                    string sFileChunkName = string.Empty;
                                    System.Xml.XmlDocument oFileChunkData = new System.Xml.XmlDocument();
                                    oFileChunkData.XmlResolver = null;
                                    oFileChunkData.LoadXml(sFileChunkFormat);
                                    if (oFileChunkData.DocumentElement != null)
                                    {
                                        System.Xml.XmlNodeList oFileChunks = oFileChunkData.DocumentElement.SelectNodes("file");
                                        if (oFileChunks != null)
                                        {
                                            iFileChunkCount = oFileChunks.Count;
                                            System.Xml.XmlNode oFileChunkNameNode = oFileChunks.Count > 0 ? oFileChunks[0].Attributes.GetNamedItem("name") : null;
                                            if (oFileChunkNameNode != null)
                                                sFileChunkName = oFileChunkNameNode.Value;
                                        }
                                    }
                                    if (iFileChunkCount > 0)
                                    {
                                        //Get the server zip file format.
                                        sFileChunkName = sFileChunkName.Substring(sFileChunkName.LastIndexOf("\\") + 1);
                                        sFileChunkName = sFileChunkName.Substring(0, sFileChunkName.LastIndexOf(".") + 1);
                                        
                                        //Form the cache directory path
                                        sLocalCachePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + tmpPKVersion.ToString(); 
                                        if (!string.IsNullOrEmpty(lstBrand.BrandName))
                                        {
                                            sLocalCachePath += @"\" + lstBrand.BrandName;
                                        }
                                        string sFileName;
                                        if (!string.IsNullOrEmpty(lstBrand.BrandName))
                                        {
                                            sFileName = "-1";
                                        }
                                        else
                                        {
                                            sFileName = tmpPKVersion.ToString();
                                        }

                                        System.Collections.Generic.List<string> invalidCacheReasons = new System.Collections.Generic.List<string>();
                                        //Validate the cache directory. (check the file count, total file chunk size, and make sure the file names are correct)
                                        bInvalidCache |= (m_oDataAccessModule.IsCacheDataValid(sLocalCachePath, sFileChunkName, iFileChunkCount, sFileName, new Int64?(), ref invalidCacheReasons) == ZALDETIA.Autoloader.AutoloaderCacheCode.eSuccess) ? false : true;
                                    }
                                }
                            }
                            // The loop stops at the first PK that fails either to fetch its
                            // manifest or to pass validation.
                            if (!bRetVal || bInvalidCache)
                            {
                                break;
                            }
                        }
                    }
                }
            }

            return (bRetVal && !bInvalidCache);
        }
        
        
        /// <summary>
        /// checks the cache for PK data
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <param name="ConfiguratorVersion"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <param name="UserID"></param>
        /// <param name="CheckCacheEvenIfPresentOnLocalMachine"></param>
        /// <param name="BrandIDToCheck"></param>
        /// <returns></returns>
        private bool CheckCacheForPkDataNew(int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, 
                                            Guid UserID, bool CheckCacheEvenIfPresentOnLocalMachine, 
                                            int BrandIDToCheck, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool bRetVal = false;
            bool bBrandVersionsRetrieved = false;

            // Created lazily and never cleared here. Entries accumulate across calls, including
            // the recursive calls made for patch chains, and the final result is computed from the
            // whole list.
            if (this.CachePKVersionsNeeded == null)
            {
                this.CachePKVersionsNeeded = new CachePKVersionList();
            }

            PKBrandDependenciesList listOfPKs;
            if (GetAllRelatedVersions3(new int[] { PKVersion }, out listOfPKs, false))
            {
                if (listOfPKs.GetPKBrandDependencies(PKVersion) == null)
                {
                    PKBrandDependencies newPKEntry = new PKBrandDependencies(PKVersion);
                    listOfPKs.Add(newPKEntry);
                }

                foreach (PKBrandDependencies pk in listOfPKs)
                {
                    int tmpPKVersion = pk.PKVersion;
                    BrandVersionList lstBrandVersions = new BrandVersionList();
                    bBrandVersionsRetrieved = GetBrandVersions(ref lstBrandVersions, ConfiguratorID, tmpPKVersion, UserID);
                    if (!bBrandVersionsRetrieved)
                    {
                        break;
                    }
                    else
                    {
                        //Now check if the PK is present on the local machine
                        System.Collections.Generic.List<int> lstDependentBrands = null;
                        if (tmpPKVersion != PKVersion)
                        {
                            lstDependentBrands = listOfPKs.GetPKBrandDependencies(tmpPKVersion).Brands;
                        }

                        BrandVersionList isTSPresentOnLocal = new BrandVersionList();

                        // A PK that is present locally, or any PK when the flag is set, counts as
                        // satisfied and is not validated.
                        if (IsPKExist(ConfiguratorPath, tmpPKVersion, lstBrandVersions, out isTSPresentOnLocal, lstDependentBrands)
                             || CheckCacheEvenIfPresentOnLocalMachine)
                        {
                            //if the PK is present on local, then do not validate the cache
                            bRetVal = true;

                            //PK is present on local machine for this autoloaderlib session so don't do a validation
                            continue;
                        }

                        System.Collections.Generic.List<int> lstBrandIDs = null;
                        //Get the list of brands which are present on disk. We need to pass this list as GetTotal brand should not count
                        //files from these brands as they are already present on disk.
                        if (isTSPresentOnLocal == null)
                        {
                            //If no brands present for PK, then we have to consider only the used brands.
                            lstBrandIDs = lstDependentBrands;
                        }
                        else
                        {
                            lstBrandIDs = new System.Collections.Generic.List<int>();
                            foreach (BrandVersion oBranch in isTSPresentOnLocal)
                            {
                                lstBrandIDs.Add(oBranch.BrandID);
                            }
                        }

                        //get all of the brand names so we're not skipping whole brands if we previously found a PK present locally or other bug?
                        System.Collections.Generic.List<string> allBrandNames = new System.Collections.Generic.List<string>();
                        // Names from all brands are collected, not only accessible ones. The
                        // unzipped check can then skip other brands' directories when the default
                        // brand is used.
                        foreach (BrandVersion brand in lstBrandVersions)
                        {
                            if (brand.BrandName != string.Empty)
                            {
                                allBrandNames.Add(brand.BrandName);
                            }
                        }
                       
                        // Preset to true so that a PK with no matching brands does not fail the
                        // loop.
                        bRetVal = true;
                        foreach (BrandVersion lstBrand in GetAccessibleBrandVersions(lstBrandVersions, (lstBrandIDs != null), lstBrandIDs))
                        {
                            //if we're only checking the cache for a specific brand, then skip the rest
                            if (BrandIDToCheck != -1 && lstBrand.BrandID != BrandIDToCheck)
                            {
                                continue;
                            }

                            // Only brands whose brand PK version equals their PK version get an
                            // entry in CachePKVersionsNeeded.
                            if (lstBrand.BrandPKVersion == lstBrand.PKVersion)
                            {
                                CachePKVersion cachePKVersion = new CachePKVersion();

                                //get the latest manifest files
                                cachePKVersion.BrandVersionInfo = lstBrand.Clone();
                                // Fallback order is unzipped cache, then zipped cache, then patch
                                // cache. PKLocation ends as the first one that validates, or None.
                                cachePKVersion.PKLocation = PKCacheLocationType.FullPKCache; 

                                //ensure that the cached, unzipped PK Manifest file is at the latest 
                                bRetVal = ValidateUnzippedBrandCache(lstBrand, tmpPKVersion, ConfiguratorVersion, ConfiguratorPath, allBrandNames, ref cacheValidationErrors);
                                if (!bRetVal)
                                {
                                    //if we can't use the full unzipped pk cache, then try the zipped cache
                                    cachePKVersion.PKLocation = PKCacheLocationType.FullPKZipCache;

                                    bRetVal = ValidateBrandCache(lstBrand, tmpPKVersion, ConfiguratorVersion, ConfiguratorPath, false, ref cacheValidationErrors);
                                    if (!bRetVal)
                                    {
                                        //if we can't use the full unzipped or zipped caches, look to the patch cache
                                        cachePKVersion.PKLocation = PKCacheLocationType.PatchCache;
                                        //ensure that the PK Manifest file is at the latest - regardless. Actually, might mor sense to use
                                        //MD5 hash til we clean out the manifest builders not to write in each time anymore
                                        bRetVal = ValidateBrandCache(lstBrand, tmpPKVersion, ConfiguratorVersion, ConfiguratorPath, true, ref cacheValidationErrors);
                                        if (bRetVal)
                                        {
                                            //check caches needed for all prior pks in the patch chain for validation too
                                            bRetVal = CheckCacheForPkDataNew(lstBrand.BinaryDiffVersion, ConfiguratorVersion, ConfiguratorPath, UserID, false, lstBrand.BrandID, ref cacheValidationErrors);
                                        }
                                        if (!bRetVal)
                                        {
                                            //we need the full, unzipped, or zipped versions of this PK, so record that and continue to check all brand IDs
                                            cachePKVersion.PKLocation = PKCacheLocationType.None;
                                        }
                                    }
                                }

                                //add this cache to our list of cache locations and validation results
                                this.CachePKVersionsNeeded.Add(cachePKVersion);
                            }
                        }

                        //if everything is not valid, then we can't continue evaluating the cache for all related PKs
                        if (!bRetVal)
                        {
                            break;
                        }
                    } 
                }
            }

            //with all brandIDs checked for each PK, let's figure out if for each brand, we have sufficient cache for this PK
            bRetVal = this.CachePKVersionsNeeded.AreAllCacheVersionsLocated(ref cacheValidationErrors);

            // Returns false when brand versions could not be retrieved, even if the accumulated
            // list reports all caches as located.
            return bBrandVersionsRetrieved && bRetVal;
        }

        /// <summary>
        /// validates the brand cache - used only to fix the single zip path
        /// </summary>
        /// <param name="Brand"></param>
        /// <param name="PKVersion"></param>
        /// <param name="ConfiguratorVersion"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <param name="bCheckPatchFiles"></param>
        /// <returns></returns>
        private bool ValidateBrandCache(BrandVersion Brand, int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, bool bCheckPatchFiles, 
                                        ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool bValidCache = true;
            string cacheFilePrefix = string.Empty;
            string sLocalCachePath = string.Empty;
            string sManualManifest = string.Empty;
            string sManualPatchManifest = string.Empty;
            string sRootDownloadPath = @"\Centerpoint\" + ConfiguratorPath;

            // A brand built on a different PK version cannot be served from this PK's cache, so
            // validation is rejected before the manifest is fetched.
            if (Brand.BrandPKVersion != PKVersion)
            {
                return false;
            }

            //ensure that the PK Manifest file is at the latest - regardless. Actually, might mor sense to use
            //MD5 hash til we clean out the manifest builders not to write in each time anymore
            string sFileChunkFormat = string.Empty;
            bool bRetVal = GetZippedPKManifest(ref sFileChunkFormat, ConfiguratorVersion, PKVersion, Brand.BrandName, out cacheFilePrefix, out sLocalCachePath, sRootDownloadPath, out sManualManifest, out sManualPatchManifest, ref cacheValidationErrors);
            if (!bRetVal)
            {
                return false;
            }

            //Check if this manifest has a manual section and handle that.
            bValidCache = ValidateBrandCache(Brand, PKVersion, ConfiguratorVersion, ConfiguratorPath, bCheckPatchFiles, ref cacheValidationErrors, true,
                sManualPatchManifest, cacheFilePrefix, sManualManifest, sFileChunkFormat);

            //Validate the required files for this connfigurator version.
            if (!bValidCache)
            {
              bValidCache =   ValidateBrandCache(Brand, PKVersion, ConfiguratorVersion, ConfiguratorPath, bCheckPatchFiles, ref cacheValidationErrors, false,
                                            sManualPatchManifest, cacheFilePrefix, sManualManifest, sFileChunkFormat);
            }
          
            return bValidCache;
        }//end of function ValidateBrandCache
        
        /// <summary>
        /// validates the brand cache
        /// </summary>
        /// <param name="Brand"></param>
        /// <param name="PKVersion"></param>
        /// <param name="ConfiguratorVersion"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <param name="bCheckPatchFiles"></param>
        /// <param name="bHandleManualFiles"></param>
        /// <param name="sPKManualPatchManifest"></param>
        /// <param name="sPatchManifest"></param>
        /// <param name="sPKManualManifest"></param>
        /// <param name="sPkManifest"></param>
        /// <returns></returns>
        private bool ValidateBrandCache(BrandVersion Brand, int PKVersion, int ConfiguratorVersion, string ConfiguratorPath,
            bool bCheckPatchFiles, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors, bool bHandleManualFiles, string sPKManualPatchManifest,
            string sPatchManifest, string sPKManualManifest, string sPkManifest)
        {
            bool bValidCache = false;
            string cacheFilePrefix = string.Empty;
            int iFileChunkCount = 0;
            Int64? fileChunkSize = null;

            //Get the manifest information, depending if we are checking the patch files and if we are doing the manual section.
            if (bCheckPatchFiles)
            {
                if (bHandleManualFiles)
                {
                    iFileChunkCount = GetManifestFileCount(sPKManualPatchManifest, out cacheFilePrefix, out fileChunkSize);
                }
                else
                {
                    iFileChunkCount = GetManifestFileCount(sPatchManifest, out cacheFilePrefix, out fileChunkSize);
                }
            }
            else
            {
                if (bHandleManualFiles)
                {
                    iFileChunkCount = GetManifestFileCount(sPKManualManifest, out cacheFilePrefix, out fileChunkSize);
                }
                else
                {
                    iFileChunkCount = GetManifestFileCount(sPkManifest, out cacheFilePrefix, out fileChunkSize);
                }
            }


            // An empty or missing manifest gives a count of 0. The method then returns false
            // without recording any reason.
            if (iFileChunkCount > 0)
            {
                //Get the server zip file format.
                cacheFilePrefix = cacheFilePrefix.Substring(cacheFilePrefix.LastIndexOf(@"\") + 1);
                cacheFilePrefix = cacheFilePrefix.Substring(0, cacheFilePrefix.LastIndexOf(".") + 1);

                //Form the cache directory path
                string sLocalCachePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString();
                if (bCheckPatchFiles)
                {
                    sLocalCachePath += @".patch";
                }
                if (bHandleManualFiles)
                {
                    sLocalCachePath += @".manual";
                }
                if (!string.IsNullOrEmpty(Brand.BrandName))
                {
                    sLocalCachePath += @"\" + Brand.BrandName;
                }

                string sFileName;
                if (!string.IsNullOrEmpty(Brand.BrandName))
                {
                    sFileName = "-1";
                }
                else
                {
                    sFileName = PKVersion.ToString();
                }

                System.Collections.Generic.List<string> invalidCacheReasons = new System.Collections.Generic.List<string>();
                //Validate the cache directory. (check the file count, total file chunk size, and make sure the file names are correct)
                if (m_oDataAccessModule.IsCacheDataValid(sLocalCachePath, cacheFilePrefix, iFileChunkCount, sFileName, fileChunkSize, ref invalidCacheReasons, false, !bHandleManualFiles) == ZALDETIA.Autoloader.AutoloaderCacheCode.eSuccess)
                {
                    bValidCache = true;
                }

                if (cacheValidationErrors != null && invalidCacheReasons.Count > 0)
                {
                    foreach (string invalidCacheReason in invalidCacheReasons)
                    {
                        ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecord validationError
                            = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                        //record which PK/Brand caused the validation error
                        validationError.PKVersion = PKVersion;
                        validationError.PKBrands = Brand.BrandName;
                        cacheValidationErrors.RecordUpdateError(validationError, invalidCacheReason);
                    }
                }
            }

            return bValidCache;
        }//end of function ValidateBrandCache
        /// <summary>
        /// validates the unzipped brand cache
        /// </summary>
        /// <param name="Brand"></param>
        /// <param name="PKVersion"></param>
        /// <param name="ConfiguratorVersion"></param>
        /// <param name="ConfiguratorPath"></param>
        /// <param name="BrandNamesToSkip"></param>
        /// <returns></returns>
        private bool ValidateUnzippedBrandCache(BrandVersion Brand, int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, 
            System.Collections.Generic.List<string> BrandNamesToSkip, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool bValidCache = false;
            int iFileChunkCount = 0;
            string sFileChunkName = string.Empty;
            string cacheFileFormat = string.Empty;
            string sLocalCachePath = string.Empty;
            string sManualManifest = string.Empty;
            string sManualPatchManifest = string.Empty;
            string sFileChunkFormat = string.Empty;
            Int64? fileChunkSize = null;

            //The name of the BrandNamesToSkip will be used as is to find the directories/files. Consider an example where a brand say BrandA
            //has added a directory named BRANDX and has put files in it. The PK assigned to the brand contains this directory. We want to skip
            //checking these files since these are for other brands.
            //For a default brand none of the brand value are prepended here. So why are we simply skipping checking any directory starting with "BRAND".
            //This could force extra files to be downloaded. To avoid this, we don't skip checking the files if the configurator has a brand. We only
            //skip checking for other brands if the configurator doesn't have a brand (i.e. uses default brand).
            if (Brand.BrandName != string.Empty)
            {
                // Per the comment above, the skip list applies only to the default (unnamed)
                // brand. A named brand checks every directory.
                BrandNamesToSkip = null;
            }
            if (Brand.BrandPKVersion != PKVersion)
            {
                return false;
            }
            //ensure that the PK Manifest file is at the latest - regardless. Actually, might mor sense to use
            //MD5 hash til we clean out the manifest builders not to write in each time anymore
            string u1PathRootDownloadPath = @"\Centerpoint\" + ConfiguratorPath;

            // When patch files are not in use the manifest is never fetched. cacheFileFormat then
            // stays empty and the unzipped cache is reported invalid.
            if (UsePKPatchFiles && !GetZippedPKManifest(ref sFileChunkFormat, ConfiguratorVersion, PKVersion, Brand.BrandName, out cacheFileFormat, out sLocalCachePath, u1PathRootDownloadPath, out sManualPatchManifest, out sManualManifest, ref cacheValidationErrors))
            {
                return false;
            }

            //Validate the unzipped directory.
            if (cacheFileFormat != string.Empty)
            {
                iFileChunkCount = GetManifestFileCount(cacheFileFormat, out sFileChunkName, out fileChunkSize);
                if (iFileChunkCount > 0)
                {
                    // Only the count and total size from the manifest are used. The unzipped
                    // directory is checked without any chunk-name prefix.
                    sFileChunkName = string.Empty;
                    //Form the cache directory path
                    string sPath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString() + ".unzipped";
                    if (!string.IsNullOrEmpty(Brand.BrandName))
                    {
                        sPath += @"\" + Brand.BrandName;
                    }

                    string sFileName;
                    if (!string.IsNullOrEmpty(Brand.BrandName))
                    {
                        sFileName = "-1";
                    }
                    else
                    {
                        sFileName = PKVersion.ToString();
                    }

                    System.Collections.Generic.List<string> invalidCacheReasons = new System.Collections.Generic.List<string>();
                    //Validate the unzipped cache directory. (check the file count, total file chunk size)
                    if (m_oDataAccessModule.IsUnzippedCacheDataValid(sPath, iFileChunkCount, BrandNamesToSkip, fileChunkSize, ref invalidCacheReasons) == ZALDETIA.Autoloader.AutoloaderCacheCode.eSuccess)
                    {
                        bValidCache = true;
                    }

                    if (cacheValidationErrors != null && invalidCacheReasons.Count > 0)
                    {
                        foreach (string invalidCacheReason in invalidCacheReasons)
                        {
                            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecord validationError
                                = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                            //record which PK/Brand caused the validation error
                            validationError.PKVersion = PKVersion;
                            validationError.PKBrands = Brand.BrandName;
                            cacheValidationErrors.RecordUpdateError(validationError, invalidCacheReason);
                        }
                    }
                }
            }
            return bValidCache;
        }//end of function ValidateUnzippedBrandCache
        #endregion

        #region Manifest Validation

        /// <summary>
        /// returns the manifest file count
        /// </summary>
        /// <param name="sManifestFileData"></param>
        /// <param name="CacheFileFormat"></param>
        /// <param name="fileChunkSize"></param>
        /// <returns></returns>
        private int GetManifestFileCount(string sManifestFileData, out string CacheFileFormat, out Int64? fileChunkSize)
        {
            int iFileChunkCount = 0;
            CacheFileFormat = string.Empty;
            fileChunkSize = null;

            // An empty string yields a count of 0, a blank format and a null size.
            if (sManifestFileData != string.Empty)
            {
                System.Xml.XmlDocument oFileChunkData = new System.Xml.XmlDocument();
                oFileChunkData.XmlResolver = null;
                oFileChunkData.LoadXml(sManifestFileData);
                if (oFileChunkData.DocumentElement != null)
                {
                    System.Xml.XmlNodeList oFileChunks = oFileChunkData.DocumentElement.SelectNodes("file");
                    if (oFileChunks != null)
                    {
                        iFileChunkCount = oFileChunks.Count;
                        System.Xml.XmlNode oFileChunkNameNode = oFileChunks.Count > 0 ? oFileChunks[0].Attributes.GetNamedItem("name") : null;
                        if (oFileChunkNameNode != null)
                            CacheFileFormat = oFileChunkNameNode.Value;

                        //compute the total
                        if (DoValidateCacheTotalFileSize())
                        {
                            foreach (System.Xml.XmlNode oChunk in oFileChunks)
                            {
                                // Sums the filesize attribute of every chunk. For example, chunks
                                // of 100, 200 and 300 give 600. A chunk without a parsable
                                // filesize makes long.Parse throw.
                                fileChunkSize = (fileChunkSize.HasValue ? (fileChunkSize.GetValueOrDefault() + long.Parse(oChunk.Attributes["filesize"].Value.ToString())) : long.Parse(oChunk.Attributes["filesize"].Value.ToString()));
                            }
                        }
                    }
                }
            }
            return iFileChunkCount;
        }

        /// <summary>
        /// test the string to see if there is corruption (see defect 15113)
        /// </summary>
        /// <param name="pkManifest">pk manifest file data as a string</param>
        /// <param name="name">file name</param>
        /// <param name="type">indicates if it is a manual, patch or normal file</param>
        /// <returns>corruption test result</returns>
        private string CheckPKManifestCorruption(string pkManifest, string name, PKManifestFileType type)
        {
            string retVal = string.Empty;
            // Example message: "The patch pk manifest file X is corrupt. The file was empty." An
            // empty return value means no corruption was detected.
            string start = "The ";
            if (type == PKManifestFileType.PatchFiles)
            {
                start = "The patch ";
            }
            else if (type == PKManifestFileType.UnzippedFiles)
            {
                start = "The unzipped "; 
            }
            else if (type == PKManifestFileType.Manual)
            {
                start = "The manual ";
            }
            else if (type == PKManifestFileType.PatchManual)
            {
                start = "The manual patch ";
            }
            start = start + "pk manifest file " + name + " is corrupt. ";
            // Only XmlException is caught. Any other exception, such as one from a null manifest,
            // reaches the caller.
            try
            {
                string temp = pkManifest.Trim();
                if (string.IsNullOrEmpty(temp))
                {
                    retVal = start + "The file was empty.";
                }
                else if (!temp.StartsWith("<"))
                {
                    retVal = start + "It does not begin with \"<\".";
                }
                else if (!temp.EndsWith(">"))
                {
                    retVal = start + "It does not end with \">\".";
                }
                else
                {
                    // The document is loaded only to surface parse errors. Its content is
                    // discarded.
                    System.Xml.XmlDocument oFileChunkData = new System.Xml.XmlDocument();
                    oFileChunkData.XmlResolver = null;
                    oFileChunkData.LoadXml(pkManifest);
                }
            }
            catch (System.Xml.XmlException exc)
            { 
                retVal = start + "The following error occurred: " + exc.Message + Environment.NewLine + exc.StackTrace;
            }
            return retVal;
        }

        /// <summary>
        /// checks that the files listed in the manifest exist in the cache path
        /// </summary>
        /// <param name="sManifestFileData"></param>
        /// <param name="sCacheFilePath"></param>
        /// <returns></returns>
        private bool ValidateManifestFiles(string sManifestFileData, string sCacheFilePath)
        {
            bool bValidCache = true;
            System.Xml.XmlDocument oFileChunkData = new System.Xml.XmlDocument();
            oFileChunkData.XmlResolver = null;
            oFileChunkData.LoadXml(sManifestFileData);
            if (oFileChunkData.DocumentElement != null)
            {
                System.Xml.XmlNodeList oFileChunks = oFileChunkData.DocumentElement.SelectNodes("file");
                if (oFileChunks != null)
                {
                    foreach (System.Xml.XmlNode oFileChunk in oFileChunks)
                    {
                        // Entries without a name attribute are ignored rather than failing the
                        // check.
                        System.Xml.XmlNode oFileChunkNameNode = oFileChunk.Attributes.GetNamedItem("name");
                        if (oFileChunkNameNode != null)
                        {
                            string sFile = sCacheFilePath + @"\" + oFileChunkNameNode.Value;
                            System.IO.FileInfo oFileInfo = new System.IO.FileInfo(sFile);
                            if (!oFileInfo.Exists)
                            {
                                // The check stops at the first missing file. A manifest with no
                                // file entries passes.
                                bValidCache = false;
                                break;
                            }
                        }
                    }
                }
            }
            return bValidCache;
        }//end of function ValidateManifestFiles

        #endregion
        #region Terminal Server Related Methods

        /// <summary>
        /// Parse Terminal Server Paths Config
        /// </summary>
        private void ParseTerminalServicePathsConfig()
        {
            // Parse config file to get exe path and db path.
            string sPath = typeof(AutoloaderLib).Assembly.Location;
            // Keeps the assembly's directory without a trailing backslash.
            // TerminalServerPathsConfig is appended directly, so it must start with one.
            sPath = sPath.Substring(0, sPath.LastIndexOf(@"\"));
            sPath += TerminalServerPathsConfig;
            if (System.IO.File.Exists(sPath))
            {
                System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
                oXmlDoc.XmlResolver = null;
                oXmlDoc.Load(sPath);
                System.Xml.XmlNode oRoot = oXmlDoc.DocumentElement;
                foreach (System.Xml.XmlNode oChild in oRoot.ChildNodes)
                {
                    // Element names are matched case-insensitively and with whitespace trimmed. If
                    // a name repeats, the last occurrence wins.
                    if (oChild.Name.ToLower().Trim() == "tsdatabasepath")
                    {
                        m_sTerminalServerDatabaseDirectory = oChild.InnerText;
                        // Each user gets a subdirectory under the configured database path when
                        // USERNAME is set.
                        string sUserName = Environment.GetEnvironmentVariable("USERNAME");
                        if (sUserName != null && sUserName.Length > 0)
                        {
                            m_sTerminalServerDatabaseDirectory = System.IO.Path.Combine(m_sTerminalServerDatabaseDirectory, sUserName);
                        }
                        // Only one trailing backslash is removed. This covers a configured value
                        // that ends in a backslash when USERNAME is unset.
                        if (m_sTerminalServerDatabaseDirectory.EndsWith(@"\"))
                        {
                            m_sTerminalServerDatabaseDirectory = m_sTerminalServerDatabaseDirectory.Substring(0, m_sTerminalServerDatabaseDirectory.LastIndexOf(@"\"));
                        }
                    }
                    else if (oChild.Name.ToLower().Trim() == "portfilespath")
                    {
                        m_sPortsFileDirectory = oChild.InnerText;
                    }
                    else if (oChild.Name.ToLower().Trim() == "minutesfromwarningtoshutdown")
                    {
                        // An unparsable value sets the field to 0 or false, because TryParse
                        // writes its default on failure.
                        int.TryParse(oChild.InnerText, out m_iMinutesFromWarningToShutdownForTS);
                    }
                    else if (oChild.Name.ToLower().Trim() == "forcetsshutdown")
                    {
                        bool.TryParse( oChild.InnerText, out m_bForceTerminalServicesShutdown);
                    }
                    else if (oChild.Name.ToLower().Trim() == "emailserver")
                    {
                        m_sEmailServer = oChild.InnerText;
                    }
                    else if (oChild.Name.ToLower().Trim() == "emailfrom")
                    {
                        m_sEmailFrom = oChild.InnerText;
                    }
                    else if (oChild.Name.ToLower().Trim() == "emailto")
                    {
                        m_sEmailTo = oChild.InnerText;
                    }
                }
            }
        }
        #endregion
        #region Local Manifest Functions


        /// <summary>
        /// generates exclusion lists for the local manifest directory
        /// </summary>
        /// <param name="RootPath"></param>
        /// <param name="lExcludedDirectories"></param>
        /// <param name="lExcludedFiles"></param>
        private void GenerateExclusionListsForLocalManifest(string RootPath, 
            ref System.Collections.Generic.List<string> lExcludedDirectories,
            ref System.Collections.Generic.List<string> lExcludedFiles)
        {

            // Guarantees exactly one separator between the root and each relative entry.
            string sActualRootPath = ( RootPath.EndsWith("\\") ) ? RootPath : RootPath + @"\";
            
            // Handle the excluded directories
            for (int i = 0; i < m_lstExcludedLocalManifestDirectories.Count; i++)
            {
                // A leading backslash on the entry is stripped so the path does not get a doubled
                // separator. Only the root part is uppercased here.
                string sActualPath = sActualRootPath.ToUpper() + (( m_lstExcludedLocalManifestDirectories[i].StartsWith(@"\") ) ? m_lstExcludedLocalManifestDirectories[i].TrimStart(new char[] { '\\' }) : m_lstExcludedLocalManifestDirectories[i]);
                sActualPath = sActualPath.TrimEnd(new char[] { '\\' }); // Make sure that it doesn't end with a backslash (meaning that directory exists)
                // Only entries that exist on disk are kept, and duplicates are not added twice.
                if (System.IO.Directory.Exists(sActualPath))
                {
                    if(!lExcludedDirectories.Contains(sActualPath))
                        lExcludedDirectories.Add(sActualPath);
                }

            }

            // Handle the excluded files
            for (int i = 0; i < m_lstExcludedLocalManifestFiles.Count; i++)
            {
                string sActualFilePath = sActualRootPath.ToUpper() + ((m_lstExcludedLocalManifestFiles[i].StartsWith(@"\")) ? m_lstExcludedLocalManifestFiles[i].TrimStart(new char[] { '\\' }) : m_lstExcludedLocalManifestFiles[i]);
                sActualFilePath = sActualFilePath.TrimEnd(new char[] { '\\' }); // Make sure that it doesn't end with a backslash (meaning that file exists)
                if (System.IO.File.Exists(sActualFilePath))
                {
                    if (!lExcludedFiles.Contains(sActualFilePath))
                        lExcludedFiles.Add(sActualFilePath);
                }

            }
        }


        /// <summary>
        /// does a local file check (do we need to have this2)
        /// </summary>
        /// <param name="ServerFile"></param>
        /// <param name="w"></param>
        /// <param name="LocalRootPath"></param>
        /// <param name="lExcludedDirectories"></param>
        /// <param name="lExcludedFiles"></param>
        private void LocalFileCheck(string ServerFile, System.Xml.XmlWriter w, string LocalRootPath,
                                            System.Collections.Generic.List<string> lExcludedDirectories,
                                            System.Collections.Generic.List<string> lExcludedFiles)
        {
            string sFilePath;
            string sHashValue;
            int iFileSize;
            System.IO.FileInfo oFile = new FileInfo( LocalRootPath + ServerFile );
            if (!oFile.Exists)
                return;

            System.IO.DirectoryInfo oSubDir = oFile.Directory;

            // Skip save files folder
            if (oSubDir.FullName.EndsWith(@"\save", true,Thread.CurrentThread.CurrentCulture))
                return;

            // Check to see if the file/folder should be skipped
            foreach (string skipDir in lExcludedDirectories)
            {
                // The comparison uses the uppercased full name. Entries in the list must therefore
                // be fully uppercase to match.
                if (oSubDir.FullName.ToUpper().Equals(skipDir))
                    return;
            }
            foreach (string skipFile in lExcludedFiles)
            {
                if (oFile.FullName.ToUpper().Equals(skipFile))
                    return;
            }
                  
            
            // Skip database lock files
            if( oFile.Extension == ".ldb" )
                return;


            // Skip some in house configurator files that are no longer needed. Case 27890.
            System.Collections.Generic.List<string> lstConfiguratorExclusionFiles = new System.Collections.Generic.List<string>() { "asimanifest.xml",
                                                                                                                    "autoloadermanifest.xml",
                                                                                                                    "properties.xml",
                                                                                                                    "centerpoint.mdb",
                                                                                                                    "centerpoint2.mdb",
                                                                                                                    "centerpoint.sdf",
                                                                                                                    "centerpoint2.db3",
                                                                                                                    "reporting.mdb",
                                                                                                                    "reporting.db3"};
            if (lstConfiguratorExclusionFiles.Contains(oFile.Name.ToLower()))
                return;

            // Skip files that match against our m_oPKRegex, such as OCDBPK2536.bin.zip and other PK files - case 30970
            System.Text.RegularExpressions.Match match = this.m_oPKRegex.Match(oSubDir.Name);
            if (match.Success)
                return;

            w.WriteStartElement("file");

            //name
            sFilePath = oFile.FullName.Replace(LocalRootPath, "");
            w.WriteAttributeString("name", sFilePath);
            //version
            sHashValue = GenerateHashValue(oFile.FullName);
            w.WriteAttributeString("version", sHashValue);
            //filesize
            iFileSize = (int)oFile.Length;
            w.WriteAttributeString("filesize", iFileSize.ToString());

            w.WriteEndElement();
        }

        public bool IsUserInternal(Guid gUserID)
        {
            // The result is cached after the first call. Later calls return it whatever user ID
            // they pass, and a failed lookup is cached as false.
            if (!m_bIsUserInternal.HasValue)
            {
                bool bInternal = false;
                if (m_oDataAccessModule == null)
                    InitDataAccessModule();

                ZALDETIA.Autoloader.AutoloaderReturnCode oResult = m_oDataAccessModule.IsUserInternal(gUserID.ToString(), ref bInternal, UpdateServer, SessionID);
                if (oResult != ZALDETIA.Autoloader.AutoloaderReturnCode.eSuccess)
                    bInternal = false;

                m_bIsUserInternal = bInternal;
            }
            return m_bIsUserInternal.Value;
        }
        #endregion
    }
}
