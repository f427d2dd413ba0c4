/*
 * Decides whether a shared update cache holds usable data for a PK version, its related versions
 * and their brands. It reads XML manifests, builds the cache folder path and file-name prefix for
 * each brand, and asks m_oDataAccessModule to check the files, copying each error into the
 * caller's validation record list. CheckCacheForPkDataNew tries the unzipped full cache, then the
 * zipped full cache, then a patch cache whose base version it checks recursively. It appends one
 * located entry per brand to the shared CachePKVersionsNeeded list, and that list's final check
 * decides the result. Smaller helpers count manifest files, report manifest corruption, read
 * terminal-server settings and write local manifest entries. CheckDatabaseUpdate turns the remote
 * database manifest into a request, sends it to the update server, and turns the reply into the
 * database list to update.
 */
using System;
using System.Collections.Generic;
using System.Management;
using System.Runtime.InteropServices;
using System.Linq;
using System.Web;
using System.Reflection;
using System.IO;
using System.Xml;
using Ionic.Zlib;
using System.Text;
using System.Threading;
using System.Collections;
using System.ServiceModel;
using ZALDETIA.AutoloaderLib.Shared;
using System.Text.RegularExpressions;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Check Cache For PK Updates
        /// <summary>
        /// Returns true when every related PK version has cache data that passes IsCacheDataValid.
        /// The related versions come from GetAllRelatedVersions3 plus the requested version itself.
        /// In this method, any result other than NeedReadLock marks the cache as needing a refresh
        /// and stops both loops. If the related-version lookup fails, bSuccess stays false and the
        /// method returns false. If every version skips the check block, the last GetBrandVersions
        /// result decides.
        /// </summary>
        private bool CheckCacheForPkData(int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, Guid UserID, bool CheckCacheEvenIfPresentOnLocalMachine)
        {
            // Set by a brand whose cache check fails; once true it ends the brand loop and the PK
            // loop.
            bool cacheNeedsRefreshed = false;
            // Holds the result of the most recent GetBrandVersions or GetZippedPKManifest call. A
            // false value ends both loops and makes the method return false.
            bool bSuccess = false;
            PKBrandDependenciesList allPKVersions;
            if (GetAllRelatedVersions3(new int[] { PKVersion }, out allPKVersions, false) == true)
            {
                // The lookup may leave out the requested version, so an empty dependency row is
                // added to make sure that version is checked too.
                if (allPKVersions.GetPKBrandDependencies(PKVersion) == null)
                {
                    PKBrandDependencies row = new PKBrandDependencies(PKVersion);
                    allPKVersions.Add(row);
                }
                foreach (PKBrandDependencies drPKVersion in allPKVersions)
                {
                    int iCurrentPK = drPKVersion.PKVersion;
                    BrandVersionList brandVersions = new BrandVersionList();
                    // Brand versions are fetched for the class-level ConfiguratorID. The
                    // ConfiguratorVersion argument is not used for this lookup.
                    bSuccess = GetBrandVersions(ref brandVersions, ConfiguratorID, iCurrentPK, UserID);
                    if (bSuccess == false)
                    {
                        break;
                    }
                    List<int> pkBrandsAvailable;
                    // A null filter lets the requested version consider all of its brands. A
                    // related version is limited to the brand IDs listed in its dependency row.
                    if (iCurrentPK == PKVersion)
                    {
                        pkBrandsAvailable = null;
                    }
                    else
                    {
                        pkBrandsAvailable = allPKVersions.GetPKBrandDependencies(iCurrentPK).Brands;
                    }

                    BrandVersionList missingBrands;

                    // The cache is examined only when IsPKExist returns false and
                    // CheckCacheEvenIfPresentOnLocalMachine is false, because the whole expression
                    // is negated. IsPKExist is given PKVersion here, not iCurrentPK.
                    if ((IsPKExist(ConfiguratorPath, PKVersion, brandVersions, out missingBrands, pkBrandsAvailable) || CheckCacheEvenIfPresentOnLocalMachine) == false)
                    {
                        int FileCount = 0;
                        string manifest = string.Empty;
                        string filePath = string.Empty;
                        string filename = string.Empty;
                        string brandName = string.Empty;


                        // When IsPKExist reports no missing list, the dependency brand filter is
                        // used instead, which is null for the requested version. Otherwise only
                        // the IDs of the missing brands are kept. A non-null list turns filtering
                        // on in GetAccessibleBrandVersions.
                        List<int> missingBrandIds = null;
                        if (missingBrands == null)
                        {
                            missingBrandIds = pkBrandsAvailable;
                        }
                        else
                        {
                            missingBrandIds = new List<int>();
                            foreach (BrandVersion bv in missingBrands)
                            {
                                missingBrandIds.Add(bv.BrandID);
                            }
                        }

                        foreach (BrandVersion brandVersion in GetAccessibleBrandVersions(brandVersions, missingBrandIds != null, missingBrandIds))
                        {


                            // only check update_db base pk versions ( not bdv or bpv ) that are not already on the user's local machine
                            if (brandVersion.BrandPKVersion == iCurrentPK)
                            {
                                manifest = string.Empty;
                                // With ConfiguratorPath "Cfg", the generator cache path becomes
                                // "\Centerpoint\Cfg".
                                string generatorCachePath = @"\Centerpoint\" + ConfiguratorPath;
                                string manifestVersion;
                                string patchFilesVersion;
                                string manualFilesVersion;
                                string manualPatchFilesVersion;
                                // The version out values are filled by the call but none of them
                                // is read later in this method.
                                bSuccess = GetZippedPKManifest(ref manifest, ConfiguratorVersion, iCurrentPK, brandVersion.BrandName, out manifestVersion, out patchFilesVersion, generatorCachePath, out manualFilesVersion, out manualPatchFilesVersion);
                                if (bSuccess == false)
                                {
                                    // This break only leaves the brand loop. The check after the
                                    // loop sees bSuccess false and then leaves the PK loop too.
                                    break;
                                }
                                FileCount = 0;

                                filename = string.Empty;
                                // The manifest is expected to be XML with "file" elements under
                                // the root. The first element's name attribute supplies the cache
                                // file-name pattern, and the element count is the number of cache
                                // files.
                                XmlDocument m = new XmlDocument();
                                m.LoadXml(manifest);
                                if (m.DocumentElement != null)
                                {
                                    XmlNodeList nodelist = m.DocumentElement.SelectNodes("file");
                                    if (nodelist != null && nodelist.Count > 0)
                                    {
                                        FileCount = nodelist.Count;
                                        XmlNode nodeFile = nodelist[0].Attributes.GetNamedItem("name");
                                        if (nodeFile != null)
                                            filename = nodeFile.Value;
                                    }
                                }
                                if (FileCount > 0)
                                {
                                    // Reduces the name to a prefix that ends with its last dot.
                                    // For example, "pk12\Acme\data.001.zip" becomes "data.001.zip"
                                    // and then "data.001.". A name with no dot becomes an empty
                                    // string, because LastIndexOf returns -1.
                                    filename = filename.Substring(filename.LastIndexOf(@"\") + 1);
                                    filename = filename.Substring(0, filename.LastIndexOf(".") + 1);

                                    // With ConfiguratorPath "Cfg", PK 12 and brand "Acme", the
                                    // folder becomes "\Centerpoint\Cfg\pk12\Acme". An unnamed
                                    // brand stops at "\Centerpoint\Cfg\pk12".
                                    filePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + iCurrentPK.ToString();

                                    if (string.IsNullOrEmpty(brandVersion.BrandName) == false)
                                        filePath += @"\" + brandVersion.BrandName;
                                    // The PK number as text is passed as the cache version
                                    // argument of IsCacheDataValid.
                                    brandName = iCurrentPK.ToString();
                                    List<string> missingPKs = new List<string>();
                                    // check that cache data is valid
                                    cacheNeedsRefreshed = (m_oDataAccessModule.IsCacheDataValid(filePath, filename, FileCount, brandName, null, ref missingPKs, false) != AutoloaderCacheCode.NeedReadLock);
                                    if (cacheNeedsRefreshed == true)
                                        break;
                                }
                            }
                        }
                        // Carries a failure or a needed refresh from the brand loop out of the PK
                        // loop.
                        if (bSuccess == false || cacheNeedsRefreshed == true)
                        {
                            break;
                        }
                    }
                }
            }

            // Succeeds only if all lookups worked and no checked brand cache needed a refresh.
            return ((bSuccess == true) && (cacheNeedsRefreshed == false));
        }

        /// <summary>
        /// Returns true when every brand the shared CachePKVersionsNeeded list tracks has a usable
        /// cache location, and all brand lookups succeeded. Here cacheOutOfDate is true when a
        /// cache level validated, and the final list check overwrites it. BrandIDToCheck set to -1
        /// checks all brands. Any other value checks only that brand, which the recursive patch
        /// call uses. Validation errors are added to cacheValidationErrors at every level.
        /// </summary>
        private bool CheckCacheForPkDataNew(int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, Guid UserID, bool CheckCacheEvenIfPresentOnLocalMachine, int BrandIDToCheck, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool cacheOutOfDate = false;
            bool bSuccess = false;

            // The list is a shared member created on first use. It grows across calls, including
            // recursive ones, and is never cleared here, so earlier entries also count in the
            // final check.
            if (CachePKVersionsNeeded == null)
            {
                CachePKVersionsNeeded = new CachePKVersionList();
            }

            PKBrandDependenciesList allPKVersions;
            if (GetAllRelatedVersions3(new int[] { PKVersion }, out allPKVersions, false) == true)
            {
                if (allPKVersions.GetPKBrandDependencies(PKVersion) == null)
                {
                    PKBrandDependencies row = new PKBrandDependencies(PKVersion);
                    allPKVersions.Add(row);
                }
                foreach (PKBrandDependencies drPKVersion in allPKVersions)
                {
                    int iCurrentPK = drPKVersion.PKVersion;
                    BrandVersionList brandVersions = new BrandVersionList();
                    bSuccess = GetBrandVersions(ref brandVersions, ConfiguratorID, iCurrentPK, UserID);
                    if (bSuccess == false)
                    {
                        break;
                    }
                    List<int> pkBrandsAvailable;
                    if (iCurrentPK == PKVersion)
                    {
                        pkBrandsAvailable = null;
                    }
                    else
                    {
                        pkBrandsAvailable = allPKVersions.GetPKBrandDependencies(iCurrentPK).Brands;
                    }

                    BrandVersionList missingBrands;
                    // Unlike the older method, the current version iCurrentPK is passed here. When
                    // the PK is already local, or the check is forced, the version counts as found
                    // and no entry is added for its brands.
                    if (IsPKExist(ConfiguratorPath, iCurrentPK, brandVersions, out missingBrands, pkBrandsAvailable) || CheckCacheEvenIfPresentOnLocalMachine)
                    {
                        cacheOutOfDate = true;
                    }
                    else
                    {
                        List<int> missingBrandIds = null;
                        if (missingBrands == null)
                        {
                            missingBrandIds = pkBrandsAvailable;
                        }
                        else
                        {
                            missingBrandIds = new List<int>();
                            foreach (BrandVersion bv in missingBrands)
                            {
                                missingBrandIds.Add(bv.BrandID);
                            }
                        }

                        // Names of every named brand of this PK version.
                        // ValidateUnzippedBrandCache uses the list only when the brand being
                        // checked has an empty name.
                        List<string> brandNamesToSkip = new List<string>();
                        foreach (BrandVersion bv in brandVersions)
                        {
                            if (bv.BrandName != string.Empty)
                            {
                                brandNamesToSkip.Add(bv.BrandName);
                            }
                        }

                        // Starting value only; each brand that passes the filters overwrites it
                        // with its own validation result.
                        cacheOutOfDate = true;
                        foreach (BrandVersion brandVersion in GetAccessibleBrandVersions(brandVersions, missingBrandIds != null, missingBrandIds))
                        {

                            // The recursive patch check passes the patch brand's ID, so only that
                            // brand of the base version is examined.
                            if (BrandIDToCheck != -1 && brandVersion.BrandID != BrandIDToCheck)
                            {
                                continue;
                            }

                            // only check update_db base pk versions ( not bdv or bpv ) that are not already on the user's local machine
                            if (brandVersion.BrandPKVersion == brandVersion.PKVersion)
                            {
                                // Records where usable data was found for this brand. It is stored
                                // in CachePKVersionsNeeded whatever the outcome, so a brand with
                                // location None is still present for the final check.
                                CachePKVersion cachePKForCallback = new CachePKVersion();
                                cachePKForCallback.BrandVersionInfo = brandVersion.Clone();
                                // always check the fullpk cache first, never the zip cache
                                cachePKForCallback.PKLocation = PKCacheLocationType.FullPKCache;
                                // The levels are tried in order: unzipped full cache, then zipped
                                // full cache, then patch cache. Each validator returns true when
                                // its level is usable, so a later level is tried only after the
                                // earlier ones fail.
                                cacheOutOfDate = ValidateUnzippedBrandCache(brandVersion, iCurrentPK, ConfiguratorVersion, ConfiguratorPath, brandNamesToSkip, ref cacheValidationErrors);
                                if (!cacheOutOfDate)
                                {
                                    // if the fullpk cache turns out no good, check the fullpk cache available from zip file
                                    cachePKForCallback.PKLocation = PKCacheLocationType.FullPKZipCache;
                                    cacheOutOfDate = ValidateBrandCache(brandVersion, iCurrentPK, ConfiguratorVersion, ConfiguratorPath, false, ref cacheValidationErrors);
                                }
                                if (!cacheOutOfDate)
                                {
                                    // if the fullpk cache turns out no good, check to see if we have a patch version of pk cache
                                    cachePKForCallback.PKLocation = PKCacheLocationType.PatchCache;
                                    cacheOutOfDate = ValidateBrandCache(brandVersion, iCurrentPK, ConfiguratorVersion, ConfiguratorPath, true, ref cacheValidationErrors);
                                    if (cacheOutOfDate)
                                    {
                                        // if we found a valid patch, validate its base pk version as well
                                        cacheOutOfDate = CheckCacheForPkDataNew(brandVersion.BinaryDiffVersion, ConfiguratorVersion, ConfiguratorPath, UserID, false, brandVersion.BrandID, ref cacheValidationErrors);
                                    }
                                    if (!cacheOutOfDate)
                                    {
                                        // if the fullpk cache and patch pk cache both turn out to be no good, mark that we did not find valid cache at any level
                                        cachePKForCallback.PKLocation = PKCacheLocationType.None;
                                    }
                                }

                                CachePKVersionsNeeded.Add(cachePKForCallback);

                            }
                        }
                    }
                }
            }
            // The returned answer depends on every entry in the shared list, not only on the
            // brands checked in this call.
            cacheOutOfDate = !CachePKVersionsNeeded.AreAllCacheVersionsLocated(ref cacheValidationErrors);
            return ((bSuccess == true) && (cacheOutOfDate == false));
        }

        /// <summary>
        /// Loads the zipped, patch and manual manifests for one brand, then validates the manual
        /// file set and, only if that passes, the regular file set. It returns true only when both
        /// pass. If the manual manifest lists no files, the first pass returns false and the
        /// regular files are never checked. A brand whose BrandPKVersion differs from PKVersion, or
        /// a failed manifest fetch, also gives false.
        /// </summary>
        private bool ValidateBrandCache(BrandVersion Brand, int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, bool bCheckPatchFiles, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool cacheOutOfDate = true;
            string patchManifest = string.Empty;
            string unzippedManifest = string.Empty;
            string manifest = string.Empty;
            string manualManifest = string.Empty;
            string manualPatchManifest = string.Empty;
            string filePath = @"\Centerpoint\" + ConfiguratorPath;

            if (Brand.BrandPKVersion != PKVersion)
            {
                // this shouldn't happen since we filtered to the correct ones above
                return false;
            }

            if (GetZippedPKManifest(ref manifest, ConfiguratorVersion, PKVersion, Brand.BrandName, out patchManifest, out unzippedManifest, filePath, out manualManifest, out manualPatchManifest, ref cacheValidationErrors) == false)
            {
                return false;
            }

            // The trailing arguments are the manual patch, patch, manual and regular manifests.
            // bCheckPatchFiles and bHandleManualFiles pick which one the overload uses.
            cacheOutOfDate = ValidateBrandCache(Brand, PKVersion, ConfiguratorVersion, ConfiguratorPath, bCheckPatchFiles, ref cacheValidationErrors, true, manualPatchManifest, patchManifest, manualManifest, manifest);
            if (cacheOutOfDate == false)
            {
                cacheOutOfDate = ValidateBrandCache(Brand, PKVersion, ConfiguratorVersion, ConfiguratorPath, bCheckPatchFiles, ref cacheValidationErrors, false, manualPatchManifest, patchManifest, manualManifest, manifest);
            }
            return cacheOutOfDate;
        }

        /// <summary>
        /// Validates one manifest's cache folder. The patch flag and the manual flag select one of
        /// four manifests and add ".patch" and/or ".manual" to the folder name. Returns true only
        /// when IsCacheDataValid answers NeedReadLock, and false when the chosen manifest lists no
        /// files. Each error string returned by the data access module is recorded against this PK
        /// version and brand name.
        /// </summary>
        private bool ValidateBrandCache(BrandVersion Brand, int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, bool bCheckPatchFiles, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors, bool bHandleManualFiles, string sPKManualPatchManifest, string sPatchManifest, string sPKManualManifest, string sPkManifest)
        {
            bool cacheOutOfDate = false;
            string FileFormat = string.Empty;
            int FileCount = 0;
            long? fileChunkSize = null;
            bool checkFileSize = true;

            if (bCheckPatchFiles == true)
            {
                if (bHandleManualFiles == true)
                {
                    FileCount = GetManifestFileCount(sPKManualPatchManifest, out FileFormat, out fileChunkSize);
                }
                else
                {
                    FileCount = GetManifestFileCount(sPatchManifest, out FileFormat, out fileChunkSize);
                }
            }
            else
            {
                if (bHandleManualFiles == true)
                {
                    FileCount = GetManifestFileCount(sPKManualManifest, out FileFormat, out fileChunkSize);
                }
                else
                {
                    FileCount = GetManifestFileCount(sPkManifest, out FileFormat, out fileChunkSize);
                }
            }

            if (FileCount > 0)
            {
                // The file name becomes a prefix ending at its last dot, as in the older check.
                // For example, "pk12\data.001.zip" becomes "data.001.".
                FileFormat = FileFormat.Substring(FileFormat.LastIndexOf(@"\") + 1);
                FileFormat = FileFormat.Substring(0, FileFormat.LastIndexOf(".") + 1);

                // For PK 12, brand "Acme", patch and manual files with ConfiguratorPath "Cfg", the
                // folder becomes "\Centerpoint\Cfg\pk12.patch.manual\Acme".
                string FilePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString();

                if (bCheckPatchFiles == true)
                    FilePath += @".patch";

                if (bHandleManualFiles == true)
                    FilePath += @".manual";


                if (string.IsNullOrEmpty(Brand.BrandName) == false)
                    FilePath += @"\" + Brand.BrandName;
                string CacheVersion = PKVersion.ToString();
                // check that cache data is valid
                // we skip the file size check if we are handling manual files OR the current cacheRole is UpdateFromCacheOnly since in that case the
                // "posting" of the manual files is still arranged by the autoloader and the cache files are not directly a good indicator of the
                // validity of the manual files on the cache
                if (bHandleManualFiles == true || this.CacheRole.Equals(CacheRoles.UpdateFromCacheOnly))
                {
                    checkFileSize = false;
                }
                else
                {
                    checkFileSize = true;
                }

                // fileChunkSize is the summed filesize from the manifest, or null when total-size
                // validation is turned off.
                List<string> errors = new List<string>();
                if (m_oDataAccessModule.IsCacheDataValid(FilePath, FileFormat, FileCount, CacheVersion, fileChunkSize, ref errors, false, checkFileSize) == AutoloaderCacheCode.NeedReadLock)
                {
                    cacheOutOfDate = true;
                }

                // mark what the errors were on the validation records
                if (cacheValidationErrors != null)
                {
                    if (errors.Count > 0)
                    {
                        foreach (string error in errors)
                        {
                            // Each error is stored on the record for the CacheValidation update
                            // type, stamped with this PK version and brand name before the error
                            // text is attached.
                            AutoloaderServerSideUpdateRecord aUpdateRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                            aUpdateRecord.PKVersion = PKVersion;
                            aUpdateRecord.PKBrands = Brand.BrandName;
                            cacheValidationErrors.RecordUpdateError(aUpdateRecord, error);
                        }

                    }
                }
            }

            return cacheOutOfDate;
        }
        /// <summary>
        /// Checks the unzipped copy of a brand's full PK cache. The unzipped manifest is fetched
        /// only when UsePKPatchFiles is true. Otherwise it stays empty and the method returns false
        /// without checking anything. Returns true only when IsUnzippedCacheDataValid answers
        /// NeedReadLock. A brand whose BrandPKVersion differs from PKVersion returns false.
        /// </summary>
        private bool ValidateUnzippedBrandCache(BrandVersion Brand, int PKVersion, int ConfiguratorVersion, string ConfiguratorPath, List<string> BrandNamesToSkip, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool cacheOutOfDate = false;
            string patchManifest = string.Empty;
            string unzippedManifest = string.Empty;
            string manifest = string.Empty;
            string manualManifest = string.Empty;
            string manualPatchManifest = string.Empty;
            string FileFormat = string.Empty;
            int FileCount = 0;
            long? fileChunkSize = null;

            // no need to check this cache versin if we are working with a single brand here
            if (Brand.BrandName != string.Empty)
            {
                // Only the local parameter is replaced, so a named brand validates with no skip
                // list and the caller's list is left unchanged.
                BrandNamesToSkip = null;
            }

            if (Brand.BrandPKVersion != PKVersion)
            {
                // this shouldn't happen since we filtered to the correct ones above
                return false;
            }

            string filePath = @"\Centerpoint\" + ConfiguratorPath;
            // we only need to grab the zip file info if we are checking pk patch files, since those contain two levels
            if (UsePKPatchFiles == true)
            {
                // The remaining out values are filled by this call but only unzippedManifest is
                // used below.
                if (GetZippedPKManifest(ref manifest, ConfiguratorVersion, PKVersion, Brand.BrandName, out patchManifest, out unzippedManifest, filePath, out manualManifest, out manualPatchManifest, ref cacheValidationErrors) == false)
                {
                    return false;
                }
            }

            if (unzippedManifest != string.Empty)
            {
                FileCount = GetManifestFileCount(unzippedManifest, out FileFormat, out fileChunkSize);

                if (FileCount > 0)
                {
                    // Unzipped validation takes no file-name prefix, so the format read from the
                    // manifest is discarded.
                    FileFormat = string.Empty;
                    // For PK 12 and brand "Acme" with ConfiguratorPath "Cfg", the folder becomes
                    // "\Centerpoint\Cfg\pk12.unzipped\Acme".
                    string FilePath = @"\Centerpoint\" + ConfiguratorPath + @"\pk" + PKVersion.ToString() + ".unzipped";

                    if (string.IsNullOrEmpty(Brand.BrandName) == false)
                        FilePath += @"\" + Brand.BrandName;
                    // check that cache data is valid
                    List<string> errors = new List<string>();
                    if (m_oDataAccessModule.IsUnzippedCacheDataValid(FilePath, FileCount, BrandNamesToSkip, fileChunkSize, ref errors) == AutoloaderCacheCode.NeedReadLock)
                    {
                        cacheOutOfDate = true;
                    }

                    // mark what the errors were on the validation records
                    if (cacheValidationErrors != null)
                    {
                        if (errors.Count > 0)
                        {
                            foreach (string error in errors)
                            {
                                AutoloaderServerSideUpdateRecord aUpdateRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                                aUpdateRecord.PKVersion = PKVersion;
                                aUpdateRecord.PKBrands = Brand.BrandName;
                                cacheValidationErrors.RecordUpdateError(aUpdateRecord, error);
                            }

                        }
                    }
                }
            }

            return cacheOutOfDate;
        }


        /// <summary>
        /// Returns the number of "file" elements under the manifest root and passes out the first
        /// element's name attribute as the raw file format. When DoValidateCacheTotalFileSize is
        /// true, it also passes out the sum of every file element's filesize attribute. For
        /// example, files of 100 and 250 bytes give a count of 2 and a size of 350. An empty
        /// manifest gives 0, an empty format and a null size.
        /// </summary>
        private int GetManifestFileCount(string sManifestFileData, out string CacheFileFormat, out long? fileChunkSize)
        {
            int FileCount = 0;
            CacheFileFormat = string.Empty;
            fileChunkSize = null;

            if (sManifestFileData != string.Empty)
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(sManifestFileData);

                if (doc.DocumentElement != null)
                {
                    XmlNodeList nodelist = doc.DocumentElement.SelectNodes("file");
                    if (nodelist != null && nodelist.Count > 0)
                    {
                        FileCount = nodelist.Count;
                        XmlNode nodeFile = nodelist[0].Attributes.GetNamedItem("name");
                        if (nodeFile != null)
                            CacheFileFormat = nodeFile.Value;
                        // When size validation is on, every file element must carry a numeric
                        // filesize attribute, or the lookup or long.Parse throws.
                        if (DoValidateCacheTotalFileSize() == true)
                        {
                            foreach (XmlNode fileInfo in nodelist)
                            {
                                // The running total starts from the first file's size, so null is
                                // left only when size checking is off or no files exist.
                                if (fileChunkSize == null)
                                {
                                    fileChunkSize = long.Parse(fileInfo.Attributes["filesize"].Value);
                                }
                                else
                                {
                                    fileChunkSize = fileChunkSize + long.Parse(fileInfo.Attributes["filesize"].Value);
                                }
                            }
                        }
                    }
                }
            }


            return FileCount;
        }


        /// <summary>
        /// Returns an empty string when the manifest parses as XML. Otherwise it returns a message
        /// built from the manifest type and name, such as "The patch pk manifest file pk12.xml is
        /// corrupt. The file was empty." The cheap text checks run before a full parse. Only
        /// XmlException is caught, so other exceptions reach the caller.
        /// </summary>
        private string CheckPKManifestCorruption(string pkManifest, string name, PKManifestFileType type)
        {
            string error = string.Empty;

            string prefix = "The ";
            if (type == PKManifestFileType.PatchFiles)
            {
                prefix = "The patch ";
            }
            else if (type == PKManifestFileType.UnzippedFiles)
            {
                prefix = "The unzipped ";
            }
            else if (type == PKManifestFileType.Manual)
            {
                prefix = "The manual ";
            }
            else if (type == PKManifestFileType.PatchManual)
            {
                prefix = "The manual patch ";
            }

            prefix = prefix + "pk manifest file " + name + " is corrupt. ";

            try
            {
                string trimmedData = pkManifest.Trim();
                if (string.IsNullOrEmpty(trimmedData) == true)
                {
                    error = prefix + "The file was empty.";
                }
                else if (trimmedData.StartsWith("<") == false)
                {
                    error = prefix + "It does not begin with \"<\".";
                }
                else if (trimmedData.EndsWith(">") == false)
                {
                    error = prefix + "It does not end with \">\".";
                }
                else
                {
                    XmlDocument xDoc = new XmlDocument();
                    // The parsed document is discarded; parsing is done only to raise an
                    // XmlException on malformed content.
                    xDoc.LoadXml(pkManifest);
                }

            }
            catch (XmlException ex)
            {
                error = prefix + "The following error occurred: " + ex.Message + Environment.NewLine + ex.StackTrace;
            }


            return error;
        }

        /// <summary>
        /// Returns false at the first manifest file whose name attribute does not exist as a file
        /// under sCacheFilePath. File elements without a name are skipped. A manifest with no file
        /// elements gives true, and malformed XML makes LoadXml throw.
        /// </summary>
        private bool ValidateManifestFiles(string sManifestFileData, string sCacheFilePath)
        {
            bool bFilesPresent = true;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sManifestFileData);

            if (doc.DocumentElement != null)
            {
                XmlNodeList nodelist = doc.DocumentElement.SelectNodes("file");
                if (nodelist != null)
                {
                    foreach (XmlNode nodeFile in nodelist)
                    {
                        XmlNode zipFile = nodeFile.Attributes.GetNamedItem("name");
                        if (zipFile != null)
                        {
                            FileInfo fi = new FileInfo(sCacheFilePath + "\\" + zipFile.Value);
                            if (fi.Exists == false)
                            {
                                return false;
                            }
                        }
                    }
                }
            }
            return bFilesPresent;
        }

        /// <summary>
        /// Reads terminal-server and email settings from an XML file in the same folder as this
        /// assembly. The file path is the folder joined directly with TerminalServerPathsConfig, so
        /// that value must begin with a path separator. Child element names are matched after
        /// lowercasing and trimming. Unknown names are ignored, and nothing changes when the file
        /// is absent.
        /// </summary>
        private void ParseTerminalServicePathsConfig()
        {
            string fileName = typeof(AutoloaderLib).Assembly.Location;
            fileName = Path.GetDirectoryName(fileName);
            fileName = fileName + TerminalServerPathsConfig;
            if (File.Exists(fileName))
            {
                XmlDocument fileLocations = new XmlDocument();
                fileLocations.Load(fileName);
                foreach (XmlNode pair in fileLocations.DocumentElement.ChildNodes)
                {
                    if (pair.Name.ToLower().Trim().Equals("tsdatabasepath"))
                    {
                    }
                    else if (pair.Name.ToLower().Trim().Equals("portfilespath"))
                    {
                        m_sPortsFileDirectory = pair.InnerText;
                    }
                    else if (pair.Name.ToLower().Trim().Equals("minutesfromwarningtoshutdown"))
                    {
                        // int.TryParse sets the field to 0 when the text is not a number, and
                        // bool.TryParse below sets false when the text is not a boolean.
                        int.TryParse(pair.InnerText, out m_iMinutesFromWarningToShutdownForTS);
                    }
                    else if (pair.Name.ToLower().Trim().Equals("forcetsshutdown"))
                    {
                        bool.TryParse(pair.InnerText, out m_bForceTerminalServicesShutdown);
                    }
                    else if (pair.Name.ToLower().Trim().Equals("emailserver"))
                    {
                        m_sEmailServer = pair.InnerText;
                    }
                    else if (pair.Name.ToLower().Trim().Equals("emailfrom"))
                    {
                        m_sEmailFrom = pair.InnerText;
                    }
                    else if (pair.Name.ToLower().Trim().Equals("emailto"))
                    {
                        m_sEmailTo = pair.InnerText;
                    }
                }
            }
        }

        /// <summary>
        /// Builds absolute exclusion paths from the configured relative entries. Each entry has its
        /// leading and trailing backslashes removed and is joined to the upper-cased root, which
        /// always ends with a backslash. For example, root "C:\App" with entry "\DATA\" gives
        /// "C:\APP\DATA". An entry is added only if it exists on disk and is not already in the
        /// list, so repeated calls add no duplicates.
        /// </summary>
        private void GenerateExclusionListsForLocalManifest(string RootPath, ref List<string> lExcludedDirectories, ref List<string> lExcludedFiles)
        {
            string fixRootPath = (RootPath.EndsWith("\\") == true) ? RootPath : (RootPath + "\\");

            for (int i = 0; i < m_lstExcludedLocalManifestDirectories.Count; i++)
            {
                string sExcludedDir = fixRootPath.ToUpper() + ((m_lstExcludedLocalManifestDirectories[i].StartsWith("\\") == true) ? m_lstExcludedLocalManifestDirectories[i].TrimStart(new char[] { '\\' }) : m_lstExcludedLocalManifestDirectories[i]);
                sExcludedDir = sExcludedDir.TrimEnd(new char[] { '\\' });

                if (Directory.Exists(sExcludedDir) == true && lExcludedDirectories.Contains(sExcludedDir) == false)
                {
                    lExcludedDirectories.Add(sExcludedDir);
                }
            }
            for (int i = 0; i < m_lstExcludedLocalManifestFiles.Count; i++)
            {
                string sExcludedFile = fixRootPath.ToUpper() + ((m_lstExcludedLocalManifestFiles[i].StartsWith("\\") == true) ? m_lstExcludedLocalManifestFiles[i].TrimStart(new char[] { '\\' }) : m_lstExcludedLocalManifestFiles[i]);
                sExcludedFile = sExcludedFile.TrimEnd(new char[] { '\\' });

                if (File.Exists(sExcludedFile) == true && lExcludedFiles.Contains(sExcludedFile) == false)
                {
                    lExcludedFiles.Add(sExcludedFile);
                }
            }
        }



        /// <summary>
        /// Writes one "file" element for a local file that exists at LocalRootPath plus ServerFile.
        /// Files excluded by folder, exact path, an ".ldb" extension, a fixed name list or a
        /// PK-matching folder name are skipped. Exclusion entries are compared with the upper-cased
        /// full paths, so the lists must hold upper-case paths. A missing file writes nothing.
        /// </summary>
        private void LocalFileCheck(string ServerFile, XmlWriter w, string LocalRootPath, List<string> lExcludedDirectories, List<string> lExcludedFiles)
        {
            // The two parts are joined without a separator, so ServerFile must begin with one when
            // the root does not end with one.
            FileInfo file = new FileInfo(LocalRootPath + ServerFile);
            if (file.Exists)
            {
                DirectoryInfo dir = file.Directory;
                // file is in a save directory
                if (dir.Name.EndsWith(@"\save", true, System.Threading.Thread.CurrentThread.CurrentCulture))
                {
                    return;
                }

                foreach (string sExcludedDir in lExcludedDirectories)
                {
                    if (dir.FullName.ToUpper().Equals(sExcludedDir))
                    {
                        return;
                    }
                }
                foreach (string sExcludedFile in lExcludedFiles)
                {
                    if (file.FullName.ToUpper().Equals(sExcludedFile))
                    {
                        return;
                    }
                }
                // check if the file is an access LDB file
                if (file.Extension == ".ldb")
                {
                    return;
                }

                // ignore any autoloader, appdata manifests from the client machine
                List<string> lExcludedFilenames = new List<string>() { "asimanifest.xml", "autoloadermanifest.xml", "properties.xml", "centerpoint.mdb", "centerpoint2.mdb", "centerpoint.sdf", "centerpoint2.db3", "reporting.mdb", "reporting.db3" };
                if (lExcludedFilenames.Contains(file.Name.ToLower()))
                {
                    return;
                }

                // ignore any cached PK folders ( short circuit the need for this by excluding any whole PK directory cached on update server if they are already present on client )
                if (m_oPKRegex.Match(dir.Name).Success == true)
                {
                    return;
                }

                w.WriteStartElement("file");
                // The stored name is the full path with every occurrence of LocalRootPath removed,
                // compared case-sensitively. For example, "C:\App\bin\a.dll" with root "C:\App"
                // becomes "\bin\a.dll".
                w.WriteAttributeString("name", file.FullName.Replace(LocalRootPath, ""));
                w.WriteAttributeString("filesize", file.Length.ToString());
                // The time is the last write time in UTC, formatted as "yyyy-MM-dd HH:mm:ssZ" with
                // the invariant culture, so it does not depend on the machine's regional settings.
                w.WriteAttributeString("time", file.LastWriteTimeUtc.ToString("yyyy-MM-dd HH:mm:ssZ", CultureInfo.InvariantCulture));

                string sExtension = file.Extension;
                // Only .exe and .dll files get a file version attribute, and only when a version
                // string is found.
                if (sExtension.Equals(".exe", StringComparison.OrdinalIgnoreCase) || sExtension.Equals(".dll", StringComparison.OrdinalIgnoreCase))
                {
                    string sFileVersion = AutoloaderManifestGeneratorShared.GetFileVersion(file);
                    if (string.IsNullOrEmpty(sFileVersion) == false)
                    {
                        w.WriteAttributeString("filever", sFileVersion);
                    }
                }

                w.WriteEndElement();
            }
        }
        #endregion

        #region autoloader methods

        /// <summary>
        /// Asks the data access module once whether the user is internal and caches the answer in
        /// m_bIsUserInternal. Later calls return the cached value whatever ID they pass. A failed
        /// lookup is cached as false.
        /// </summary>
        public bool IsUserInternal(Guid gUserID)
        {
            if (m_bIsUserInternal.HasValue == false)
            {
                bool bIsInternal = false;
                if (m_oDataAccessModule == null)
                    InitDataAccessModule();
                if (m_oDataAccessModule.IsUserInternal(gUserID.ToString(), ref bIsInternal, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
                {
                    bIsInternal = false;
                }
                m_bIsUserInternal = bIsInternal;
            }
            return m_bIsUserInternal.Value;
        }


        /// <summary>
        /// Builds a DatabaseTables request from the remote manifest's Versioned section, with a
        /// Database element for each database and a Table element for each table. Each Table
        /// carries the server version and the local CurrentVersion, which stays -1 when
        /// ForCachePopulation is true. The request goes to the update server, and the reply is
        /// parsed into DBStruct entries. Entries are added to arDBIntegration when the run is
        /// interactive or a cache check finds stale data. Returns true only when that list ends up
        /// non-empty.
        /// </summary>
        private bool CheckDatabaseUpdate(ref List<DBStruct> arDBIntegration, string remoteManifest, ref bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, bool ForCachePopulation, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            Dictionary<string, string> dicDBManifestLinks = new Dictionary<string, string>();
            if (m_oDataAccessModule == null)
                InitDataAccessModule();
            string localManifest = "";
            StringBuilder sbData = new StringBuilder();

            XmlWriterSettings xs = new XmlWriterSettings();
            xs.Indent = true;
            xs.OmitXmlDeclaration = true;
            // The request is written into sbData with indenting and no XML declaration. It becomes
            // localManifest once the writer is closed.
            XmlWriter w = XmlWriter.Create(sbData, xs);
            w.WriteStartElement("DatabaseTables");

            XmlDocument oDocuments = new XmlDocument();

            if (remoteManifest != null && remoteManifest.Length > 0)
            {
                oDocuments.LoadXml(remoteManifest);

                XmlNode outsideNode = oDocuments.DocumentElement.SelectSingleNode("Versioned");
                if (outsideNode != null)
                {
                    XmlNode innerNode = outsideNode.SelectSingleNode("DatabaseTables");
                    // A Versioned section whose DatabaseTables has no children ends the check at
                    // once with false.
                    if (innerNode.ChildNodes.Count == 0)
                    {
                        return false;
                    }
                    // These values carry over between elements, so an element missing an attribute
                    // reuses the previous element's value. The table local version is reset only
                    // outside cache population.
                    int iLocalVersion = -1;
                    string sDBName = ""; string sDBPath = ""; string sDBVersion = "";
                    string sTableName = ""; string sVersionNumber = ""; string sSubtabledata = "";
                    string sServerVersionNumber = "-1";
                    List<Guid> arActiveUserClients = null;

                    DateTime dtLastUpdatedTime = DateTime.MinValue;
                    // Custom databases are refreshed only after a time window. For example, a last
                    // update 90 minutes ago against a 60-minute window gives 90 > 60, so custom
                    // databases are included. If the lookup fails, or no custom names exist,
                    // m_bUpdateCustomDB keeps its earlier value.
                    if (m_lstCustomDatabaseNames.Count > 0)
                    {
                        AutoloaderReturnCode oResult;
                        if (m_bUseMachineIDForCustomDBUpdates == true)
                        {
                            oResult = m_oDataAccessModule.GetCustomDBLastUpdateForMachine(m_sMachineID, ref dtLastUpdatedTime, UpdateServer, SessionID);
                        }
                        else
                        {
                            oResult = m_oDataAccessModule.GetCustomDBLastUpdate(UserID, ref dtLastUpdatedTime, UpdateServer, SessionID);
                        }
                        if (oResult == AutoloaderReturnCode.Success)
                        {
                            int iTimeFrame;
                            // Internal and external users have separate time windows. The user ID
                            // string is parsed as a Guid, and IsUserInternal caches its first
                            // answer.
                            if (IsUserInternal(new Guid(UserID)))
                            {
                                iTimeFrame = m_iInternalUsersDatabaseUpdateTimeFrame;
                            }
                            else
                            {
                                iTimeFrame = m_iExternalUsersDatabaseUpdateTimeFrame;
                            }
                            m_bUpdateCustomDB = ((TimeSpan)(DateTime.Now - dtLastUpdatedTime)).TotalMinutes > iTimeFrame;
                        }
                    }
                    foreach (XmlNode xnItem in innerNode)
                    {
                        if (xnItem.NodeType == XmlNodeType.Element)
                        {
                            string sManifest = null;
                            foreach (XmlAttribute xaAttribute in xnItem.Attributes)
                            {
                                if (xaAttribute.Name == "name")
                                    sDBName = xaAttribute.Value;
                                else if (xaAttribute.Name == "path")
                                    sDBPath = xaAttribute.Value;
                                else if (xaAttribute.Name == "version")
                                    sDBVersion = xaAttribute.Value;
                                else if (xaAttribute.Name == "manifest")
                                    sManifest = xaAttribute.Value;
                            }
                            // Non-custom databases are always included. Custom names are matched
                            // against the upper-cased database name, and only when the time window
                            // has passed.
                            if (m_bUpdateCustomDB == true || m_lstCustomDatabaseNames.Contains(sDBName.ToUpper()) == false)
                            {
                                w.WriteStartElement("Database");
                                w.WriteAttributeString("name", sDBName);
                                w.WriteAttributeString("path", sDBPath);
                                w.WriteAttributeString("version", sDBVersion);
                                if (sManifest != null && sManifest.Length > 0)
                                {
                                    // Dictionary.Add throws on a repeated key, so database names
                                    // that carry a manifest attribute must be unique within the
                                    // remote manifest.
                                    dicDBManifestLinks.Add(sDBName, sManifest);
                                }
                                foreach (XmlNode xnTable in xnItem)
                                {
                                    if (xnTable.NodeType == XmlNodeType.Element)
                                    {
                                        sSubtabledata = "";
                                        foreach (XmlAttribute xaAttribute in xnTable.Attributes)
                                        {
                                            if (xaAttribute.Name == "name")
                                                sTableName = xaAttribute.Value;
                                            else if (xaAttribute.Name == "version")
                                                sServerVersionNumber = xaAttribute.Value;
                                            else if (xaAttribute.Name == "subtabledata")
                                                sSubtabledata = xaAttribute.Value;
                                        }
                                        // A UserClients table is expanded into one Table element
                                        // per active user client, each tagged with that client's
                                        // GUID. The client list is fetched at most once per call.
                                        if (sSubtabledata != "" && sSubtabledata == "UserClients")
                                        {
                                            if (sSubtabledata == "UserClients" && arActiveUserClients == null)
                                            {
                                                arActiveUserClients = this.GetUserClients();
                                            }


                                            foreach (Guid gUserClientID in arActiveUserClients)
                                            {
                                                w.WriteStartElement("Table");

                                                w.WriteAttributeString("name", sTableName);
                                                w.WriteAttributeString("version", sServerVersionNumber);
                                                w.WriteAttributeString("GUIDRecord", gUserClientID.ToString());

                                                if (ForCachePopulation == false)
                                                {
                                                    // The local version is read per client record, so
                                                    // each client's rows can be at a different version.
                                                    iLocalVersion = GetLocalDBTableVersion(sDBName, sDBPath, sTableName, gUserClientID);
                                                }

                                                w.WriteAttributeString("CurrentVersion", iLocalVersion.ToString());

                                                w.WriteEndElement();
                                            }
                                        }
                                        else
                                        {
                                            w.WriteStartElement("Table");

                                            w.WriteAttributeString("name", sTableName);
                                            w.WriteAttributeString("version", sServerVersionNumber);


                                            if (ForCachePopulation == false)
                                            {
                                                iLocalVersion = GetLocalDBTableVersion(sDBName, sDBPath, sTableName);
                                            }

                                            w.WriteAttributeString("CurrentVersion", iLocalVersion.ToString());

                                            w.WriteEndElement();
                                        }
                                    }
                                }
                                w.WriteEndElement();
                            }
                        }
                    }
                }
            }
            w.WriteEndElement();
            w.Flush();
            w.Close();
            localManifest = sbData.ToString();

            // An invalid session stops the method before the server is contacted.
            if (IsSessionIdValid() == false)
            {
                return false;
            }

            // The server fills this string with its reply. The initial empty DatabaseTables value
            // is replaced only when the call succeeds, and is ignored otherwise.
            string sLocalManifest = "<DatabaseTables></DatabaseTables>";

            AutoloaderReturnCode oCheckResult = m_oDataAccessModule.CheckDatabaseUpdate(ref sLocalManifest, localManifest, UpdateServer, SessionID);
            XmlElement xmlDatabaseTables = null;

            if (oCheckResult == AutoloaderReturnCode.Success)
            {
                oDocuments.LoadXml(sLocalManifest);
                xmlDatabaseTables = oDocuments.DocumentElement;
            }

            // No reply or an empty DatabaseTables reply returns false and leaves arDBIntegration
            // untouched.
            if (xmlDatabaseTables == null || xmlDatabaseTables.ChildNodes.Count == 0)
            {
                return false;
            }

            // Outside cache population the caller's list is replaced with a new one. During cache
            // population, entries are appended to the list the caller passed in.
            if (ForCachePopulation == false)
            {
                arDBIntegration = new List<DBStruct>();
            }

            foreach (XmlNode xnItem in xmlDatabaseTables)
            {
                if (xnItem.NodeType == XmlNodeType.Element)
                {
                    DBStruct db = new DBStruct();
                    db.alTables = new ArrayList();

                    foreach (XmlAttribute xaAttribute in xnItem.Attributes)
                    {
                        if (xaAttribute.Name == "name")
                            db.DBName = xaAttribute.Value;
                        else if (xaAttribute.Name == "path")
                            db.DBPath = xaAttribute.Value;
                        else if (xaAttribute.Name == "version")
                            db.DBVersion = xaAttribute.Value;
                        else if (xaAttribute.Name == "DLNewDB")
                            db.DownloadNewDB = (xaAttribute.Value == "1");
                    }
                    if (dicDBManifestLinks.ContainsKey(db.DBName))
                    {
                        db.SupportManifestName = dicDBManifestLinks[db.DBName];
                    }
                    foreach (XmlNode xnTable in xnItem)
                    {
                        if (xnTable.NodeType == XmlNodeType.Element)
                        {
                            DBTable dbTable = new DBTable();
                            dbTable.alXMLFiles = new ArrayList();
                            foreach (XmlAttribute xaAttribute in xnTable.Attributes)
                            {
                                if (xaAttribute.Name == "name")
                                    dbTable.TableName = xaAttribute.Value;
                                else if (xaAttribute.Name == "version")
                                    dbTable.NewVersion = int.Parse(xaAttribute.Value);
                                else if (xaAttribute.Name == "GUIDRecord")
                                    dbTable.GUID = new Guid(xaAttribute.Value);
                                else if (xaAttribute.Name == "CurrentVersion")
                                    dbTable.CurrentVersion = xaAttribute.Value;
                            }
                            // Per-table XML file names are collected only when the database is not
                            // downloaded whole, because a full download needs no table pieces.
                            if (db.DownloadNewDB == false)
                            {
                                foreach (XmlNode xnPieces in xnTable)
                                {
                                    string sAttributeValue = "";
                                    foreach (XmlAttribute xaAttribute in xnPieces.Attributes)
                                    {
                                        if (xaAttribute.Name == "filename")
                                            sAttributeValue = xaAttribute.Value;
                                    }
                                    if (sAttributeValue != string.Empty)
                                    {
                                        dbTable.alXMLFiles.Add(sAttributeValue);
                                    }
                                }
                            }
                            db.alTables.Add(dbTable);
                        }
                    }
                    // The cache is validated in two cases. The first is when the role is to
                    // populate the full cache. The second is when the manifest cache check is not
                    // skipped and the run is from the service, no downloads were found yet, or the
                    // role is to update from cache only.
                    bool validateDatabaseCache = (
                        (
                            m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache ||
                            (
                                 SkipManifestCacheCheck == false &&
                                (
                                    RunningFromService == true ||
                                    DownloadsAvailable == false ||
                                    m_oCacheRole == CacheRoles.UpdateFromCacheOnly
                                )
                            )
                        )
                    );
                    bool DBRequiresUpdate = false;

                    // only do this if this update is not being run from the service in local update mode
                    if (validateDatabaseCache == true)
                    {
                        bool cacheNeedsRefreshed = false;

                        // Only whole-database downloads are checked against the cache. A failed
                        // CheckCacheForDatabase marks the cache as needing a refresh.
                        if (db.DownloadNewDB == true)
                            cacheNeedsRefreshed = !CheckCacheForDatabase(db, ref cacheValidationErrors);

                        // if we didn't download in this update anything from the server or try to validate the bits ( see restraints above ), go and make sure that the db 
                        // bits in the cache are valid if we are trying to update the user's database
                        if (cacheNeedsRefreshed == true)
                        {
                            DownloadsAvailable = true;
                            // A stale cache forces an update only while populating the full cache
                            // or when running from the service.
                            if ((m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache & ForCachePopulation == true) || RunningFromService == true)
                            {
                                DBRequiresUpdate = true;
                            }

                            // if we are in local update mode snf the cache has bad data, disregard the update record and pass the update error back to client
                            if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                            {
                                // Appends a line of the form "<CacheValidation code>:<database
                                // name>" followed by a newline, and flags the
                                // DBIntegrationDatabases section as failed.
                                ErrorMessages += Convert.ToInt32(UpdateTypes.CacheValidation).ToString() + ":" + db.DBName + "\n";
                                FailedSections = FailedSections | AutoloaderSectionsThatCanFail.DBIntegrationDatabases;
                            }
                        }
                    }

                    // An interactive run that is not populating the cache queues every database in
                    // the reply, whatever the cache check found.
                    if ((RunningFromService == false) && (ForCachePopulation == false))
                    {
                        DBRequiresUpdate = true;
                    }

                    if (DBRequiresUpdate == true)
                    {
                        db.ForCachePopulation = ForCachePopulation;
                        arDBIntegration.Add(db);
                    }
                }
            }

            // A null or empty list means nothing needs updating, so the method returns false.
            if (arDBIntegration == null || arDBIntegration.Count == 0)
            {
                return false;
            }
            else
                return true;
        }


        #endregion
    }
}
