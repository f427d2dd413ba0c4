/*
 * Decides which branded databases, zip files and centralized filtering rule packages need to be
 * downloaded or can be taken from a local cache, and removes expanded zip folders from disk.
 * CheckBrandedDatabaseUpdate reads the server manifest, sends the local table versions to the data
 * access module, and turns the reply into DBStruct entries. CheckForZipFileUpdate and
 * CheckForCentralizedFilteringRulesUpdate read their own manifest sections into ZipFileStruct
 * lists, which are sorted by file name and version. All three consult the cache role and a
 * cache-validation helper, and the zip and rule cache checks report their validation messages into
 * the shared AutoloaderServerSideUpdateRecordList. The ref download flag that one manifest item
 * sets changes how later items in the same loop are treated.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using System.Security.Cryptography;
using System.Data.Odbc;
using System.Runtime.InteropServices;
using ZALDETIA.AutoloaderLib.Shared;
using System.Xml.Serialization;
using System.Web;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Brand Database Methods ******************
        /// <summary>
        /// Returns true when at least one DBStruct ends up in BrandedDatabases. It works in two
        /// phases: first it builds an XML list of every database and table named in the manifest,
        /// with the locally installed table version; then it sends that list to the data access
        /// module and rebuilds DBStructs from the server's reply, keeping those that the cache role
        /// and service mode call for. ErrorMessages, FailedSections and DownloadAvailable are only
        /// added to, never reset, so a caller can chain several checks through them.
        /// </summary>
        private bool CheckBrandedDatabaseUpdate(ref List<DBStruct> BrandedDatabases, string ServerManifest, ref bool DownloadAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, bool ForCachePopulation, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
          
            // Maps a database name to its optional support manifest name from the request phase,
            // so the reply phase can copy it onto the matching DBStruct. A second database with
            // the same name and a manifest attribute makes Add throw.
            Dictionary<string, string> BrandedDatabaseManifests = new Dictionary<string, string>();
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            // Stays -1 when ForCachePopulation is set, because local versions are then never read,
            // so every Table sent to the server carries CurrentVersion -1.
            int CurrentVersion = -1;
            string localDBVersions = "";
            StringBuilder outStringBuilder = new StringBuilder();
            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;
            // Builds the request body in memory without an XML declaration. The root opened here
            // is closed even when the manifest is empty, which gives an empty
            // BrandedDatabaseTables element.
            XmlWriter locDBVersionsSerializer = XmlWriter.Create(outStringBuilder, xws);
            locDBVersionsSerializer.WriteStartElement("BrandedDatabaseTables");
            XmlDocument ManifestDocument = new XmlDocument();

            if (!String.IsNullOrEmpty(ServerManifest))
            {
                ManifestDocument.LoadXml(ServerManifest);
                // Only the BrandedDatabaseTables child of the Versioned section is read. A
                // manifest without a Versioned element falls through and still sends an empty
                // request.
                XmlNode oNode = ManifestDocument.DocumentElement.SelectSingleNode("Versioned");
                if (oNode != null)
                {
                    XmlNode innerNode = oNode.SelectSingleNode("BrandedDatabaseTables");

                    // A Versioned section whose BrandedDatabaseTables is missing or has no
                    // children ends the check before the server is contacted.
                    if (innerNode == null || innerNode.ChildNodes.Count == 0)
                        return false;


                    string sTableName = "";
                    string sPath = "";
                    string sVersion = "";
                    string attributeSubTableData = "";
                    // sNewVersion is filled from each table's name attribute and sManifestName
                    // from its version attribute, and each is written back under that same
                    // attribute name.
                    string sNewVersion = "";
                    string sManifestName = "-1";
                    // Fetched only when a UserClients table is first met, and reused for later
                    // tables once it holds a list.
                    List<Guid> userClients = null;
                    foreach (XmlNode oDBNode in innerNode)
                    {
                        if (oDBNode.NodeType == XmlNodeType.Element)
                        {
                            string supportManifestName = null;
                            // Attribute names are compared lower-cased, so Name, NAME and name all
                            // match; unknown attributes are ignored.
                            foreach (XmlAttribute oAttr in oDBNode.Attributes)
                            {
                                switch (oAttr.Name.ToLower())
                                {
                                    case "name":
                                        sTableName = oAttr.Value;
                                        break;
                                    case "path":
                                        sPath = oAttr.Value;
                                        break;
                                    case "version":
                                        sVersion = oAttr.Value;
                                        break;
                                    case "manifest":
                                        supportManifestName = oAttr.Value;
                                        break;
                                }
                            }


                            // Each manifest database is echoed to the server with its name, path
                            // and version so that the reply can be matched back; its Table
                            // children are written inside this element.
                            locDBVersionsSerializer.WriteStartElement("Database");
                            locDBVersionsSerializer.WriteAttributeString("name", sTableName);
                            locDBVersionsSerializer.WriteAttributeString("path", sPath);
                            locDBVersionsSerializer.WriteAttributeString("version", sVersion);

                            if (!String.IsNullOrEmpty(supportManifestName))
                            {                                
                                BrandedDatabaseManifests.Add(sTableName, supportManifestName);
                            }

                            foreach (XmlNode oTableNode in oDBNode)
                            {
                                if (oTableNode.NodeType == XmlNodeType.Element)
                                {

                                    // Reset for every table so that a UserClients marker does not
                                    // carry over to the next table.
                                    attributeSubTableData = "";

                                    foreach (XmlAttribute oAttr in oTableNode.Attributes)
                                    {
                                        switch (oAttr.Name.ToLower())
                                        {
                                            case "name":
                                                sNewVersion = oAttr.Value;
                                                break;
                                            case "version":
                                                sManifestName = oAttr.Value;
                                                break;
                                            case "subtabledata":
                                                attributeSubTableData = oAttr.Value;
                                                break;
                                        }
                                    }


                                    // tables whose data is split into one set per client GUID
                                    if (!String.IsNullOrEmpty(attributeSubTableData) && attributeSubTableData == "UserClients")
                                    {
                                        // repeat the table entry for every client
                                        if (attributeSubTableData == "UserClients" && userClients == null)
                                            userClients = this.GetUserClients();

                                        // Example: with two client GUIDs, one manifest table
                                        // produces two Table elements that differ only in
                                        // GUIDRecord and in the local version read for that
                                        // client.
                                        foreach (Guid clientId in userClients)
                                        {
                                            locDBVersionsSerializer.WriteStartElement("Table");
                                            locDBVersionsSerializer.WriteAttributeString("name", sNewVersion);
                                            locDBVersionsSerializer.WriteAttributeString("version", sManifestName);
                                            locDBVersionsSerializer.WriteAttributeString("GUIDRecord", clientId.ToString());
                                            if (!ForCachePopulation)
                                                CurrentVersion = this.GetLocalDBTableVersion(sTableName, sPath, sNewVersion, clientId);
                                            locDBVersionsSerializer.WriteAttributeString("CurrentVersion", CurrentVersion.ToString());
                                            locDBVersionsSerializer.WriteEndElement();
                                        }
                                    }
                                    else
                                    {
                                        locDBVersionsSerializer.WriteStartElement("Table");
                                        locDBVersionsSerializer.WriteAttributeString("name", sNewVersion);
                                        locDBVersionsSerializer.WriteAttributeString("version", sManifestName);

                                        // During cache population the local database is not
                                        // queried, so CurrentVersion stays at -1.
                                        if (!ForCachePopulation)
                                            CurrentVersion = GetLocalDBTableVersion(sTableName, sPath, sNewVersion);

                                        locDBVersionsSerializer.WriteAttributeString("CurrentVersion", CurrentVersion.ToString());
                                        locDBVersionsSerializer.WriteEndElement();
                                    }
                                }
                            }
                            locDBVersionsSerializer.WriteEndElement();
                        }

                    }
                }

            }
            // Closes the root. The writer is flushed and closed before the builder is read so that
            // all buffered output is in the string.
            locDBVersionsSerializer.WriteEndElement();


            locDBVersionsSerializer.Flush();
            locDBVersionsSerializer.Close();
            localDBVersions = outStringBuilder.ToString();

            // Without a valid session the server is not called and the check reports no updates.
            if (!IsSessionIdValid()) return false;

            // Default reply: if the call succeeds without filling it, this empty root leads to the
            // false return below.
            string serverBrandedDatabasesXml = "<BrandedDatabaseTables></BrandedDatabaseTables>";

            // Sends the local versions and receives the server's view of each database, including
            // dlnewdb and the per-table file lists.
            AutoloaderReturnCode function_return = m_oDataAccessModule.CheckBrandedDatabaseUpdate(ref serverBrandedDatabasesXml, localDBVersions, UpdateServer, SessionID);

            XmlElement oGetTableNode = null;
            if (function_return == AutoloaderReturnCode.Success)
            {
                // The manifest document is reused to hold the reply, which replaces the manifest
                // content already read.
                ManifestDocument.LoadXml(serverBrandedDatabasesXml);
                oGetTableNode = ManifestDocument.DocumentElement;
            }

            // A failed call, or a reply with no child nodes, returns false without touching
            // BrandedDatabases.
            if (oGetTableNode == null || oGetTableNode.ChildNodes.Count == 0)
                return false;

            // Outside cache population the caller's list is replaced. During cache population it
            // is kept and appended to, so it must already hold a list in that mode.
            if (!ForCachePopulation)
                BrandedDatabases = new List<DBStruct>();
            foreach (XmlNode oDBNode in oGetTableNode)
            {
                if (oDBNode.NodeType == XmlNodeType.Element)
                {
                    // Each database element gets a fresh DBStruct with an empty table list, so a
                    // database with no tables can still be added.
                    DBStruct dStruct = new DBStruct();
                    dStruct.alTables = new System.Collections.ArrayList();
                    foreach (XmlAttribute oAttr in oDBNode.Attributes)
                    {
                        switch (oAttr.Name.ToLower())
                        {
                            case "name":
                                dStruct.DBName = oAttr.Value;
                                break;
                            case "path":
                                dStruct.DBPath = oAttr.Value;
                                break;
                            case "version":
                                dStruct.DBVersion = oAttr.Value;
                                break;
                            case "dlnewdb":
                                // Only the exact value "1" marks a full download. Any other value,
                                // or no attribute, leaves DownloadNewDB false.
                                dStruct.DownloadNewDB = oAttr.Value == "1";
                                break;
                        }
                    }

                    // Links back the support manifest name collected in the request phase, matched
                    // by database name.
                    if (BrandedDatabaseManifests.ContainsKey(dStruct.DBName))
                    {
                        dStruct.SupportManifestName = BrandedDatabaseManifests[dStruct.DBName];
                    }

                    foreach (XmlNode oTableNode in oDBNode)
                    {
                        if (oTableNode.NodeType == XmlNodeType.Element)
                        {

                            DBTable tableInfo = new DBTable();
                            tableInfo.alXMLFiles = new System.Collections.ArrayList();
                            foreach (XmlAttribute oAttr in oTableNode.Attributes)
                            {
                                switch (oAttr.Name.ToLower())
                                {
                                    case "name":
                                        tableInfo.TableName = oAttr.Value;
                                        break;
                                    case "version":
                                        // Int32.Parse here and the Guid constructor below throw on
                                        // malformed values, and nothing in this method catches
                                        // them, so a bad reply aborts the whole check.
                                        tableInfo.NewVersion = Int32.Parse(oAttr.Value);
                                        break;
                                    case "guidrecord":
                                        tableInfo.GUID = new Guid(oAttr.Value);
                                        break;
                                    case "currentversion":
                                        tableInfo.CurrentVersion = oAttr.Value;
                                        break;
                                }
                            }
                            // File lists are read only for incremental updates. When the whole
                            // database is downloaded, per-table files are not collected and
                            // alXMLFiles stays empty.
                            if (!dStruct.DownloadNewDB)
                            {
                                foreach (XmlNode oFileNode in oTableNode)
                                {
                                    string attributeFileName = "";
                                    foreach (XmlAttribute oAttr in oFileNode.Attributes)
                                    {
                                        if (oAttr.Name.ToLower() == "filename")
                                        {
                                            attributeFileName = oAttr.Value;
                                        }

                                    }
                                    // File elements without a filename attribute are skipped.
                                    if (attributeFileName != String.Empty)
                                        tableInfo.alXMLFiles.Add(attributeFileName);
                                }
                            }
                            dStruct.alTables.Add(tableInfo);
                        }
                    }


                    // Decides whether the cache is consulted. It always is in the full-cache role;
                    // otherwise only when manifest cache checks are not skipped and the process is
                    // a service, no download has been flagged yet, or the role is cache-only.
                    // Because DownloadAvailable is set to true below, once one database fails the
                    // cache check, later databases in a desktop run with another role are no
                    // longer checked.
                    bool actOnUpdate = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache
                        || (!this.SkipManifestCacheCheck && (this.RunningFromService || !DownloadAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly)));

                    bool addDatabase = false;
                    bool validCache = false;
                    if (actOnUpdate)
                    {
                        // Databases updated incrementally count as valid without a check. Only a
                        // full download (DownloadNewDB) is verified against the cache.
                        validCache = true;
                        if (dStruct.DownloadNewDB)
                            validCache &= CheckCacheForDatabase(dStruct, ref cacheValidationErrors);
                    }

                    // On a cache miss, a download is flagged for the caller, and the database is
                    // added for a service or for full-cache population. In the cache-only role, an
                    // entry with code 32 and the database name is appended and
                    // DBIntegrationDatabases is marked failed.
                    if (actOnUpdate && !validCache)
                    {
                        DownloadAvailable = true;
                        if ((m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache & ForCachePopulation)
                            || RunningFromService)
                        {
                            addDatabase = true;
                        }
                        if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                        {
                            ErrorMessages += 32.ToString() + ":" + dStruct.DBName + "\n";
                            FailedSections |= AutoloaderSectionsThatCanFail.DBIntegrationDatabases;
                        }
                    }
                    // A desktop run outside cache population adds every database from the reply,
                    // whatever the cache result. Example: cache-only role, desktop run, cache
                    // miss: the error is recorded and the database is still added here. A service
                    // adds a database only on a cache miss.
                    if (!RunningFromService && !ForCachePopulation)
                    {
                        addDatabase = true;
                    }

                    if (addDatabase)
                    {
                        dStruct.ForCachePopulation = ForCachePopulation;
                        BrandedDatabases.Add(dStruct);
                    }
                }
            }

            // Counts the whole list, so during cache population entries left from earlier calls
            // also make this return true.
            if (
                BrandedDatabases != null && BrandedDatabases.Count > 0)
                return true;
            else
                return false;
        }

        #endregion
        /// <summary>
        /// clean Zipfile Directory
        /// </summary>
        /// <param name="file"></param>
        /// <param name="pathsToSkip"></param>
        public bool CleanDirectory(ZipFileStruct file, List<string> pathsToSkip)
        {
            DirectoryInfo d;
            // AddVersionToBasePath selects the versioned subfolder. Example: BasePath
            // Images\Brand1 and Version 12 give Images\Brand1\12. The trailing backslash makes
            // Path.GetDirectoryName return the whole folder path rather than its parent.
            if (file.AddVersionToBasePath)
            {
                // RootDirectory is joined by plain concatenation, so the separator between it and
                // BasePath has to come from one of them.
                d = new DirectoryInfo(RootDirectory + Path.GetDirectoryName(file.BasePath + "\\" + file.Version.ToString() + "\\"));
            }
            else
            {
                d = new DirectoryInfo(RootDirectory + Path.GetDirectoryName(file.BasePath + "\\"));
            }
            return CleanDirectorySafeAndRecursive(d, pathsToSkip);
        }
        /// <summary>
        /// Recursively clean/delete a directory in a nondestructive manner so as not to end up with an empty directory
        /// that has expired items in it.
        /// </summary>
        /// <param name="dir"></param>
        /// <param name="pathsToSkip"></param>
        private bool CleanDirectorySafeAndRecursive(DirectoryInfo dir, List<string> pathsToSkip)
        {
            // Starts true and becomes false only when an exception other than IOException occurs
            // at this level or below. A directory that does not exist counts as success.
            bool retVal = true;
            try
            {
                if (dir.Exists)
                {
                    bool delDir = true;
                    // Skip entries are matched as substrings of the full path, so any directory
                    // whose path contains one is kept with all its contents. Its parent folders
                    // then fail to delete as not empty, which is ignored, so they remain too.
                    foreach (string p in pathsToSkip)
                    {
                        if (dir.FullName.Contains(p))
                        {
                            delDir = false;
                            break;
                        }
                    }

                    if (delDir)
                    {
                        // Children are cleaned first so that this directory is empty by the time
                        // it is deleted. A child that had to stay makes dir.Delete raise the
                        // not-empty error that is caught below.
                        DirectoryInfo[] subs = dir.GetDirectories();
                        if (subs != null && subs.Length > 0)
                        {
                            foreach (DirectoryInfo sub in subs)
                            {
                                retVal &= CleanDirectorySafeAndRecursive(sub, pathsToSkip);
                            }
                        }
                        foreach (FileInfo file in dir.GetFiles())
                        {
                            // An IOException while deleting a file, other than the not-empty one,
                            // propagates. Other exceptions make this level return false.
                            file.Delete();
                        }
                        dir.Delete();
                    }
                    else
                    {
                        PostMessageToLogFile("Skipping deletion of path: " + dir.FullName, "AutoloaderLib.CleanDirectorySafeAndRecursive", false);
                    }
                }
            }
            catch (System.IO.IOException e) //a directory that is not empty is ignored
            {
                // Only the "directory is not empty" error code is swallowed, whatever the message
                // language; any other IOException propagates to the caller rather than returning
                // false.
                if ((System.Runtime.InteropServices.Marshal.GetHRForException(e) & 0xFFFF) != 145)
                    throw;
            }
            catch
            {
                // Any exception that is not an IOException, such as an access error, stops
                // cleaning this directory and reports false, leaving whatever was not yet deleted.
                retVal = false;
            }
            return retVal;
        }

        # region Zip Files **************************
        /// <summary>
        /// Check for updated zip files. Returns True if there are updates.
        /// </summary>
        /// <param name="alZipFiles"></param> A reference to a structure that is gathered from the remote manifest
        /// <param name="remoteManifest"></param> Remote manifest returned from GetManifest call
        /// <param name="DownloadsAvailable"></param> A reference to a boolean representing if there are any updates
        /// <returns></returns>
        private bool CheckForZipFileUpdate(ref List<ZipFileStruct> alZipFiles, string remoteManifest, ref bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // the zip files are not opened here - only what needs to be downloaded or taken from the cache is accumulated
            bool rtnValue = false;
            // The caller's list is always replaced, so an empty manifest leaves an empty list and
            // a false result.
            alZipFiles = new List<ZipFileStruct>();

            XmlDocument ManifestDocument = new XmlDocument();
            if (remoteManifest != null && remoteManifest.Length > 0)
            {
                ManifestDocument.LoadXml(remoteManifest);
                XmlNode oNode = ManifestDocument.DocumentElement.SelectSingleNode("Versioned");
                if (oNode != null)
                {
                    XmlNode innerNode = oNode.SelectSingleNode("ZipFiles");
                    if (innerNode != null)
                    {

                        // Every child is treated as a zip entry. FileName, DatabaseVersion, Path,
                        // filechunk and filesize are required, and parse errors are not caught
                        // here.
                        foreach (XmlNode zipNode in innerNode.ChildNodes)
                        {
                            List<int> zipFileBrands = new List<int>();
                            bool userHasAccessToBrand = true;
                            bool actOnUpdate = false;

                            // restrict downloads of zip files to brands the current user has access to
                            //  brand ids are exported with the zip file nodes; check and filter here
                            if (zipNode.Attributes["BrandIDs"] != null && !string.IsNullOrEmpty(zipNode.Attributes["BrandIDs"].InnerText))
                            {
                                // get the brands for this zip file
                                foreach (string brand in zipNode.Attributes["BrandIDs"].InnerText.Split(","[0]))
                                {
                                    // Example: BrandIDs "3,7" gives brands 3 and 7; a non-numeric
                                    // entry throws.
                                    zipFileBrands.Add(Convert.ToInt32(brand));
                                }
                            }

                            // if this zip file has brands associated with it then check up on access
                            //  a zip file without a brand id is let through
                            if (zipFileBrands.Count > 0)
                            {
                                // set false up front then look for any brand we have access to that matches a brand id and break out if found
                                userHasAccessToBrand = false;
                                foreach (int brandId in zipFileBrands)
                                {
                                    if (HasAccessToBrand(brandId))
                                    {
                                        // we only need one for this to pass
                                        userHasAccessToBrand = true;
                                        break;
                                    }
                                }
                            }

                            string attributeFileName = zipNode.Attributes["FileName"].InnerText;
                            int ManifestDBVersion = int.Parse(zipNode.Attributes["DatabaseVersion"].InnerText);

                            bool updateAvailable = false;
                            // Files for brands the user cannot access never count as updates, so
                            // their entries are listed but never opened. The local version comes
                            // from GetZipFileVersion, looked up by file name.
                            if (userHasAccessToBrand)
                                updateAvailable = GetZipFileVersion(attributeFileName) < ManifestDBVersion;

                            ZipFileStruct zfStruct = new ZipFileStruct();

                            zfStruct.BasePath = zipNode.Attributes["Path"].InnerText;
                            zfStruct.FileName = attributeFileName;
                            zfStruct.FileChunk = int.Parse(zipNode.Attributes["filechunk"].InnerText);
                            zfStruct.FileSize = long.Parse(zipNode.Attributes["filesize"].InnerText);

                            // the full release attribute is optional
                            if (zipNode.Attributes["fullrelease"] != null)
                                zfStruct.FullRelease = bool.Parse(zipNode.Attributes["fullrelease"].InnerText);

                            // The full-cache role checks the cache for every file, even files with
                            // no update or no brand access. Otherwise the cache is checked only
                            // for accessible updates in a service, in the cache-only role, or
                            // while no download has been flagged. Because DownloadsAvailable is
                            // ref and set below, one cache miss stops later files from being
                            // checked in a desktop run with another role.
                            if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache)
                            {
                                actOnUpdate = true;
                            }
                            else if (!this.SkipManifestCacheCheck)
                            {
                                actOnUpdate = (updateAvailable && (this.RunningFromService || !DownloadsAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly) && userHasAccessToBrand);
                            }
                            zfStruct.Version = ManifestDBVersion;
                            zfStruct.CurrentUserHasAccessToBrand = userHasAccessToBrand;

                            bool openFile = false;
                            bool cacheOnlyFailure = false;

                            // downloads available is never set when running as a service
                            if (actOnUpdate && !CheckCacheForZipFileUpdate(zfStruct, ref cacheValidationErrors))
                            {
                                // The cache check runs only when actOnUpdate holds, because &&
                                // short-circuits. A miss flags a download only for a desktop run
                                // with an actual update.
                                if (!RunningFromService && updateAvailable)
                                    DownloadsAvailable = true;
                                // A service opens a missed file only when it is an update. The
                                // full-cache role opens every missed file so that the cache can be
                                // filled.
                                if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache
                                    || (RunningFromService && updateAvailable))
                                {
                                    openFile = true;
                                }
                                // In the cache-only role, an update the cache cannot supply is
                                // recorded with code 4096 and the file name, and cacheOnlyFailure
                                // keeps the desktop branch below from opening it.
                                if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly && updateAvailable)
                                {
                                    ErrorMessages += 4096.ToString() + ":" + zfStruct.FileName + "\n";
                                    cacheOnlyFailure = true;
                                }
                            }

                            // A desktop run opens every accessible update unless it failed in
                            // cache-only mode. Example: desktop run, default role, update
                            // available, valid cache: the cache block is skipped and the file
                            // opens here. A service with a valid cache leaves Open false.
                            if (!RunningFromService && updateAvailable && userHasAccessToBrand && !cacheOnlyFailure)
                            {
                                openFile = true;

                            }
                            zfStruct.Open = openFile;
                            // Every manifest entry is added, opened or not, and only opened
                            // entries make the method return true.
                            alZipFiles.Add(zfStruct);
                            if (openFile)
                                rtnValue = true;
                        }
                    }
                }
            }

            if (alZipFiles.Count > 1)
            {
                // Sorts on the file name followed by the version zero-padded to six digits, which
                // groups each file's versions in ascending order. For example, a.zip version 12
                // becomes a.zip000012 and sorts before a.zip000100.
                alZipFiles.Sort(delegate(ZipFileStruct a, ZipFileStruct b)
                {
                    string sortableA = a.FileName + a.Version.ToString("000000");
                    string sortableB = b.FileName + b.Version.ToString("000000");
                    return sortableA.CompareTo(sortableB);
                });
            }

            return rtnValue;
        }

        /// <summary>
        /// Check the cache for zip file updates
        /// </summary>
        /// <returns>True if the cache holds valid data for the file.</returns>
        private bool CheckCacheForZipFileUpdate(ZipFileStruct fsFile, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // Cache entries live under \Centerpoint\<BasePath>\<Version>. Example: BasePath
            // Images\Brand1 and Version 12 give \Centerpoint\Images\Brand1\12.
            string cacheFilePath = @"\Centerpoint\" + fsFile.BasePath + @"\" + fsFile.Version.ToString();
            string fileName = fsFile.FileName;

            Nullable<Int64> cacheFileSize = null;

            // The expected total size is passed only when size validation is enabled; otherwise
            // null is passed.
            if (this.DoValidateCacheTotalFileSize())
            {
                cacheFileSize = fsFile.FileSize;
            }

            List<string> errorMessages = new List<string>();
            bool validCache = false;
            ZipFileStruct manualZipFileStruct;
            // A manually placed package in the sibling .manual folder is tried first, using the
            // file name, chunk count and version from its own manifest and no size. When it is
            // valid, the standard entry is not checked.
            if (this.GetManualZipFileFromCache(cacheFilePath, out manualZipFileStruct))
            {
                // The cache counts as valid only when the check answers NeedReadLock; any other
                // code is treated as invalid.
                validCache = m_oDataAccessModule.IsCacheDataValid(cacheFilePath + ".manual", manualZipFileStruct.FileName,
                    manualZipFileStruct.FileChunk, 
                    manualZipFileStruct.Version.ToString(), null, ref errorMessages, false, false) == AutoloaderCacheCode.NeedReadLock;
            }
            if (!validCache)
            {
                // forceInUse is passed as true except in the cache-only role.
                bool forceInUse = false;
                if (this.CacheRole.Equals(CacheRoles.UpdateFromCacheOnly))
                {
                    forceInUse = false;
                }
                else
                {
                    forceInUse = true;
                }
                validCache = m_oDataAccessModule.IsCacheDataValid(cacheFilePath, fileName, fsFile.FileChunk,
                    fsFile.Version.ToString(), cacheFileSize, ref errorMessages, false, forceInUse) == AutoloaderCacheCode.NeedReadLock;
            }
            // Messages are reported only when both checks failed and a record list was supplied.
            // Both calls share errorMessages, so messages from the manual check are reported
            // together with those from the standard one.
            if (!validCache)
            {
                if (cacheValidationErrors != null)
                {
                    if (errorMessages.Count > 0)
                    {
                        foreach (string errorMessage in errorMessages)
                        {
                            // A cache-validation record is fetched for each message and stamped
                            // with the manifest version.
                            AutoloaderServerSideUpdateRecord validationRecord = cacheValidationErrors.GetUpdateRecord((int)UpdateTypes.CacheValidation);
                            validationRecord.PKVersion = fsFile.Version;
                            string brand = string.Empty;
                            // The brand is the path segment after Images\. Example:
                            // Images\BrandA\Large gives BrandA, since 7 is the length of Images\.
                            // Paths without Images\ record no brand.
                            if (fsFile.BasePath.Contains(@"Images\"))
                            {
                                brand = fsFile.BasePath.Substring(fsFile.BasePath.IndexOf(@"Images\") + 7);
                                if (brand.Contains(@"\"))
                                {
                                    brand = brand.Substring(0, brand.IndexOf(@"\"));
                                }
                                validationRecord.RecordBrandProcessed(brand);
                            }

                            cacheValidationErrors.RecordUpdateError(validationRecord, errorMessage);
                        }
                    }
                }
            }

            return validCache;
        }

        /// <summary>
        /// Reads &lt;cache path&gt;.manual\ManualManifest.xml and parses its ZipFile entry,
        /// returning true only when both steps succeed. fsManualFile is always assigned, and any
        /// exception is logged and turned into false.
        /// </summary>
        public bool GetManualZipFileFromCache(string sStandardCacheFilePath, out ZipFileStruct fsManualFile)
        {
            bool retVal = false;
            fsManualFile = new ZipFileStruct();
            try
            {
                string manualManifestFileName = sStandardCacheFilePath + ".manual\\ManualManifest.xml";
                string manifest;
                // && skips parsing when the manifest file cannot be read.
                retVal = GetManualImageManifest(manualManifestFileName, out manifest) && GetZipFileFromManualManifest(manifest, out fsManualFile);
            }
            catch (Exception ex)
            {
                retVal = false;
                PostMessageToLogFile("An error occurred while checking the cache for a manual zip file: " + ex.Message, "AutoloaderLib.GetManualZipFileFromCache", true);
            }
            return retVal;
        }

        /// <summary>
        /// Fills zipFileStruct from ZipFile elements anywhere in the document. When there are
        /// several, each one resets the struct, so the last is returned. Returns false for an empty
        /// string, a document without ZipFile, or any parse error.
        /// </summary>
        private bool GetZipFileFromManualManifest(string manualZipFileManifest, out ZipFileStruct zipFileStruct)
        {
            bool retVal = false;
            zipFileStruct = new ZipFileStruct();
            try
            {
                if (!string.IsNullOrEmpty(manualZipFileManifest))
                {
                    XDocument manifest = XDocument.Parse(manualZipFileManifest);
                    XName zipFileNodeName = XName.Get("ZipFile");
                    foreach (XElement zipFileNode in manifest.Descendants(zipFileNodeName))
                    {
                        zipFileStruct = new ZipFileStruct();
                        // Access defaults to true and is narrowed only by a brandids attribute.
                        zipFileStruct.CurrentUserHasAccessToBrand = true;
                        foreach (XAttribute attribute in zipFileNode.Attributes())
                        {
                            string attributeName = attribute.Name.ToString().ToLower();
                            switch (attributeName)
                            {
                                case "filename":
                                    zipFileStruct.FileName = attribute.Value;
                                    break;

                                case "filechunk":
                                    // TryParse leaves 0 (false for fullrelease) in the field when
                                    // the value does not parse, and no error is raised.
                                    int.TryParse(attribute.Value, out zipFileStruct.FileChunk);
                                    break;

                                case "fullrelease":
                                    bool.TryParse(attribute.Value, out zipFileStruct.FullRelease);
                                    break;

                                case "databaseversion":
                                // Both attribute spellings fill Version.
                                case "datebaseversion":
                                    int.TryParse(attribute.Value, out zipFileStruct.Version);
                                    break;

                                case "path":
                                    zipFileStruct.BasePath = attribute.Value;
                                    break;

                                case "filesize":
                                    long.TryParse(attribute.Value, out zipFileStruct.FileSize);
                                    break;

                                case "brandids":
                                    // Unlike the TryParse fields, a non-numeric brand id throws,
                                    // and the catch below turns that into false.
                                    if (string.IsNullOrEmpty(attribute.Value)) break; // blank? get out
                                    List<int> zipFileBrands = new List<int>();
                                    foreach (string brand in attribute.Value.Split(","[0]))
                                    {
                                        zipFileBrands.Add(Convert.ToInt32(brand));
                                    }
                                    if (zipFileBrands.Count > 0)
                                    {
                                        // set false up front then look for any brand we have access to that matches a brand id and break out if found
                                        zipFileStruct.CurrentUserHasAccessToBrand = false;
                                        foreach (int brandId in zipFileBrands)
                                        {
                                            if (HasAccessToBrand(brandId))
                                            {
                                                // we only need one for this to pass
                                                zipFileStruct.CurrentUserHasAccessToBrand = true;
                                                break;
                                            }
                                        }
                                    }
                                    break;
                            }
                        }
                        // Set for each ZipFile element found, so one is enough for success.
                        retVal = true;
                    }
                }
            }
            catch (Exception ex)
            {
                retVal = false;
                PostMessageToLogFile("An error occurred trying to parse zip file data from the manual manifest: " + ex.Message, "AutoloaderLib.GetZipFileFromManualManifest", true);
            }
            return retVal;
        }

        /// <summary>
        /// Collects rule packages for accessible brands whose manifest version is newer than the
        /// local one, or whose local rule file is missing, and returns true when any were
        /// collected.
        /// </summary>
        private bool CheckForCentralizedFilteringRulesUpdate(out List<ZipFileStruct> centralizedFilteringRuleFiles, string remoteManifest, ref bool downloadsAvailable, ref string errorMessages, ref AutoloaderSectionsThatCanFail failedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            centralizedFilteringRuleFiles = new List<ZipFileStruct>();
            if (string.IsNullOrEmpty(remoteManifest))
                return false;

            XmlDocument manDocument = new XmlDocument();
            manDocument.LoadXml(remoteManifest);
            // The // XPath finds the section under a Versioned element anywhere in the document.
            XmlNode versionedSection = manDocument.SelectSingleNode("//Versioned/CentralizedProductFilterRuleVersionsFiles");
            if (versionedSection != null)
            {
                foreach (XmlNode zipNode in versionedSection.ChildNodes)
                {
                    // All six attributes are parsed before the brand check, so a missing or
                    // malformed one throws even for a brand the user cannot access.
                    int rulesVersion = int.Parse(zipNode.Attributes["rulesversion"].InnerText);

                    ZipFileStruct zipFileStruct = new ZipFileStruct();
                    zipFileStruct.FileName = zipNode.Attributes["FileName"].InnerText;
                    zipFileStruct.BasePath = zipNode.Attributes["Path"].InnerText;
                    zipFileStruct.FileChunk = int.Parse(zipNode.Attributes["filechunk"].InnerText);
                    zipFileStruct.FileSize = long.Parse(zipNode.Attributes["filesize"].InnerText);
                    zipFileStruct.BrandID = int.Parse(zipNode.Attributes["brandid"].InnerText);

                    if (HasAccessToBrand(zipFileStruct.BrandID))
                    {
                        bool updateAvailable = false;
                        zipFileStruct.Version = rulesVersion;
                        zipFileStruct.CurrentUserHasAccessToBrand = HasAccessToBrand(zipFileStruct.BrandID);
                        // Rule packages always sit in a versioned subfolder, which also makes
                        // CleanDirectory include the version in the path.
                        zipFileStruct.AddVersionToBasePath = true;

                        int currentVersion = GetCentralizedFilteringRuleVersionForBrand(zipFileStruct.BrandID);

                        // Example: manifest 5 and local 5 need no update if Root\<Path>\5\ holds
                        // the rule XML. If it does not, the package is fetched with SkipRuleUpdate
                        // set. Manifest 6 against local 5 is a normal update.
                        if (zipFileStruct.Version <= currentVersion)
                        {
                            // If version in the manifest is LESS than or EQUAL TO the local version, 
                            // we make sure localVersion file actually exists.  If not, then we need to download
                            // and copy the remote version regardless of whether it is >, <, or = to the local version.
                            string lastPublishXmlPath = CombinePath(CombinePath(CombinePath(RootDirectory, zipFileStruct.BasePath), zipFileStruct.Version.ToString()), AutoloaderLib.CentralizedFilterRuleXMLFileName);
                            if (!File.Exists(lastPublishXmlPath))
                            {
                                updateAvailable = true;
                                zipFileStruct.SkipRuleUpdate = true;
                            }
                        }
                        else if (zipFileStruct.Version > currentVersion)
                        {
                            updateAvailable = true;
                        }

                        // An update depends on the cache only in the cache-only role, and only
                        // when CPFRulesSkipCacheOnly is not set; every other update is added
                        // without a cache check.
                        bool ruleFileCacheOnlyUpdate = (updateAvailable && m_oCacheRole == CacheRoles.UpdateFromCacheOnly && !this.CPFRulesSkipCacheOnly);

                        if (updateAvailable && (!ruleFileCacheOnlyUpdate || CheckCacheForCentralizedFilteringRulesUpdate(zipFileStruct, ref cacheValidationErrors)))
                        {
                            centralizedFilteringRuleFiles.Add(zipFileStruct);
                        }
                    }
                    else
                    {
                        PostMessageToLogFile("Skipping " + zipFileStruct.FileName + " because of inaccessible brand " + zipFileStruct.BrandID.ToString() + "."
                            , "AutoloaderLib.CheckForCentralizedFilteringRulesUpdate" , false);
                    }
                }
            }

            if (centralizedFilteringRuleFiles.Count > 1)
            {
                // Same ordering as the zip list: file name, then the version padded to six digits.
                centralizedFilteringRuleFiles.Sort(delegate(ZipFileStruct a, ZipFileStruct b)
                {
                    string sortableA = a.FileName + a.Version.ToString("000000");
                    string sortableB = b.FileName + b.Version.ToString("000000");
                    return sortableA.CompareTo(sortableB);
                });
            }

            return centralizedFilteringRuleFiles.Count > 0;
        }

        /// <summary>
        /// Checks only the standard cache entry, with no manual folder, forceInUse false, and a
        /// size only when size validation is on. Unlike the zip check, messages are recorded
        /// whenever any come back, even for a valid entry, and no brand or version is stamped on
        /// the record.
        /// </summary>
        private bool CheckCacheForCentralizedFilteringRulesUpdate(ZipFileStruct zipFile, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            string cacheFilePath = @"\Centerpoint\" + zipFile.BasePath + @"\" + zipFile.Version.ToString();
            string fileName = zipFile.FileName;

            Nullable<Int64> cacheFileSize = null;

            if (this.DoValidateCacheTotalFileSize())
            {
                cacheFileSize = zipFile.FileSize;
            }

            List<string> errorMessages = new List<string>();
            bool retVal = m_oDataAccessModule.IsCacheDataValid(cacheFilePath, fileName, zipFile.FileChunk,
                zipFile.Version.ToString(), cacheFileSize, ref errorMessages, false, false) == AutoloaderCacheCode.NeedReadLock;
            if (cacheValidationErrors != null)
            {
                if (errorMessages.Count > 0)
                {
                    foreach (string errorMessage in errorMessages)
                    {
                        AutoloaderServerSideUpdateRecord validationRecord = cacheValidationErrors.GetUpdateRecord((int)UpdateTypes.CacheValidation);
                        cacheValidationErrors.RecordUpdateError(validationRecord, errorMessage);
                    }
                }
            }
            if (!retVal)
            {
                // A failed check is logged with the file name before false is returned.
                PostMessageToLogFile("Skipping " + zipFile.FileName + " because of the data in the cache is not valid.", "AutoloaderLib.CheckCacheForCentralizedFilteringRulesUpdate", true);
            }
            return retVal;
        }
        #endregion
    }
}
