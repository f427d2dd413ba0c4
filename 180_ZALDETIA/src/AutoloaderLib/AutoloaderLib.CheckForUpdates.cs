/*
 * Decides which downloadable pieces an update run needs and whether the local cache can supply
 * them, alongside mail and local database helpers. Zip files and centralized filter rule files are
 * checked against the cache through m_oDataAccessModule.IsCacheDataValid. A zip can fall back to a
 * manual copy described by a ManualManifest.xml beside its standard cache folder. For SQL to
 * Access databases the code writes an XML description of the local databases and their table
 * versions, sends it to the update service, parses the reply into DBStruct entries and keeps the
 * ones this run must update, recording cache validation errors and failed sections through the ref
 * arguments. The failure and throttling mail methods share the bErrorEmailSent flag, so once
 * either has tried to send, both return without sending.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Net.Mail;
using System.Reflection;
using System.Security.AccessControl;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using ZALDETIA.Autoloader;
using ZALDETIA.Autoloader.Shared;
using Microsoft.Win32;
using Xceed.Compression;
using Xceed.Zip;
using Encoder = System.Drawing.Imaging.Encoder;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Check For Updates

        /// <summary>
        /// Checks the cache for zip file update.
        /// </summary>
        /// <param name="fsFile">The fs file.</param>
        /// <param name="cacheValidationErrors">The cache validation errors.</param>
        /// <returns></returns>
        private bool CheckCacheForZipFileUpdate(ZipFileStruct fsFile, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // The cache key is \Centerpoint\ + BasePath + \ + Version, so BasePath
            // "Images\B7\Logos" with Version 12 becomes "\Centerpoint\Images\B7\Logos\12". The
            // manual fallback below appends ".manual" to this same string.
            var basePath = @"\Centerpoint\" + fsFile.BasePath + @"\" + fsFile.Version;
            var fileName = fsFile.FileName;
            long? longFileSize = null;
            // The total size is passed only when size validation is switched on; otherwise null
            // goes through and only the chunk count and version are given.
            if (this.DoValidateCacheTotalFileSize())
            {
                longFileSize = fsFile.FileSize;
            }
            // errorRecords is shared by both IsCacheDataValid calls, so messages from the standard
            // check and the manual check collect in one list.
            var errorRecords = new List<string>();
            var hasValidCache = this.m_oDataAccessModule.IsCacheDataValid(basePath, fileName, fsFile.FileChunk, fsFile.Version.ToString(), longFileSize, ref errorRecords, false) == AutoloaderCacheCode.Success;

            // check for a cached manual zip file if the standard one doesn't exist.
            ZipFileStruct manualZipFile;
            // The manual zip is tried only after the standard entry fails. Its check passes no
            // file size and an extra false flag, unlike the standard call.
            if(!hasValidCache && GetManualZipFileFromCache(basePath, out manualZipFile))
            {
                hasValidCache =
                    m_oDataAccessModule.IsCacheDataValid(basePath + ".manual", manualZipFile.FileName, manualZipFile.FileChunk,
                                                        manualZipFile.Version.ToString(), null, ref errorRecords, false, false) == AutoloaderCacheCode.Success;
            }

            // Errors are reported only when neither the standard nor the manual copy validated. A
            // manual success discards whatever the failed standard check wrote to errorRecords.
            if (!hasValidCache && cacheValidationErrors != null && errorRecords.Count > 0)
            {
                foreach (string errorRecord in errorRecords)
                {
                    //record a validation error. Save info as best we can, only a couple of the fields can be determined at this stage.
                    AutoloaderServerSideUpdateRecord updateRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                    updateRecord.PKVersion = fsFile.Version;
                    var zippedBrand = string.Empty;
                    // The brand is the folder right after "Images\". For BasePath
                    // "Images\B7\Logos", IndexOf finds the start of "Images\", adding 7 (its
                    // length) leaves "B7\Logos", and cutting at the next backslash leaves "B7".
                    // Paths without "Images\" record no brand.
                    if (fsFile.BasePath.Contains(@"Images\"))
                    {
                        zippedBrand = fsFile.BasePath.Substring(fsFile.BasePath.IndexOf(@"Images\") + 7);
                        if (zippedBrand.Contains(@"\"))
                        {
                            zippedBrand = zippedBrand.Substring(0, zippedBrand.IndexOf(@"\"));
                        }
                        updateRecord.RecordBrandProcessed(zippedBrand);
                    }
                    cacheValidationErrors.RecordUpdateError(updateRecord, errorRecord);
                }
            }
            return hasValidCache;
        }

        /// <summary>
        /// Gets an object representing a manual zip file that is stored in the cache if any exists.
        /// </summary>
        /// <param name="sStandardCacheFilePath">The s cache file path.</param>
        /// <param name="fsManualFile">The fs manual file.</param>
        /// <returns></returns>
        public bool GetManualZipFileFromCache(String sStandardCacheFilePath, out ZipFileStruct fsManualFile)
        {
            // Starts false with an empty struct, so a missing manifest or any failure returns
            // false with a default fsManualFile.
            bool cachedManualFileFound = false;
            fsManualFile = new ZipFileStruct();
            
            try
            {
                //Retrieve the manual zip file manifest, this will tell us all about any manual zip files
                //that are available in the cache.
                var manualZipFilePath = sStandardCacheFilePath + ".manual" + "\\" + "ManualManifest.xml";
                string manualManifestData;

                // The manifest is read from <standard path>.manual\ManualManifest.xml, for example
                // "\Centerpoint\Images\B7\12.manual\ManualManifest.xml". Its text is parsed only
                // when GetManualImageManifest reports success.
                if(GetManualImageManifest(manualZipFilePath, out manualManifestData))
                {
                    cachedManualFileFound = GetZipFileFromManualManifest(manualManifestData, out fsManualFile ); 
                }
            }
            catch (Exception ex)
            {
                // Any exception from reading or parsing is logged and turned into a false result
                // instead of propagating to the cache check.
                cachedManualFileFound = false;
                PostMessageToLogFile("An error occurred while checking the cache for a manual zip file: " + ex.Message,"AutoloaderLib.GetManualZipFileFromCache");
            }
            return cachedManualFileFound;
        }

        /// <summary>
        /// Parses te manual image manifest and extracts the location information for the manual zip file.
        /// returns false if the manifest is empty or the information can't be parsed.
        /// </summary>
        /// <param name="manualZipFileManifest">The manual zip file manifest.</param>
        /// <param name="zipFileStruct">The zip file struct.</param>
        /// <returns></returns>
        private bool GetZipFileFromManualManifest(string manualZipFileManifest, out ZipFileStruct zipFileStruct)
        {
            bool manualZipFileFoundInManifest = false;
            // zipFileStruct stays a default struct when the manifest is empty. Callers must use
            // the return value, not the struct, to know whether anything was found.
            zipFileStruct = new ZipFileStruct();
            try
            {
                // if no manual zip is found return false
                if (!string.IsNullOrEmpty(manualZipFileManifest))
                {
                    // XDocument.Parse throws on malformed text; the catch below turns that into
                    // false.
                    XDocument xDoc = XDocument.Parse(manualZipFileManifest);
                    var elements = xDoc.Descendants("ZipFile");
                    // Each ZipFile element restarts the struct. With several elements only the
                    // last one's values come out, and one element is enough to return true.
                    foreach (XElement element in elements)
                    {
                        // Access defaults to true, so entries with no brandids attribute or an
                        // empty one are usable by the current user.
                        zipFileStruct = new ZipFileStruct {CurrentUserHasAccessToBrand = true};
                        foreach (var attribute in element.Attributes())
                        {
                            // Attribute names are matched in lowercase, so "FileName", "filename"
                            // and "FILENAME" all land in the same case.
                            switch (attribute.Name.ToString().ToLower())
                            {
                                case "filename":
                                    zipFileStruct.FileName = attribute.Value;
                                    break;
                                // Both spellings fill Version, so manifests written either way
                                // parse the same.
                                case "databaseversion":
                                case "datebaseversion": // bug in the server side code when generating the manual manifest
                                    // When the text is not a number, TryParse leaves 0 in the
                                    // field rather than throwing.
                                    Int32.TryParse(attribute.Value, out zipFileStruct.Version);
                                    break;
                                case "path":
                                    zipFileStruct.BasePath = attribute.Value;
                                    break;
                                case "filesize":
                                    Int32.TryParse(attribute.Value, out zipFileStruct.FileSize);
                                    break;
                                case "filechunk":
                                    Int32.TryParse(attribute.Value, out zipFileStruct.FileChunk);
                                    break;
                                case "fullrelease":
                                    Boolean.TryParse(attribute.Value, out zipFileStruct.FullRelease);
                                    break;
                                case "brandids":
                                    // continue skips to the next attribute of the element and
                                    // leaves CurrentUserHasAccessToBrand at its true default.
                                    if(string.IsNullOrEmpty(attribute.Value)) continue;

                                    var brandIds = new List<int>();
                                    // Ids are comma separated. Convert.ToInt32 throws on any piece
                                    // that is not a number, and the outer catch turns that into
                                    // false.
                                    string[] ids = attribute.Value.Split(',');
                                    foreach (string id in ids)
                                    {
                                        brandIds.Add(Convert.ToInt32(id));
                                    }
                                    // For example, "3,9" grants access if HasAccessToBrand accepts
                                    // 3 or 9; checking stops at the first match.
                                    if (brandIds.Count > 0)
                                    {
                                        // set it false to start and switch it if any of the brand ids match our users access
                                        zipFileStruct.CurrentUserHasAccessToBrand = false;
                                        foreach (int id in brandIds)
                                        {
                                            if (HasAccessToBrand(id))
                                            {
                                                zipFileStruct.CurrentUserHasAccessToBrand = true;
                                                break;
                                            }
                                        }
                                    }
                                    break;
                            }
                        }
                        // Set for each element after its attributes are read. An element counts as
                        // found even when every numeric parse failed.
                        manualZipFileFoundInManifest = true;
                    }
                }
            }
            catch (Exception ex)
            {
                manualZipFileFoundInManifest = false;
                PostMessageToLogFile("An error occurred trying to parse zip file data from the manual manifest: " + ex.Message, "AutoloaderLib.GetZipFileFromManualManifest");
            }

            return manualZipFileFoundInManifest;
        }

		/// <summary>
		/// Checks for centralized filtering rules update.
		/// </summary>
		/// <param name="centralizedFilteringRuleFiles">The centralized filtering rule files.</param>
        /// <param name="remoteManifest">The remote manifest.</param>
		/// <param name="downloadsAvailable">if set to <c>true</c> [downloads available].</param>
		/// <param name="errorMessages">The error messages.</param>
		/// <param name="failedSections">The failed sections.</param>
        /// <param name="cacheValidationErrors">The cache validation errors.</param>
		/// <returns></returns>
		private bool CheckForCentralizedFilteringRulesUpdate(out List<ZipFileStruct> centralizedFilteringRuleFiles, string remoteManifest, ref bool downloadsAvailable, ref string errorMessages, ref AutoloaderSectionsThatCanFail failedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // The out list is created first, so callers get an empty list, not null, on every
            // return path.
            centralizedFilteringRuleFiles = new List<ZipFileStruct>();

            if (string.IsNullOrEmpty(remoteManifest)) return false;

            XmlDocument doc = new XmlDocument();
            // Malformed XML, a missing attribute or a non-numeric value throws in the parsing
            // below. Nothing here catches it, so the exception reaches the caller.
            doc.LoadXml(remoteManifest);
            // Only children of Versioned/CentralizedProductFilterRuleVersionsFiles are read; each
            // child describes one rule file for one brand.
            XmlNode zipNode = doc.SelectSingleNode("//Versioned/CentralizedProductFilterRuleVersionsFiles");

            if (zipNode != null) //If there is an update and its not empty add it to the zip collection
            {
                foreach (XmlNode node in zipNode.ChildNodes)
                {
                    // Attribute lookup by indexer is case sensitive, so names must match exactly:
                    // "rulesversion" and "filechunk" are lowercase, while "FileName" and "Path"
                    // are capitalised.
                    int newRulesVersion = Int32.Parse(node.Attributes["rulesversion"].InnerText);

                    ZipFileStruct fsTemp = new ZipFileStruct();
                    fsTemp.FileName = node.Attributes["FileName"].InnerText;
                    fsTemp.BasePath = node.Attributes["Path"].InnerText;
                    fsTemp.FileChunk = Int32.Parse(node.Attributes["filechunk"].InnerText);
                    fsTemp.FileSize = Int32.Parse(node.Attributes["filesize"].InnerText);
                    fsTemp.BrandID = Int32.Parse(node.Attributes["brandid"].InnerText);

                    // Files for brands the user cannot reach are logged and dropped before any
                    // version or cache work.
                    if (!HasAccessToBrand(fsTemp.BrandID))
                    {
                        PostMessageToLogFile("Skipping " + fsTemp.FileName + " because of inaccessible brand " + fsTemp.BrandID.ToString() + ".", "AutoloaderLib.CheckForCentralizedFilteringRulesUpdate");
                    }
                    else
                    {
                        var localOrCachedRulesFound = false;

                        fsTemp.Version = newRulesVersion;
                        fsTemp.CurrentUserHasAccessToBrand = HasAccessToBrand(fsTemp.BrandID);
                        fsTemp.AddVersionToBasePath = true;
                        var rulesVersionInRegistry = GetCentralizedFilteringRuleVersionForBrand(fsTemp.BrandID);
                        // The manifest version is compared with the version stored for this brand.
                        // At or below the stored version, the path
                        // RootDirectory\BasePath\Version\CentralizedFilterRuleXMLFileName is
                        // built. When no file is there, the entry is kept with SkipRuleUpdate set;
                        // when the file exists, the entry is dropped.
                        if (fsTemp.Version <= rulesVersionInRegistry)
                        {
                            var rawXmlFile = CombinePath(RootDirectory, fsTemp.BasePath);
                            rawXmlFile = CombinePath(rawXmlFile, fsTemp.Version.ToString());
                            rawXmlFile = CombinePath(rawXmlFile, CentralizedFilterRuleXMLFileName);

                            if (!File.Exists(rawXmlFile))
                            {
                                localOrCachedRulesFound = true;
                                fsTemp.SkipRuleUpdate = true;
                            }
                        }
                        else if (fsTemp.Version > rulesVersionInRegistry)
                        {
                            // A version above the stored one, for example 15 against 14, is marked
                            // as wanted without looking at local files.
                            localOrCachedRulesFound = true;
                        }

                        // The cache is consulted only in the UpdateFromCacheOnly role and only
                        // when CPFRulesSkipCacheOnly is off. In any other case a wanted entry is
                        // added without touching the cache.
                        var checkCache = localOrCachedRulesFound &&
                                         (m_oCacheRole == CacheRoles.UpdateFromCacheOnly && !CPFRulesSkipCacheOnly);
                        
                        if (localOrCachedRulesFound) // if we have the rules we're good to go.
                        {
                            // With checkCache false, the short-circuit adds the entry directly;
                            // otherwise the entry is added only if the cached copy validates.
                            if (!checkCache ||
                                CheckCacheForCentralizedFilteringRulesUpdate(fsTemp, ref cacheValidationErrors))
                            {
                                centralizedFilteringRuleFiles.Add(fsTemp);
                            }
                        }
                    }
                }
            }
            // Entries are sorted by FileName followed by the version padded to six digits. "r.zip"
            // at version 42 (key "r.zip000042") therefore comes before version 105
            // ("r.zip000105"), where unpadded text would put "105" before "42". Versions longer
            // than six digits are not padded further.
            if (centralizedFilteringRuleFiles.Count > 1)
            {
                centralizedFilteringRuleFiles.Sort(delegate(ZipFileStruct a, ZipFileStruct b)
                {
                    string compareA = a.FileName + a.Version.ToString("000000");
                    string compareB = b.FileName + b.Version.ToString("000000");
                    return compareA.CompareTo(compareB);
                });
            }

            // True when at least one rule file is wanted.
            return (centralizedFilteringRuleFiles.Count > 0);
        }

        /// <summary>
        /// Checks the cache for centralized filtering rules update.
        /// </summary>
        /// <param name="zipFile">The zip file.</param>
        /// <param name="cacheValidationErrors">The cache validation errors.</param>
        /// <returns></returns>
        private bool CheckCacheForCentralizedFilteringRulesUpdate(ZipFileStruct zipFile, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // Uses the same cache key layout as the zip check, but with no manual fallback and no
            // brand parsing.
            var basePath = @"\Centerpoint\" + zipFile.BasePath + @"\" + zipFile.Version;
            var fileName = zipFile.FileName;
            long? longFileSize = null;
            if (this.DoValidateCacheTotalFileSize())
            {
                longFileSize = zipFile.FileSize;
            }
            var errorRecords = new List<string>();
            var hasValidCache = this.m_oDataAccessModule.IsCacheDataValid(basePath, fileName, zipFile.FileChunk, zipFile.Version.ToString(), longFileSize, ref errorRecords, false) == AutoloaderCacheCode.Success;

            // Unlike the zip check, error messages are recorded even when validation passed, as
            // long as any were returned.
            if (cacheValidationErrors != null && errorRecords.Count > 0)
            {
                foreach (string errorRecord in errorRecords)
                {
                    AutoloaderServerSideUpdateRecord updateRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                    cacheValidationErrors.RecordUpdateError(updateRecord, errorRecord);
                }
            }

            // A failed validation is also logged, and the caller then leaves the file out of its
            // list.
            if(!hasValidCache)
            {
                PostMessageToLogFile("Skipping " + zipFile.FileName + " because of the data in the cache is not valid.", "AutoloaderLib.CheckCacheForCentralizedFilteringRulesUpdate");    
            }
            
            return hasValidCache;
        }


        /// <summary>
        /// Check for new SQL to Access streams
        /// </summary>
        /// <param name="SqlToAccessDatabases">The SQL to access databases.</param>
        /// <param name="remoteManifest">The remote manifest.</param>
        /// <param name="DownloadsAvailable">if set to <c>true</c> [downloads available].</param>
        /// <param name="ErrorMessages">The error messages.</param>
        /// <param name="FailedSections">The failed sections.</param>
        /// <param name="cacheValidationErrors">The cache validation errors.</param>
        /// <returns></returns>
        private bool CheckSQLToAccessUpdate(
            ref List<DBStruct> SqlToAccessDatabases,
            string remoteManifest,
            ref bool DownloadsAvailable,
            ref string ErrorMessages,
            ref AutoloaderSectionsThatCanFail FailedSections,
            ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // Keyed by database name. Index 0 holds databaseinfo1 and index 1 holds databaseinfo2
            // from the manifest, and only the first Database element with a given name is stored.
            // The reply parsing below decrypts index 0 into Password and index 1 into
            // PasswordAccessKey.
            var localDatabaseInfo = new Dictionary<string, List<string>>();       //Holds any local database info such as the databse password and its encrypted access key.

            // The data access module is needed both for the service call and for the cache checks
            // below, so it is created here if missing.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            bool bInternalUser = false;

            string localXML = "";

            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlsettings = new XmlWriterSettings();
            xmlsettings.Indent = true;
            xmlsettings.OmitXmlDeclaration = true;
            // The request XML is built in sb through this writer. An element's attributes must be
            // written before its children, which is why the tld attributes are produced in a
            // separate pass before any Table element.
            XmlWriter writer = XmlWriter.Create(sb, xmlsettings);

            //Write out our XML format
            //Always look to the database or wherever we got our manifest from for this value as it is now driven by user security.
            writer.WriteStartElement("SqlToAccessTables");
            // new Guid(UserID) throws if UserID is not GUID text. The internal flag drives
            // skipforinternalusers, the service call and the cache-only password rule.
            bInternalUser = IsUserInternal(new Guid(UserID));
            writer.WriteAttributeString("IsInternalUser", bInternalUser.ToString());
            writer.WriteAttributeString("UserID", UserID);

            XmlDocument sqlXML = new XmlDocument();
            // With no manifest, the request still goes out as an empty SqlToAccessTables element
            // that carries only the user attributes.
            if (remoteManifest != null && remoteManifest.Length > 0)
            {
                sqlXML.LoadXml(remoteManifest);
                XmlElement el = sqlXML.DocumentElement;
                XmlNode xn = el.SelectSingleNode("Versioned");
                if (xn != null)
                {
                    XmlNode node = xn.SelectSingleNode("SqlToAccessTables");

                    // A manifest without SqlToAccessTables entries ends the check early with
                    // false, without calling the service.
                    if (node == null || node.ChildNodes.Count == 0)
                        return false;

                    // These values live outside the loop, so a Database element missing name, path
                    // or version reuses the previous element's value. usernameValue starts at "-1"
                    // and likewise carries over between Table elements.
                    string nameValue = "";
                    string filePathValue = "";
                    string versionValue = "";
                    string usernameValue = "-1";

                    // Filter GUID lists are kept per database: they are reset to null before each
                    // database's tables and loaded at most once each.
                    List<Guid> userGuids = null;
                    List<Guid> clientGroupingGuids = null;

                    foreach (XmlNode nodex in node)
                    {
                        if (nodex.NodeType == XmlNodeType.Element)
                        {
                            //determine if this database should exist depending on whether the database and client settings
                            //For now determine this with exe level security because we don't have the framework to do it
                            //at the user level.
                            bool bRemoveDb = false;
                            bool bCreateDatabaseOnly = false;
                            string databaseInfo1 = string.Empty;
                            string databaseInfo2 = string.Empty;
                            // Attribute names are matched exactly and in document order, which
                            // matters for the early break below.
                            foreach (XmlAttribute attr in nodex.Attributes)
                            {
                                if (attr.Name == "name")
                                {
                                    nameValue = attr.Value;
                                }
                                else if (attr.Name == "path")
                                {
                                    filePathValue = attr.Value;
                                }
                                else if (attr.Name == "version")
                                {
                                    versionValue = attr.Value;
                                }
                                else if (attr.Name == "skipforinternalusers")
                                {
                                    // For internal users, a true flag drops the database and stops
                                    // reading further attributes, so databaseinfo values that come
                                    // after it are not picked up.
                                    if(attr.Value.Equals("true", StringComparison.InvariantCultureIgnoreCase) && bInternalUser)
                                    {
                                        bRemoveDb = true;
                                        break;
                                    }
                                }
                                else if (attr.Name == "createdatabaseonly")
                                {
                                    if (attr.Value.Equals("true", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        bCreateDatabaseOnly = true;
                                    }
                                }
                                else if (attr.Name == "databaseinfo1")
                                {
                                    databaseInfo1 = attr.Value.ToString();
                                }
                                else if (attr.Name == "databaseinfo2")
                                {
                                    databaseInfo2 = attr.Value.ToString();
                                }
                            }

                            // The info is stored even for databases dropped from the request, so a
                            // reply database of the same name can still get its passwords.
                            if(!localDatabaseInfo.ContainsKey(nameValue))
                            {
                                localDatabaseInfo.Add(nameValue, new List<string>());
                                localDatabaseInfo[nameValue].Add(databaseInfo1);
                                localDatabaseInfo[nameValue].Add(databaseInfo2);
                            }
                            // A createdatabaseonly database is requested only while its file is
                            // absent. RootDirectory and the path are joined here by plain
                            // concatenation, not CombinePath.
                            if (bCreateDatabaseOnly)
                            {
                                if (File.Exists(RootDirectory + filePathValue))
                                {
                                    bRemoveDb = true;
                                }
                            }

                            // Database element shape: name, path, version, optional databaseinfo1
                            // and databaseinfo2, then tld1 to tldN, then one Table child per plain
                            // table or per filter GUID.
                            if (bRemoveDb == false)
                            {
                                writer.WriteStartElement("Database");
                                writer.WriteAttributeString("name", nameValue);
                                writer.WriteAttributeString("path", filePathValue);
                                writer.WriteAttributeString("version", versionValue);
                                if (!string.IsNullOrEmpty(databaseInfo1))
                                {
                                    writer.WriteAttributeString("databaseinfo1", databaseInfo1);
                                }
                                if (!string.IsNullOrEmpty(databaseInfo2))
                                {
                                    writer.WriteAttributeString("databaseinfo2", databaseInfo2);
                                }

                                // databaseinfo2 is Base64 text. It is decoded and decrypted to
                                // open the local database for reading its version table, and an
                                // empty value means no password.
                                var password = string.IsNullOrEmpty(databaseInfo2)
                                                   ? string.Empty
                                                   : LocalDatabaseHelper.DecryptSQLToAccessPassword(
                                                       Convert.FromBase64String(databaseInfo2));
                              
                                // oLocalVers reads the current table versions from the local copy;
                                // every CurrentVersion written below comes from it.
                                DBVersions oLocalVers = this.GetLocalDBVersionsTable(nameValue, filePathValue, password);
                                var newTableLevelDataNames = new HashSet<string>();

                                //Put the cached/client select parent/vendors tables into the XML
                                int tableLevelDataVersion = 0;
                                // The first pass only emits tld attributes on the Database
                                // element, and the counter runs across all tables of the database.
                                // A table Clients with vendors and parents both True gives tld1 =
                                // "CLIENTS" + separator + "vendors" and tld2 = "CLIENTS" +
                                // separator + "parents", and the next flagged table continues at
                                // tld3.
                                foreach (XmlNode nodexx in nodex)
                                {
                                    if (nodexx.NodeType == XmlNodeType.Element)
                                    {
                                        string tableName = string.Empty;
                                        string parents = string.Empty;
                                        string vendors = string.Empty;
                                        foreach (XmlAttribute attr in nodexx.Attributes)
                                        {
                                            string attributeName = attr.Name;
                                            string attributeValue = attr.Value;
                                            //We have a table
                                            if (attributeName == "name")
                                            {
                                                // The name is uppercased so the tld names echoed in
                                                // the reply match the uppercase keys of
                                                // AllTableLevelData.
                                                tableName = attributeValue.ToUpper();
                                            }
                                            else if (attributeName == "subtabledata" && attributeValue == "UserOrVendorClient")
                                            {
                                                // UserOrVendorClient implies vendors. A later
                                                // vendors attribute on the same element overrides
                                                // this, because attributes are read in order.
                                                vendors = "True";
                                            }
                                            if (attributeName == "vendors")
                                            {
                                                vendors = attributeValue;
                                            }
                                            else if (attributeName == "parents")
                                            {
                                                parents = attributeValue;
                                            }
                                        }

                                        // add the client + vendor tabledata if the client and/or the vendor is selected
                                        if (string.Equals(vendors, "True", StringComparison.OrdinalIgnoreCase))
                                        {
                                            // Vendors is tested before parents, so when both are
                                            // set the vendors entry gets the lower tld number.
                                            ++tableLevelDataVersion;
                                            string tableLevelDataName = tableName + SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR + "vendors";
                                            writer.WriteAttributeString("tld" + tableLevelDataVersion.ToString(), tableLevelDataName);
                                            newTableLevelDataNames.Add(tableLevelDataName);
                                        }
                                        // add the client + parents tabledata child if the client and/or the parents is selected
                                        if (string.Equals(parents, "True", StringComparison.OrdinalIgnoreCase))
                                        {
                                            ++ tableLevelDataVersion;
                                            string tableLevelDataName = tableName + SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR + "parents";
                                            writer.WriteAttributeString("tld" + tableLevelDataVersion.ToString(), tableLevelDataName);
                                            newTableLevelDataNames.Add(tableLevelDataName);
                                        }
                                    }
                                }

                                userGuids = null;
                                clientGroupingGuids = null;

                                // The second pass writes the Table children, now that all Database
                                // attributes are out.
                                foreach (XmlNode nodexx in nodex)
                                {
                                    if (nodexx.NodeType == XmlNodeType.Element)
                                    {
                                        string tableName = "";
                                        string subTableData = string.Empty;
                                        SQLToAccessFilterType filterCriteriaType = SQLToAccessFilterType.None;
                                        string selectedDataIsVendor = string.Empty;
                                        //we have a table, what type does it hold
                                        foreach (XmlAttribute attr in nodexx.Attributes)
                                        {
                                            if (attr.Name == "name")
                                            {
                                                tableName = attr.Value;
                                            }
                                            else if (attr.Name == "version")
                                            {
                                                // The table's version attribute from the manifest
                                                // goes out as the Table version value. It stays set
                                                // for later tables that lack one.
                                                usernameValue = attr.Value;
                                            }
                                            else if (attr.Name == "subtabledata")
                                            {
                                                // Only these three values make a filtered table; any
                                                // other subtabledata leaves the filter type None and
                                                // the table is sent as a plain one.
                                                // UserOrVendorClient is handled as UserClients with
                                                // the vendor flag set.
                                                switch (attr.Value)
                                                {
                                                    case "UserClients":
                                                        subTableData = attr.Value;
                                                        filterCriteriaType = SQLToAccessFilterType.Client;
                                                        break;
                                                    case "ClientGroupings":
                                                        subTableData = attr.Value;
                                                        filterCriteriaType = SQLToAccessFilterType.ClientGrouping;
                                                        break;
                                                    case "UserOrVendorClient":
                                                        subTableData = "UserClients";
                                                        filterCriteriaType = SQLToAccessFilterType.Client;
                                                        selectedDataIsVendor = "True";
                                                        break;
                                                }
                                            }
                                            else if (attr.Name == "vendors")
                                            {
                                                selectedDataIsVendor = attr.Value;
                                            }
                                        }
                                        //Determine if this table has any sub data
                                        if (filterCriteriaType != SQLToAccessFilterType.None)
                                        {
                                            List<Guid> guids = null;
                                            // Client and ClientGrouping filters read their GUIDs
                                            // from the local version table once per database and
                                            // reuse them for later tables of the same kind.
                                            if (filterCriteriaType == SQLToAccessFilterType.Client)
                                            {
                                                if (userGuids == null)
                                                {
                                                    userGuids = oLocalVers.GetAllFiltersInTable(SQLToAccessFilterType.Client);
                                                }
                                                guids = userGuids;
                                            }
                                            else if (filterCriteriaType == SQLToAccessFilterType.ClientGrouping)
                                            {
                                                if (clientGroupingGuids == null)
                                                {
                                                    clientGroupingGuids = oLocalVers.GetAllFiltersInTable(SQLToAccessFilterType.ClientGrouping);
                                                }
                                                guids = clientGroupingGuids;
                                            }
                                            
                                            // One Table element is written per GUID. With no
                                            // GUIDs, the table is left out of the request
                                            // entirely.
                                            foreach (Guid tempUsername in guids)
                                            {
                                                writer.WriteStartElement("Table");
                                                writer.WriteAttributeString("name", tableName);
                                                writer.WriteAttributeString("version", usernameValue);
                                                writer.WriteAttributeString("GUIDRecord", tempUsername.ToString());

                                                string tempSubTableData;
                                                // The vendor form is restored for the request, so a
                                                // UserOrVendorClient table, or a UserClients table
                                                // with vendors True, goes out as UserOrVendorClient.
                                                if (subTableData == "UserClients" && string.Equals(selectedDataIsVendor, "True", StringComparison.OrdinalIgnoreCase))
                                                {
                                                    tempSubTableData = "UserOrVendorClient";
                                                }
                                                else
                                                {
                                                    tempSubTableData = subTableData;
                                                }
                                                writer.WriteAttributeString("subtabledata", tempSubTableData);
                                                // Versions are looked up per GUID under the table
                                                // name plus "_Version", for example
                                                // "Orders_Version".
                                                int currTableVersion = oLocalVers.GetTableVersion(tempUsername, tableName + "_Version");
                                                writer.WriteAttributeString("CurrentVersion", currTableVersion.ToString());
                                                writer.WriteEndElement();
                                            }

                                            // continue keeps a filtered table from also getting
                                            // the plain, GUID-less Table element below.
                                            continue;
                                        }

                                        //Determine what the current version of the file/table that we have is
                                        writer.WriteStartElement("Table");
                                        writer.WriteAttributeString("name", tableName);
                                        writer.WriteAttributeString("version", usernameValue);

                                        // Plain tables use Guid.Empty for their version lookup.
                                        int currVers = oLocalVers.GetTableVersion(Guid.Empty, tableName + "_Version");
                                        writer.WriteAttributeString("CurrentVersion", currVers.ToString());
                                        writer.WriteEndElement();
                                    }
                                }

                                writer.WriteEndElement();     //Ends Database
                            }
                        }
                    }
                }
            }
            writer.WriteEndElement();     //Ends SQlToAccessTables
            // The writer is flushed and closed before sb is read, so all closing tags are present
            // in localXML.
            writer.Flush();
            writer.Close();

            //Always look to the database or wherever we got our manifest from for this value as it is now driven by user security.
            localXML = sb.ToString();

            // The session is checked only after the request XML is complete. An invalid session
            // returns false without calling the service.
            if (!IsSessionIdValid())
            {
                return false;
            }
            // Passed by ref: it starts as an empty element and is replaced by the service's reply.
            // The last argument is true only in the UpdateFromServerAndPopulateFullCache role.
            string sqlToAccessXML = "<SqlToAccessTables></SqlToAccessTables>";
            //Have Webservice compare by passing both _XmlLocal and sqlToAccessXML
            ZALDETIA.Autoloader.AutoloaderReturnCode ret = this.m_oDataAccessModule.CheckSqlToAccessUpdate(ref sqlToAccessXML, localXML, bInternalUser, UpdateServer, SessionID, m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache);
            XmlElement xn1 = null;
            // Only ErrorSuccess leads to parsing the reply, which is loaded into the same sqlXML
            // document that held the manifest.
            if (ret == ZALDETIA.Autoloader.AutoloaderReturnCode.ErrorSuccess)
            {
                //Create a list of the tables for this XML document.
                new XmlDocument();
                sqlXML.LoadXml(sqlToAccessXML);
                XmlElement el = sqlXML.DocumentElement;
                xn1 = el;
            }

            // A missing reply, or a reply with no databases, returns false and leaves
            // SqlToAccessDatabases as the caller passed it.
            if (xn1 == null || xn1.ChildNodes.Count == 0)
            {
                return false;
            }

            // From here the list is rebuilt from the reply alone.
            SqlToAccessDatabases = new List<DBStruct>();

            foreach (XmlNode node in xn1)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    //We have a database, determine how many filters it is going to handle
                    DBStruct dbTemp = new DBStruct();
                    dbTemp.alTables = new System.Collections.ArrayList();
                    dbTemp.AllTableLevelData = new Dictionary<string, TableLevelData>();

                    foreach (XmlAttribute attr in node.Attributes)
                    {
                        if (attr.Name == "name")
                        {
                            dbTemp.DBName = attr.Value;
                        }
                        else if (attr.Name == "path")
                        {
                            dbTemp.DBPath = attr.Value;
                        }
                        else if (attr.Name == "version")
                        {
                            dbTemp.DBVersion = attr.Value;
                        }
                        else if (attr.Name == "DLNewDB")
                        {
                            // DLNewDB "1" marks the whole database for download; any other value
                            // leaves DownloadNewDB false.
                            dbTemp.DownloadNewDB = (attr.Value == "1");
                        }
                        else if (attr.Name.StartsWith("tld"))
                        {
                            // A tld value such as "CLIENTS" + separator + "parents" is split on
                            // the separator. The first part, uppercased, keys AllTableLevelData,
                            // and the second part sets IncludeParentClients or
                            // IncludeVendorClients. Any other suffix creates the entry but sets no
                            // flag.
                            var tableLevelDataNameSplit = attr.Value.Split(new[] { SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR }, StringSplitOptions.None);
                            var tableName = tableLevelDataNameSplit[0].ToUpper();
                            TableLevelData tableLevelData;
                            if (!dbTemp.AllTableLevelData.TryGetValue(tableName, out tableLevelData))
                            {
                                tableLevelData = new TableLevelData();
                                dbTemp.AllTableLevelData[tableName] = tableLevelData;
                            }
                            switch (tableLevelDataNameSplit[1])
                            {
                                case "parents":
                                    tableLevelData.IncludeParentClients = true;
                                    break;
                                case "vendors":
                                    tableLevelData.IncludeVendorClients = true;
                                    break;
                            }
                        }
                    }

                    //Set the password for this database
                    if (localDatabaseInfo.ContainsKey(dbTemp.DBName))
                    {
                        // Passwords come from the manifest side, not from the reply. Index 0
                        // becomes Password and index 1 PasswordAccessKey, each Base64 decoded and
                        // decrypted, with empty values staying empty. A reply database not named
                        // in the manifest gets neither.
                        if (localDatabaseInfo[dbTemp.DBName].Count >= 1)
                        {
                            string encryptedPassword = localDatabaseInfo[dbTemp.DBName][0];
                            dbTemp.Password = string.IsNullOrEmpty(encryptedPassword) ? string.Empty : LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(encryptedPassword));
                        }
                        if (localDatabaseInfo[dbTemp.DBName].Count >= 2)
                        {
                            string encryptedPasswordAccessKey = localDatabaseInfo[dbTemp.DBName][1];
                            dbTemp.PasswordAccessKey = string.IsNullOrEmpty(encryptedPasswordAccessKey) ? string.Empty : LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(encryptedPasswordAccessKey));
                        }
                    }

                    //Now go through each of the tables that are in this database.
                    foreach (XmlNode nodex in node.ChildNodes)
                    {
                        if (nodex.NodeType == XmlNodeType.Element)
                        {
                            //We have a table, what type does it hold
                            DBTable tableTemp = new DBTable();
                            string subTableData = string.Empty;

                            foreach (XmlAttribute attr in nodex.Attributes)
                            {
                                if (attr.Name == "name")
                                {
                                    tableTemp.TableName = attr.Value;
                                }
                                else if (attr.Name == "version")
                                {
                                    // Int32.Parse throws on a non-numeric version. CurrentVersion
                                    // stays text and is converted later for the incremental update
                                    // list.
                                    tableTemp.NewVersion = Int32.Parse(attr.Value);
                                }
                                else if (attr.Name == "GUIDRecord")
                                {
                                    tableTemp.GUID = new Guid(attr.Value);
                                }
                                else if (attr.Name == "CurrentVersion")
                                {
                                    tableTemp.CurrentVersion = attr.Value;
                                }
                                else if (attr.Name == "subtabledata")
                                {
                                    subTableData = attr.Value;
                                }
                            }
                            if (!string.IsNullOrEmpty(subTableData))
                            {
                                // The vendor variant is stored as UserClients plus
                                // IncludeVendorClients on the table's entry, which is created here
                                // if the tld attributes did not already make one.
                                if (subTableData == "UserOrVendorClient")
                                {
                                    subTableData = "UserClients";
                                    TableLevelData tld;
                                    if (!dbTemp.AllTableLevelData.TryGetValue(tableTemp.TableName.ToUpper(), out tld))
                                    {
                                        tld = new TableLevelData();
                                        dbTemp.AllTableLevelData[tableTemp.TableName.ToUpper()] = tld;
                                    }
                                    tld.IncludeVendorClients = true;
                                }
                                tableTemp.SubTableData = subTableData;
                            }
                            dbTemp.alTables.Add(tableTemp);
                        }
                    }

                    //If we are updating from the cache only, we should allow this to be done at the password level.
                    bool bPasswordProtected = ((m_oCacheRole == CacheRoles.UpdateFromCacheOnly) && !bInternalUser);

                    // Cache-only runs for non-internal users count as password protected: a
                    // missing cache then becomes a section failure instead of a download.
                    bool bFoundProblem = false;
                    // The cache is checked only when SkipManifestCacheCheck is off and one of
                    // these holds: running from the service, populating the full cache for a
                    // cache-population database, password protected, or downloads not yet marked
                    // available. DownloadsAvailable is ref and is set true below, so once one
                    // database sets it, later databases in this call skip the cache unless another
                    // condition holds. Otherwise the database is added directly.
                    if (!SkipManifestCacheCheck &&
                        (RunningFromService || (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache && dbTemp.ForCachePopulation) || bPasswordProtected || !DownloadsAvailable))
                    {
                        bool bHasValidCache = true;

                        // A full download, or a missing local file for a non-cache-population
                        // database, needs the whole database in the cache; otherwise each table's
                        // incremental updates are checked.
                        if (dbTemp.DownloadNewDB || (!dbTemp.ForCachePopulation && !File.Exists(RootDirectory + dbTemp.DBPath)))
                        {
                            //We don't have the database downloaded so check and see if we can get it from the cache.
                            bHasValidCache = CheckCacheForSqlToAccessData(dbTemp, bInternalUser, ref cacheValidationErrors);
                        }
                        else
                        {
                            // check the cache for every incremental update each table needs
                            foreach (DBTable table in dbTemp.alTables)
                            {
                                // Check for updates
                                SqlToAccessIncrementalUpdateList updateList = new SqlToAccessIncrementalUpdateList();
                                // The list covers updates from the table's CurrentVersion up to
                                // NewVersion, for example from 10 to 13. If the list cannot be
                                // built, the cache is treated as invalid.
                                bool bGotXMLList = GetListOfXMLRowUpdates(
                                            ref updateList, dbTemp.DBName, table.TableName, bInternalUser, table.GUID, Convert.ToInt32(table.CurrentVersion),
                                            Convert.ToInt32(table.NewVersion));

                                if (bGotXMLList)
                                {
                                    foreach (SqlToAccessIncrementalUpdate update in updateList)
                                    {
                                        // Check our cache for the sql to access data
                                        List<string> errorRecords = new List<string>();
                                        // The first update missing from the cache stops the update
                                        // loop and then the table loop. Error records are copied
                                        // only for updates whose check passed, because the break
                                        // skips the copy for the failing one.
                                        if (!CheckCacheForSqlToAccessIncrementalUpdate(dbTemp, table, bInternalUser, update, ref errorRecords))
                                        {
                                            bHasValidCache = false;
                                            break;
                                        }
                                        if (cacheValidationErrors != null && errorRecords.Count > 0)
                                        {
                                            foreach (string errorRecord in errorRecords)
                                            {
                                                AutoloaderServerSideUpdateRecord updateRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation));
                                                cacheValidationErrors.RecordUpdateError(updateRecord, errorRecord);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    bHasValidCache = false;
                                }

                                if (!bHasValidCache) break;
                            }
                        }
                        // A valid cache still adds the database, except when running from the
                        // service or when populating the full cache for a cache-population
                        // database. In those two cases confirming the cache is all that happens
                        // and nothing is added.
                        if (bHasValidCache)
                        {
                            //if we are running from the service or populating the full cache, dont' get anything and don't add it to the list.
                            if (!RunningFromService && (!(m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache && dbTemp.ForCachePopulation)))
                            {
                                //we are downloading from the cache, don't need to do anything about downloads available since if its possible this is all done from the local machine anyway.
                                bFoundProblem = true;
                            }
                        }
                        else
                        {
                            // Protected runs cannot fall back to the server. The failure is
                            // appended to ErrorMessages as the numeric section value, a colon, the
                            // database name and a newline, and the section flag is ORed into
                            // FailedSections. The database is not added.
                            if (bPasswordProtected)
                            {
                                ErrorMessages += ((int)AutoloaderSectionsThatCanFail.SQLToAccessDatabases).ToString() + ":" + dbTemp.DBName + "\n";
                                FailedSections |= AutoloaderSectionsThatCanFail.SQLToAccessDatabases;
                            }
                            else
                            {
                                // Otherwise the database is queued for download and
                                // DownloadsAvailable is raised for the caller.
                                bFoundProblem = true;
                                DownloadsAvailable = true;
                            }
                        }
                    }
                    else
                    {
                        bFoundProblem = true;
                    }

                    if (bFoundProblem)
                    {

                        SqlToAccessDatabases.Add(dbTemp);
                    }
                }
            }


            // True when at least one database was queued.
            return (SqlToAccessDatabases != null && SqlToAccessDatabases.Count > 0);
        }

        /// <summary>
        /// Sends the failure email if required.
        /// </summary>
        /// <param name="Message">The message.</param>
        /// <returns></returns>
        public bool SendFailureEmailIfRequired(string Message)
        {
            bool bSent = false;

            // Missing mail settings or an earlier attempt return true without sending, so callers
            // see that as nothing to do rather than a failure.
            if (EmailServer == "" ||
                EmailTo == "" ||
                EmailFrom == "" ||
                bErrorEmailSent)
            {
                return true;
            }

            // The flag is set before sending, so a failed send is not retried. It is shared with
            // SendMailForThrottling, which also stops sending once it is set.
            bErrorEmailSent = true;

            try
            {
                System.Net.Mail.MailMessage oMail = new System.Net.Mail.MailMessage();

                oMail.From = new System.Net.Mail.MailAddress(EmailFrom);

                // Recipients come from EmailTo split on semicolons.
                SetToAddresses(EmailTo, oMail);

                oMail.IsBodyHtml = false;
                oMail.Priority = System.Net.Mail.MailPriority.High;
                // The body names the executing assembly's path and the machine name, so the report
                // identifies which install failed.
                oMail.Body = "Autoloader failed to update the terminal server located at " +
                    Assembly.GetExecutingAssembly().Location + " on " +
                    System.Environment.MachineName + " with the follow message: \n\n" + Message;
                // The subject carries the current time, formatted with the current thread's
                // culture.
                oMail.Subject = "Autoloader Failure: " +
                    System.DateTime.Now.ToString(Thread.CurrentThread.CurrentCulture);

                System.Net.Mail.SmtpClient oSmtpClient = new System.Net.Mail.SmtpClient(EmailServer);

                oSmtpClient.Send(oMail);

                bSent = true;
            }
            catch (Exception ex)
            {
                // Send errors, including malformed addresses, are logged together with the
                // original message and reported as false.
                oLogUtil.PostMessage(
                    "Failed attempt to email autoloader error: " +
                    ex.Message + " The message being sent was " + Message,
                    "AutoloaderLib.SendFailureEmail");

                bSent = false;
            }

            return bSent;
        }

        /// <summary>
        /// Sends the mail for throttling.
        /// </summary>
        /// <param name="sTo">The s to.</param>
        /// <param name="sMessage">The s message.</param>
        /// <returns></returns>
        public bool SendMailForThrottling(string sTo, string sMessage)
        {
            // Runs before the checks below read EmailServer and EmailFrom. EmailTo is not required
            // here, because recipients come from sTo.
            ParseTerminalServicePathsConfig();
            bool bSent = false;

            if (EmailServer == "" ||
                EmailFrom == "" ||
                bErrorEmailSent)
            {
                return true;
            }

            // This is the same one-shot flag as the failure mail: after it is set, any failure or
            // throttling mail returns true without sending.
            bErrorEmailSent = true;

            try
            {
                System.Net.Mail.MailMessage oMail = new System.Net.Mail.MailMessage();

                oMail.From = new System.Net.Mail.MailAddress(EmailFrom);
                SetToAddresses(sTo, oMail);
                oMail.IsBodyHtml = false;
                oMail.Priority = System.Net.Mail.MailPriority.High;
                oMail.Body = sMessage;
                oMail.Subject = " Maximum Throttling Count Exceeded : " + 
                    System.DateTime.Now.ToString(Thread.CurrentThread.CurrentCulture);

                System.Net.Mail.SmtpClient oSmtpClient = new System.Net.Mail.SmtpClient(EmailServer);

                oSmtpClient.Send(oMail);

                bSent = true;
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage(
                    "Failed attempt to email autoloader error: " +
                    ex.Message + " The message being sent was " + sMessage,
                    "AutoloaderLib.SendFailureEmail");

                bSent = false;
            }

            return bSent;
        }

        /// <summary>
        /// Adds each non-empty trimmed address. MailAddressCollection.Add throws FormatException on
        /// a malformed one, which the calling send methods catch and log.
        /// </summary>
        private static void SetToAddresses(string to, System.Net.Mail.MailMessage message)
        {
            List<string> toAddresses = GetAddresses(to);
            foreach ( string address in toAddresses )
            {
               message.To.Add( address );
            }
            return;
        }

        /// <summary>
        /// Splits on ';', trims each piece and drops blanks, so "one; ;two;" gives ["one", "two"]
        /// and an empty string gives an empty list.
        /// </summary>
        private static List<string> GetAddresses(string list)
        {
            List<string> result = new List<string>();
            string address = "";

            String[] Strings = list.Split( new Char [] {';'} );
            
            foreach (String Str in Strings)
            {
                address = Str.Trim();
                if ( address.Length > 0 )
                    result.Add( address );
            }
            return result;
        }

        /// <summary>
        /// Checks if manifest files were zipped.
        /// </summary>
        /// <param name="sRemoteManifest">The s remote manifest.</param>
        /// <param name="bZipped">if set to <c>true</c> [b zipped].</param>
        /// <returns></returns>
        private bool CheckIfManifestFilesWereZipped(string sRemoteManifest, ref bool bZipped)
        {
            // Returns whether the root element has a zipped attribute; bZipped changes only when
            // it does.
            bool bFound = false;

            if (sRemoteManifest != null && sRemoteManifest.Length > 0)
            {
                var xd = new XmlDocument();
                // LoadXml throws on malformed text, and nothing here catches it.
                xd.LoadXml(sRemoteManifest);
                if (xd.DocumentElement != null && xd.DocumentElement.Attributes != null)
                {
                    XmlNode xn1 = xd.DocumentElement.Attributes.GetNamedItem("zipped");

                    if (xn1 != null)
                    {
                        // TryParse sets bZipped to false for text other than true or false, but
                        // bFound is still true because the attribute exists.
                        Boolean.TryParse(xn1.Value, out bZipped);
                        bFound = true;
                    }
                }
            }
            return bFound;
        }

        /// <summary>
        /// Adds the centerpoint database version entry.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <param name="version">The version.</param>
        public void AddCenterpointDatabaseVersionEntry(string databaseLocation, VersionsSet version)
        {
            // the access version didn't always remember what set it was
            // so the local database and the version table will say we need set 26243 when obviously it should be past set 26352 since it has contents from that set
            // this addition works around that by just inserting a new versioning entry in the database

            DataProviderType providerType = DBFactory.GetDataProviderType(databaseLocation);
            // The provider type and password are resolved from databaseLocation alone.
            var password = DBFactory.GetPassword(providerType, databaseLocation);
            // The connection is opened only for this insert and is disposed by the using block
            // even if the insert throws.
            using (var conn = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, databaseLocation, password)))
            {
                conn.Open();
                // Inserts CurrentVersion = HighestCurrentVersion + 1 with the set's number, so
                // highest version 41 in set 7 writes (42, 7). Both values are numbers formatted
                // into the SQL text.
                var command = DBFactory.GetCommand(providerType, "insert into DatabaseVersion (CurrentVersion, SetNumber) Values (" + Convert.ToInt32(version.HighestCurrentVersion + 1).ToString() + ", " + version.SetNumber.ToString() + ")", conn);
                command.ExecuteNonQuery();
                conn.Close();
            }
        }

        /// <summary>
        /// Updates the last update date for users.
        /// </summary>
        /// <param name="oleConnection">The ole connection.</param>
        private void UpdateLastUpdateDateForUsers(System.Data.Common.DbConnection oleConnection)
        {
            // Clears UserLastUpdated on every row of users. It uses the class's
            // m_eDataProviderType with the caller's connection, which must already be open; the
            // caller keeps ownership of that connection.
            System.Data.Common.DbCommand oleCommand = DBFactory.GetCommand(m_eDataProviderType, "UPDATE users SET UserLastUpdated = null", oleConnection);
            oleCommand.CommandType = System.Data.CommandType.Text;
            oleCommand.ExecuteNonQuery();
        }
        #endregion

    }
}
