/*
 * Works out which integration databases, branded databases and zip packages a client should fetch,
 * and clears a package's install directory. The two database checks share one pattern: read the
 * server manifest's Versioned section, write a request listing each database and table with its
 * locally installed version, send it through m_oDataAccessModule, then turn the reply into
 * DBStruct entries filtered by cache role, service mode and cache validation. The zip check makes
 * no server call; it compares each manifest entry against GetZipFileVersion and brand access.
 * CleanDirectory confines deletion to RootDirectory before it recurses.
 */
using System;
using System.Collections;
using System.Text;
using System.Xml;
using ZALDETIA.Autoloader;
using System.IO;
using System.Management;
using System.Data.SQLite;
using System.Windows.Forms;
using Xceed.Zip;
using System.Collections.Generic;
using ZALDETIA.Autoloader.Shared;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// Returns true when the result list holds at least one database to fetch. The request has
        /// the form DatabaseTables &gt; Database(name, path, version) &gt; Table(name, version,
        /// CurrentVersion, optional GUIDRecord); the reply reuses those elements, adds DLNewDB on
        /// databases and lists per-table child nodes carrying a filename. The ref values
        /// DownloadsAvailable, ErrorMessages and FailedSections are only ever set to true, appended
        /// to or OR-ed here, never cleared, so a caller can pass the same variables through several
        /// checks.
        /// </summary>
        private bool CheckDatabaseUpdate(ref List<DBStruct> arDBIntegration, string remoteManifest, ref bool DownloadsAvailable, ref string ErrorMessages, ref Autoloader.Shared.AutoloaderSectionsThatCanFail FailedSections, bool ForCachePopulation, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // Maps a database name to the manifest attribute from the server manifest. The reply
            // parsing reads no such attribute, so it is matched back by name when the DBStruct
            // entries are built.
            Dictionary<string, string> dbFileManifestNames = new Dictionary<string, string>();

            // Created lazily; both the custom-database timestamp lookup and the final server call
            // need it.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            string remoteRequest = "";

            StringBuilder s = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            // The writer appends into s, and the text is complete only after the root element is
            // ended and the writer is flushed and closed. With OmitXmlDeclaration the request
            // starts directly at the root element.
            XmlWriter w = XmlWriter.Create(s, settings);
            w.WriteStartElement("DatabaseTables");
            XmlDocument doc = new XmlDocument();
            if (remoteManifest != null && remoteManifest.Length > 0)
            {
                doc.LoadXml(remoteManifest);
                XmlElement root = doc.DocumentElement;
                // Only the Versioned child of the manifest root is read. Without it, or with an
                // empty manifest, the request is a bare DatabaseTables element and the server is
                // still queried.
                XmlNode x = root.SelectSingleNode("Versioned");
                if (x != null)
                {
                    XmlNode DatabaseInfo = x.SelectSingleNode("DatabaseTables");
                    if (DatabaseInfo == null || DatabaseInfo.ChildNodes.Count == 0)
                    {
                        // An empty or absent DatabaseTables section ends the check with false
                        // before the server is contacted, and the caller's list is left as it was
                        // passed.
                        return false;
                    }
                    // CurrentVersion stays -1 when ForCachePopulation is set, because the local
                    // lookup is skipped, so every table then reports CurrentVersion="-1". name,
                    // path, version, subtablename and subtableversion are declared outside the
                    // loops and set only from attributes, so a node lacking one of them reuses the
                    // value from the previous node; subtabledata alone is reset for each table.
                    int CurrentVersion = -1;
                    string name = "", path = "", version = "", subtablename = "", subtabledata = "", subtableversion = "-1";
                    List<Guid> UserClients = null;
                    DateTime LastCustomDBUpdate = DateTime.MinValue;
                    bool isUserInternal = false;
                    // Custom databases are refreshed on a time window instead of on every run.
                    // m_bUpdateCustomDB is a field and is recomputed only when the list is
                    // non-empty and the lookup returns OK; otherwise it keeps its earlier value.
                    // The lookup is keyed by machine ID or by user ID depending on
                    // m_bUseMachineIDForCustomDBUpdates.
                    if (m_lstCustomDatabaseNames.Count > 0)
                    {
                        ReturnCodes returnCode;
                        if (m_bUseMachineIDForCustomDBUpdates)
                        {
                            returnCode = m_oDataAccessModule.GetCustomDBLastUpdateForMachine(m_sMachineID, ref LastCustomDBUpdate, UpdateServer, SessionID);
                        }
                        else
                        {
                            returnCode = m_oDataAccessModule.GetCustomDBLastUpdate(UserID, ref LastCustomDBUpdate, UpdateServer, SessionID);
                        }
                        if (returnCode == ReturnCodes.AutoloaderReturnCode_OK)
                        {
                            isUserInternal = this.IsUserInternal(new Guid(UserID));
                            int minutes;
                            if (isUserInternal)
                            {
                                minutes = m_iInternalUsersDatabaseUpdateTimeFrame;
                            }
                            else
                            {
                                minutes = m_iExternalUsersDatabaseUpdateTimeFrame;
                            }
                            // Worked example: a last update 90 minutes ago against a 60-minute
                            // window gives 90 > 60, so custom databases are included; at exactly
                            // 60 minutes they are not, because the comparison is strict.
                            m_bUpdateCustomDB = ((System.DateTime.Now - LastCustomDBUpdate).TotalMinutes > minutes);
                        }
                    }
                    foreach (XmlNode DBNode in DatabaseInfo)
                    {
                        if (DBNode.NodeType == XmlNodeType.Element)
                        {
                            string dbFileManifestName = null;
                            foreach (XmlAttribute attr in DBNode.Attributes)
                            {
                                if (attr.Name == "name")
                                {
                                    name = attr.Value;
                                }
                                else
                                    if (attr.Name == "path")
                                    {
                                        path = attr.Value;
                                    }
                                    else
                                        if (attr.Name == "version")
                                        {
                                            version = attr.Value;
                                        }
                                        else
                                            if (attr.Name == "manifest")
                                            {
                                                dbFileManifestName = attr.Value;
                                            }
                            }
                            // A database is left out of the request only when it is in the custom
                            // list and the window has not elapsed. The lookup uses the upper-cased
                            // manifest name, so only upper-case entries in
                            // m_lstCustomDatabaseNames can match.
                            if (m_bUpdateCustomDB || !m_lstCustomDatabaseNames.Contains(name.ToUpper()))
                            {
                                w.WriteStartElement("Database");
                                w.WriteAttributeString("name", name);
                                w.WriteAttributeString("path", path);
                                w.WriteAttributeString("version", version);
                                if (dbFileManifestName != null && dbFileManifestName.Length > 0)
                                {
                                    // Dictionary.Add throws ArgumentException if two database
                                    // nodes with a manifest attribute share a name.
                                    dbFileManifestNames.Add(name, dbFileManifestName);
                                }
                                foreach (XmlNode TableNode in DBNode)
                                {
                                    if (TableNode.NodeType == XmlNodeType.Element)
                                    {
                                        subtabledata = "";
                                        foreach (XmlAttribute attr in TableNode.Attributes)
                                        {
                                            if (attr.Name == "name")
                                            {
                                                subtablename = attr.Value;
                                            }
                                            else
                                                if (attr.Name == "version")
                                                {
                                                    subtableversion = attr.Value;
                                                }
                                                else
                                                    if (attr.Name == "subtabledata")
                                                    {
                                                        subtabledata = attr.Value;
                                                    }
                                        }
                                        // A table carrying subtabledata is expanded into one Table
                                        // element per client GUID, and an unrecognised
                                        // subtabledata value writes no Table at all. Without
                                        // subtabledata a single Table element is written.
                                        if (subtabledata != "")
                                        {
                                            switch (subtabledata)
                                            {
                                                case "UserClients":
                                                    // The client list is fetched at most once per call
                                                    // and reused for every table and database that asks
                                                    // for it.
                                                    if (UserClients == null)
                                                    {
                                                        UserClients = this.GetUserClients();
                                                    }
                                                    foreach (Guid GUID in UserClients)
                                                    {
                                                        w.WriteStartElement("Table");
                                                        w.WriteAttributeString("name", subtablename);
                                                        w.WriteAttributeString("version", subtableversion);
                                                        w.WriteAttributeString("GUIDRecord", GUID.ToString());
                                                        if (!ForCachePopulation)
                                                        {
                                                            // Each client's rows are versioned separately, so
                                                            // the local version is looked up per GUID and sent
                                                            // next to it in GUIDRecord.
                                                            CurrentVersion = this.GetLocalDBTableVersion(name, path, subtablename, GUID);
                                                        }
                                                        w.WriteAttributeString("CurrentVersion", CurrentVersion.ToString());
                                                        w.WriteEndElement();
                                                    }
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        else
                                        {
                                            w.WriteStartElement("Table");
                                            w.WriteAttributeString("name", subtablename);
                                            w.WriteAttributeString("version", subtableversion);
                                            if (!ForCachePopulation)
                                            {
                                                CurrentVersion = this.GetLocalDBTableVersion(name, path, subtablename);
                                            }
                                            w.WriteAttributeString("CurrentVersion", CurrentVersion.ToString());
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
            // Ends the root element. The flush and close must come before s is read, or buffered
            // output would be missing from the request.
            w.WriteEndElement();
            w.Flush();
            w.Close();
            remoteRequest = s.ToString();
            //Database access
            if (!IsSessionIdValid())
            {
                // An invalid session stops the check after the request is built but before the
                // server is called, and the result list is untouched.
                return (false);
            }
            // Seeded with an empty root. When the call returns anything other than OK, errorRoot
            // stays null and the method returns false. An OK reply is parsed into doc, replacing
            // the manifest it held, and LoadXml throws if the reply is not well-formed XML.
            string remoteResponse = "<DatabaseTables></DatabaseTables>";
            ReturnCodes res = m_oDataAccessModule.CheckDatabaseUpdate(ref remoteResponse, remoteRequest, UpdateServer, SessionID);
            XmlElement errorRoot = null;
            if (res == ReturnCodes.AutoloaderReturnCode_OK)
            {
                //Convert XML to XmlDocument
                XmlDocument errorDoc = new XmlDocument();
                doc.LoadXml(remoteResponse);
                errorRoot = doc.DocumentElement;
            }
            if (errorRoot == null || errorRoot.ChildNodes.Count == 0)
            {
                return (false);
            }
            // The list is replaced only on a normal run. In cache-population mode the caller's
            // list is kept and appended to, so several population passes can gather into one list.
            if (!ForCachePopulation)
            {
                arDBIntegration = new List<DBStruct>();
            }
            foreach (XmlNode DBNode in errorRoot)
            {
                if (DBNode.NodeType == XmlNodeType.Element)
                {
                    DBStruct currentDB = new DBStruct();
                    currentDB.alTables = new ArrayList();
                    // Attribute names in the reply are matched case-sensitively here, unlike in
                    // the branded check.
                    foreach (XmlAttribute attr in DBNode.Attributes)
                    {
                        if (attr.Name == "name")
                        {
                            currentDB.DBName = attr.Value;
                        }
                        else
                            if (attr.Name == "path")
                            {
                                currentDB.DBPath = attr.Value;
                            }
                            else
                                if (attr.Name == "version")
                                {
                                    currentDB.DBVersion = attr.Value;
                                }
                                else
                                    if (attr.Name == "DLNewDB")
                                    {
                                        // DownloadNewDB is true only for the exact value "1"; any
                                        // other value, or a missing attribute, leaves it false.
                                        currentDB.DownloadNewDB = attr.Value == "1";
                                    }
                    }
                    if (dbFileManifestNames.ContainsKey(currentDB.DBName))
                    {
                        currentDB.SupportManifestName = dbFileManifestNames[currentDB.DBName];
                    }
                    foreach (XmlNode TableNode in DBNode)
                    {
                        if (TableNode.NodeType == XmlNodeType.Element)
                        {
                            DBTable t = new DBTable();
                            t.alXMLFiles = new ArrayList();
                            foreach (XmlAttribute attr in TableNode.Attributes)
                            {
                                if (attr.Name == "name")
                                {
                                    t.TableName = attr.Value;
                                }
                                else
                                    if (attr.Name == "version")
                                    {
                                        // int.Parse throws if the reply's table version is not an
                                        // integer, and new Guid throws on a malformed GUIDRecord;
                                        // neither exception is caught in this method.
                                        t.NewVersion = int.Parse(attr.Value);
                                    }
                                    else
                                        if (attr.Name == "GUIDRecord")
                                        {
                                            t.GUID = new Guid(attr.Value);
                                        }
                                        else
                                            if (attr.Name == "CurrentVersion")
                                            {
                                                t.CurrentVersion = attr.Value;
                                            }
                            }
                            // File lists are collected only for incremental updates; when the
                            // whole database file is to be downloaded, per-table files are not
                            // recorded. Child nodes without a filename attribute are skipped.
                            if (currentDB.DownloadNewDB == false)
                            {
                                foreach (XmlNode XMLNode in TableNode)
                                {
                                    string XMLfull = "";
                                    foreach (XmlAttribute attr in XMLNode.Attributes)
                                    {
                                        if (attr.Name == "filename")
                                        {
                                            XMLfull = attr.Value;
                                        }
                                    }
                                    if (XMLfull != string.Empty)
                                    {
                                        t.alXMLFiles.Add(XMLfull);
                                    }
                                }
                            }
                            currentDB.alTables.Add(t);
                        }
                    }

                    // The full-cache role always validates against the cache. Other roles validate
                    // only when SkipManifestCacheCheck is off and the run is a service, nothing
                    // has been flagged yet, or the role is cache-only. Example: a desktop run in
                    // another role with DownloadsAvailable already true skips the cache check for
                    // this database and all later ones.
                    bool processThisDatabase = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache) ||
                        (!SkipManifestCacheCheck &&
                        (RunningFromService || !DownloadsAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly));

                    bool downloadThisDatabase = false;

                    if (processThisDatabase)
                    {

                        // Starts true, so a database without DownloadNewDB counts as satisfied;
                        // only a whole-file download is checked against the cache, and that check
                        // also records failures in cacheValidationErrors.
                        bool cachedFileVersionIsNewer = true;

                        if (currentDB.DownloadNewDB)
                        {
                            cachedFileVersionIsNewer &= CheckCacheForDatabase(currentDB, ref cacheValidationErrors);
                        }

                        // A cache miss flags that downloads exist. In the full-cache role it
                        // queues the database on a normal run, and a service always queues it. In
                        // the cache-only role it appends a "code:name" VersionMismatch line to
                        // ErrorMessages and marks DBIntegrationDatabases as failed.
                        if (!cachedFileVersionIsNewer)
                        {
                            DownloadsAvailable = true;

                            if ((m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache && ForCachePopulation == false) || (RunningFromService))
                            {
                                downloadThisDatabase = true;
                            }

                            if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                            {
                                ErrorMessages += Convert.ToInt32(Autoloader.AutoloaderReturnCode.VersionMismatch).ToString() + ":" + currentDB.DBName + "\n";
                                FailedSections |= Autoloader.Shared.AutoloaderSectionsThatCanFail.DBIntegrationDatabases;
                            }
                        }
                    }

                    // A non-service normal run queues every database in the reply, whatever the
                    // cache outcome. In cache-population mode a database is queued only when
                    // running as a service and its cache check fails.
                    if (!RunningFromService && !ForCachePopulation)
                    {
                        downloadThisDatabase = true;
                    }

                    if (downloadThisDatabase)
                    {
                        currentDB.ForCachePopulation = ForCachePopulation;
                        arDBIntegration.Add(currentDB);
                    }
                }
            }
            // False when nothing was queued or the list was never created.
            return (arDBIntegration != null && arDBIntegration.Count > 0);
        }

        /// <summary>
        /// Same request, reply and filtering as CheckDatabaseUpdate, but against the
        /// BrandedDatabaseTables section and the branded server call. It differs in two ways:
        /// attribute names are matched case-insensitively through ToLower, and there is no
        /// custom-database time window, so every database in the manifest goes into the request.
        /// </summary>
        private bool CheckBrandedDatabaseUpdate(ref List<DBStruct> BrandedDatabases, string ServerManifest, ref bool DownloadAvailable, ref string ErrorMessages, ref Autoloader.Shared.AutoloaderSectionsThatCanFail FailedSections, bool ForCachePopulation, ref Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            Dictionary<string, string> dbFileManifestNames = new Dictionary<string, string>();

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            string remoteRequest = "";

            StringBuilder s = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            XmlWriter w = XmlWriter.Create(s, settings);
            w.WriteStartElement("BrandedDatabaseTables");
            XmlDocument doc = new XmlDocument();
            if (!string.IsNullOrEmpty(ServerManifest))
            {
                doc.LoadXml(ServerManifest);
                XmlElement root = doc.DocumentElement;
                XmlNode x = root.SelectSingleNode("Versioned");
                if (x != null)
                {
                    XmlNode DatabaseInfo = x.SelectSingleNode("BrandedDatabaseTables");
                    if (DatabaseInfo == null || DatabaseInfo.ChildNodes.Count == 0)
                    {
                        return false;
                    }

                    int CurrentVersion = -1;
                    string name = "", path = "", version = "", subtablename = "", subtabledata = "", subtableversion = "-1";
                    List<Guid> UserClients = null;
                    foreach (XmlNode DBNode in DatabaseInfo)
                    {
                        if (DBNode.NodeType == XmlNodeType.Element)
                        {
                            string dbFileManifestName = null;
                            foreach (XmlAttribute attr in DBNode.Attributes)
                            {
                                // Lower-casing accepts Name, NAME or name alike, and unknown
                                // attributes are ignored. Values carry over between nodes as in
                                // the integration check, because the locals are declared outside
                                // the loop.
                                switch (attr.Name.ToLower())
                                {
                                    case "name":
                                        name = attr.Value;
                                        break;
                                    case "path":
                                        path = attr.Value;
                                        break;
                                    case "version":
                                        version = attr.Value;
                                        break;
                                    case "manifest":
                                        {
                                            dbFileManifestName = attr.Value;
                                            break;
                                        }
                                }
                            }
                            w.WriteStartElement("Database");
                            w.WriteAttributeString("name", name);
                            w.WriteAttributeString("path", path);
                            w.WriteAttributeString("version", version);
                            if (!string.IsNullOrEmpty(dbFileManifestName))
                            {
                                // As in the integration check, a repeated name with a manifest
                                // attribute makes Add throw.
                                dbFileManifestNames.Add(name, dbFileManifestName);
                            }
                            foreach (XmlNode TableNode in DBNode)
                            {
                                if (TableNode.NodeType == XmlNodeType.Element)
                                {
                                    subtabledata = "";
                                    foreach (XmlAttribute attr in TableNode.Attributes)
                                    {
                                        switch (attr.Name.ToLower())
                                        {
                                            case "name":
                                                subtablename = attr.Value;
                                                break;
                                            case "version":
                                                subtableversion = attr.Value;
                                                break;
                                            case "subtabledata":
                                                subtabledata = attr.Value;
                                                break;
                                        }
                                    }
                                    if (!string.IsNullOrEmpty(subtabledata))
                                    {
                                        // Only "UserClients" expands into per-client rows; this
                                        // value is compared case-sensitively even though attribute
                                        // names are not.
                                        switch (subtabledata)
                                        {
                                            case "UserClients":
                                                if (UserClients == null)
                                                {
                                                    UserClients = this.GetUserClients();
                                                }
                                                foreach (Guid GUID in UserClients)
                                                {
                                                    w.WriteStartElement("Table");
                                                    w.WriteAttributeString("name", subtablename);
                                                    w.WriteAttributeString("version", subtableversion);
                                                    w.WriteAttributeString("GUIDRecord", GUID.ToString());
                                                    if (!ForCachePopulation)
                                                    {
                                                        CurrentVersion = this.GetLocalDBTableVersion(name, path, subtablename, GUID);
                                                    }
                                                    w.WriteAttributeString("CurrentVersion", CurrentVersion.ToString());
                                                    w.WriteEndElement();
                                                }
                                                break;
                                        }
                                    }
                                    else
                                    {
                                        w.WriteStartElement("Table");
                                        w.WriteAttributeString("name", subtablename);
                                        w.WriteAttributeString("version", subtableversion);
                                        if (!ForCachePopulation)
                                        {
                                            CurrentVersion = this.GetLocalDBTableVersion(name, path, subtablename);
                                        }
                                        w.WriteAttributeString("CurrentVersion", CurrentVersion.ToString());
                                        w.WriteEndElement();
                                    }
                                }
                            }
                            w.WriteEndElement();
                        }
                    }
                }
            }
            w.WriteEndElement();
            w.Flush();
            w.Close();
            remoteRequest = s.ToString();
            //Database access
            if (!IsSessionIdValid())
            {
                return (false);
            }
            // Same default-and-fail pattern: a non-OK return leaves errorRoot null and the method
            // returns false.
            string remoteResponse = "<BrandedDatabaseTables></BrandedDatabaseTables>";
            ReturnCodes res = m_oDataAccessModule.CheckBrandedDatabaseUpdate(ref remoteResponse, remoteRequest, UpdateServer, SessionID);
            XmlElement errorRoot = null;
            if (res == ReturnCodes.AutoloaderReturnCode_OK)
            {
                //Convert XML to XmlDocument
                XmlDocument errorDoc = new XmlDocument();
                doc.LoadXml(remoteResponse);
                errorRoot = doc.DocumentElement;
            }
            if (errorRoot == null || errorRoot.ChildNodes.Count == 0)
            {
                return (false);
            }
            // Replaced only on a normal run; population passes append to the caller's list.
            if (!ForCachePopulation)
            {
                BrandedDatabases = new List<DBStruct>();
            }
            foreach (XmlNode DBNode in errorRoot)
            {
                if (DBNode.NodeType == XmlNodeType.Element)
                {
                    DBStruct currentDB = new DBStruct();
                    currentDB.alTables = new ArrayList();
                    foreach (XmlAttribute attr in DBNode.Attributes)
                    {
                        switch (attr.Name.ToLower())
                        {
                            case "name":
                                currentDB.DBName = attr.Value;
                                break;
                            case "path":
                                currentDB.DBPath = attr.Value;
                                break;
                            case "version":
                                currentDB.DBVersion = attr.Value;
                                break;
                            // Compared lower-cased, so DLNewDB, dlnewdb or DlNewDb are all read,
                            // but the value must be exactly "1".
                            case "dlnewdb":
                                currentDB.DownloadNewDB = attr.Value == "1";
                                break;
                        }
                    }

                    if (dbFileManifestNames.ContainsKey(currentDB.DBName))
                    {
                        currentDB.SupportManifestName = dbFileManifestNames[currentDB.DBName];
                    }

                    foreach (XmlNode TableNode in DBNode)
                    {
                        if (TableNode.NodeType == XmlNodeType.Element)
                        {
                            DBTable t = new DBTable();
                            t.alXMLFiles = new ArrayList();
                            foreach (XmlAttribute attr in TableNode.Attributes)
                            {
                                switch (attr.Name.ToLower())
                                {
                                    case "name":
                                        t.TableName = attr.Value;
                                        break;
                                    case "version":
                                        t.NewVersion = int.Parse(attr.Value);
                                        break;
                                    case "guidrecord":
                                        t.GUID = new Guid(attr.Value);
                                        break;
                                    case "currentversion":
                                        t.CurrentVersion = attr.Value;
                                        break;
                                }
                            }
                            if (currentDB.DownloadNewDB == false)
                            {
                                foreach (XmlNode XMLNode in TableNode)
                                {
                                    string XMLfull = "";
                                    foreach (XmlAttribute attr in XMLNode.Attributes)
                                    {
                                        if (attr.Name.ToLower() == "filename")
                                        {
                                            XMLfull = attr.Value;
                                        }
                                    }
                                    if (XMLfull != string.Empty)
                                    {
                                        t.alXMLFiles.Add(XMLfull);
                                    }
                                }
                            }
                            currentDB.alTables.Add(t);
                        }
                    }

                    // Same decision as for integration databases: the full-cache role always
                    // validates, and other roles validate only with the manifest cache check
                    // enabled and when the run is a service, nothing has been flagged yet, or the
                    // role is cache-only.
                    bool processThisDatabase = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache) ||
                        (!SkipManifestCacheCheck &&
                        (RunningFromService || !DownloadAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly));

                    bool downloadThisDatabase = false;

                    if (processThisDatabase)
                    {

                        // Starts true, so only DownloadNewDB databases are checked against the
                        // cache. A failed check flags a download and, in the cache-only role,
                        // records a VersionMismatch message and marks DBIntegrationDatabases as
                        // failed, the same section the integration check sets.
                        bool zipFileVersionIsOlder = true;
                        
                        if (currentDB.DownloadNewDB)
                        {
                            zipFileVersionIsOlder &= CheckCacheForDatabase(currentDB, ref cacheValidationErrors);
                        }

                        if (!zipFileVersionIsOlder)
                        {
                            DownloadAvailable = true;

                            if ((m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache && ForCachePopulation == false) || (RunningFromService))
                            {
                                downloadThisDatabase = true;
                            }

                            if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                            {
                                ErrorMessages += Convert.ToInt32(Autoloader.AutoloaderReturnCode.VersionMismatch).ToString() + ":" + currentDB.DBName + "\n";
                                FailedSections |= Autoloader.Shared.AutoloaderSectionsThatCanFail.DBIntegrationDatabases;
                            }
                        }
                    }

                    // Non-service normal runs queue everything from the reply; population runs
                    // queue a database only on a service cache miss.
                    if (!RunningFromService && !ForCachePopulation)
                    {
                        downloadThisDatabase = true;
                    }

                    if (downloadThisDatabase)
                    {
                        currentDB.ForCachePopulation = ForCachePopulation;
                        BrandedDatabases.Add(currentDB);
                    }
                }
            }
            return (BrandedDatabases != null && BrandedDatabases.Count > 0);
        }

        /// <summary>
        /// The target is RootDirectory concatenated, with no separator added, to the directory part
        /// of BasePath, with the version optionally appended. Example: BasePath "Data\Maps",
        /// Version 3 and AddVersionToBasePath true give GetDirectoryName("Data\Maps\3\") =
        /// "Data\Maps\3", so RootDirectory or BasePath must supply the joining separator. Returns
        /// false without deleting anything when the resolved path falls outside the root.
        /// </summary>
        public bool CleanDirectory(ZipFileStruct file, List<string> pathsToSkip)
        {
            DirectoryInfo dir;
            if (file.AddVersionToBasePath)
            {
                dir = new DirectoryInfo(this.RootDirectory + Path.GetDirectoryName(file.BasePath + "\\" + file.Version.ToString() + "\\"));
            }
            else
            {
                dir = new DirectoryInfo(this.RootDirectory + Path.GetDirectoryName(file.BasePath + "\\"));
            }
            // DirectoryInfo resolves relative segments such as "..", so this test sees the final
            // absolute path and stops a BasePath from climbing above RootDirectory.
            if (!IsWithinRootDirectory(dir))
            {
                this.PostMessageToLogFile("Skipping deletion of path outside root directory: " + dir.FullName, "AutoloaderLib.CleanDirectory");
                return (false);
            }
            return (CleanDirectorySafeAndRecursive(dir, pathsToSkip));
        }

        /// <summary>
        /// Compares both paths with trailing separators removed and case ignored; the target passes
        /// when it equals the root or starts with the root plus a separator. Example: root "C:\App"
        /// accepts "C:\App\Maps" but rejects "C:\AppData", which a bare prefix test would accept.
        /// An empty RootDirectory is treated as the current directory.
        /// </summary>
        private bool IsWithinRootDirectory(DirectoryInfo dir)
        {
            char[] separators = new char[] { Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar };
            string root = Path.GetFullPath(string.IsNullOrEmpty(this.RootDirectory) ? "." : this.RootDirectory).TrimEnd(separators);
            string target = dir.FullName.TrimEnd(separators);
            return target.Equals(root, StringComparison.OrdinalIgnoreCase) ||
                target.StartsWith(root + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Deletes dir and everything under it, depth first, except directories whose full path
        /// contains an entry of pathsToSkip. Returns true for a directory that does not exist. A
        /// skipped directory is only logged and keeps its parent from being removed; that case
        /// surfaces as the IOException handled below and leaves OK unchanged.
        /// </summary>
        private bool CleanDirectorySafeAndRecursive(DirectoryInfo dir, List<string> pathsToSkip)
        {
            bool OK = true;
            try
            {
                if (dir.Exists == true)
                {
                    bool deletePath = true;
                    foreach (string p in pathsToSkip)
                    {
                        // A plain case-sensitive substring test on the full path: a skip entry
                        // "Config" also protects "MyConfigBackup", and nothing beneath a protected
                        // directory is visited.
                        if (dir.FullName.Contains(p))
                        {
                            deletePath = false;
                            break;
                        }
                    }
                    if (deletePath)
                    {
                        //Get Directories underneath this one and delete them first
                        DirectoryInfo[] directories = dir.GetDirectories();
                        if (directories != null && directories.Length > 0)
                        {
                            foreach (DirectoryInfo d in directories)
                            {
                                // Subdirectories are cleaned first so dir is empty by the time it
                                // is deleted; a false from any child makes the whole result false.
                                OK &= CleanDirectorySafeAndRecursive(d, pathsToSkip);
                            }
                        }

                        //Get Files underneath this directory and delete them
                        FileInfo[] files = dir.GetFiles();
                        foreach (FileInfo f in files)
                        {
                            // Files are deleted one at a time; an exception here leaves the
                            // remaining files and the directory itself in place.
                            f.Delete();
                        }

                        //Delete Directory since we are gun-ho 
                        dir.Delete();
                    }
                    else
                    {
                        this.PostMessageToLogFile("Skipping deletion of path: " + dir.FullName, "AutoloaderLib.CleanDirectorySafeAndRecursive");
                    }
                }
            }
            catch (IOException ioex)
            {
                // Only the "directory is not empty" IOException is swallowed. That case arises
                // when a skipped subdirectory was kept, so the parent cannot be removed. The check
                // compares the Win32 error code carried by the exception, so it does not depend on
                // the message language or wording. Any other IOException is rethrown to the caller
                // rather than turned into a false result.
                if ((System.Runtime.InteropServices.Marshal.GetHRForException(ioex) & 0xFFFF) != 145)
                {
                    throw;
                }
            }
            catch
            {
                // Any other exception, such as denied access, becomes a false result instead of
                // propagating.
                OK = false;
            }
            return (OK);
        }

        /// <summary>
        /// Builds one ZipFileStruct per entry of the manifest's ZipFiles section and uses Open to
        /// mark the ones to fetch now. Returns true when at least one entry is marked. Unlike the
        /// database checks it never calls the server and always replaces alZipFiles, leaving it
        /// empty when the manifest or its sections are missing.
        /// </summary>
        private bool CheckForZipFileUpdate(ref List<ZipFileStruct> alZipFiles, string remoteManifest, ref bool DownloadsAvailable, ref string ErrorMessages, ref Autoloader.Shared.AutoloaderSectionsThatCanFail FailedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {

            bool hasUpdatesAvailable = false;

            alZipFiles = new List<ZipFileStruct>();
            
            XmlDocument doc = new XmlDocument();

            if (remoteManifest != null && remoteManifest.Length > 0) 
            {
                doc.LoadXml(remoteManifest);
                XmlElement root = doc.DocumentElement;
                XmlNode x = root.SelectSingleNode("Versioned");

                if (x != null) 
                {
                    XmlNode ZipFileInfo = x.SelectSingleNode("ZipFiles");
                    if (ZipFileInfo != null)
                    {
                        foreach (XmlNode ZipFileXmlNode in ZipFileInfo.ChildNodes)
                        {
                            List<int> brandIds = new List<int>();
                            bool UserHasAccessToFile = true;
                            // BrandIDs is a comma list such as "3,7"; a file with brand IDs is
                            // available only if HasAccessToBrand is true for at least one of them,
                            // while a missing or empty BrandIDs gives every user access.
                            // Convert.ToInt32 throws on a non-numeric entry.
                            if (ZipFileXmlNode.Attributes["BrandIDs"] != null && !string.IsNullOrEmpty(ZipFileXmlNode.Attributes["BrandIDs"].InnerText))
                            {
                                string[] brandIdStrings = ZipFileXmlNode.Attributes["BrandIDs"].InnerText.Split(',');
                                foreach (string brandIdString in brandIdStrings)
                                {
                                    brandIds.Add(Convert.ToInt32(brandIdString));
                                }
                            }

                            if (brandIds.Count > 0)
                            {
                                UserHasAccessToFile = false;

                                foreach (int brandId in brandIds)
                                {
                                    if (this.HasAccessToBrand(brandId))
                                    {
                                        UserHasAccessToFile = true;
                                        break;
                                    }
                                }
                            }

                            // FileName, DatabaseVersion, Path, filechunk and filesize are read
                            // without null checks, so the manifest must carry each of them;
                            // fullrelease is optional and keeps its default when absent, and any
                            // casing of "true" sets it.
                            string ZipFileName = ZipFileXmlNode.Attributes["FileName"].InnerText;
                            int VersionNum = Int32.Parse(ZipFileXmlNode.Attributes["DatabaseVersion"].InnerText);

                            bool verificationCheck = false;
                            if (UserHasAccessToFile)
                            {
                                // An update is pending when the installed version is below the
                                // manifest's, e.g. local 4 and manifest 5. Files the user cannot
                                // access are never pending.
                                verificationCheck = this.GetZipFileVersion(ZipFileName) < VersionNum;
                            }
                            ZipFileStruct zStruct = new ZipFileStruct();
                            zStruct.BasePath = ZipFileXmlNode.Attributes["Path"].InnerText;
                            zStruct.FileName = ZipFileName;
                            zStruct.FileChunk = Int32.Parse(ZipFileXmlNode.Attributes["filechunk"].InnerText);
                            zStruct.FileSize = Int32.Parse(ZipFileXmlNode.Attributes["filesize"].InnerText);
                            if (ZipFileXmlNode.Attributes["fullrelease"] != null)
                                zStruct.FullRelease = ZipFileXmlNode.Attributes["fullrelease"].InnerText.ToUpper() == "TRUE" ? true : false;
                            zStruct.Version = VersionNum;
                            zStruct.CurrentUserHasAccessToBrand = UserHasAccessToFile;

                            // Cache validation runs for every file in the full-cache role. In
                            // other roles it runs only for pending, accessible files, with the
                            // manifest cache check enabled, and when the run is a service, nothing
                            // has been flagged yet, or the role is cache-only.
                            bool validateCacheFileVersion = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache) ||
                                (verificationCheck &&
                                !SkipManifestCacheCheck &&
                                UserHasAccessToFile &&
                                (RunningFromService || !DownloadsAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly));

                            bool openZipFile = false;

                            bool displayError = false;

                            if (validateCacheFileVersion)
                            {
                                // When the cache check returns false, a desktop run flags
                                // downloads for pending files. The full-cache role opens the file
                                // even when it is not pending, and a service opens pending files.
                                // The cache-only role logs a VersionMismatch for pending files and
                                // sets displayError.
                                if (!this.CheckCacheForZipFileUpdate(zStruct, ref cacheValidationErrors))
                                {

                                    if (!RunningFromService)
                                    {
                                        if (verificationCheck)
                                        {
                                            DownloadsAvailable = true;
                                        }
                                    }

                                    if ((m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache) || (RunningFromService && verificationCheck == true))
                                    {
                                        openZipFile = true;
                                    }

                                    if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                                    {
                                        if (verificationCheck)
                                        {
                                            ErrorMessages += Convert.ToInt32(Autoloader.AutoloaderReturnCode.VersionMismatch).ToString() + ":" + zStruct.FileName + "\n";
                                            displayError = true;
                                        }
                                    }
                                }
                            }

                            // Desktop runs open every pending, accessible file unless the
                            // cache-only branch reported it. Example: cache-only role, local 4,
                            // manifest 5, cache check false: the error is appended and
                            // displayError is set, so the file is listed with Open false while
                            // DownloadsAvailable becomes true.
                            if (!RunningFromService)
                            {
                                if (verificationCheck)
                                {
                                    if (UserHasAccessToFile && !displayError)
                                    {
                                        openZipFile = true;
                                    }
                                }
                            }
                            zStruct.Open = openZipFile;
                            // Every entry is listed whether it is opened or not, so later steps
                            // see the full set with its access and Open flags.
                            alZipFiles.Add(zStruct);
                            if (openZipFile)
                            {
                                hasUpdatesAvailable = true;
                            }
                        }
                    }
                }
            }

            //Sort the zip files list by file name and version.
            if (alZipFiles.Count > 1)
            {
                // The sort key is the file name followed by the version padded to six digits, so
                // versions of one name sort numerically: "pack.zip000003" comes before
                // "pack.zip000012", where unpadded text would put "12" first. Entries with
                // different names group by name.
                alZipFiles.Sort(
                    delegate(ZipFileStruct a, ZipFileStruct b)
                    {
                        string aCompare = a.FileName + a.Version.ToString("000000");
                        string bCompare = b.FileName + b.Version.ToString("000000");
                        return aCompare.CompareTo(bCompare);
                    });
            }

            return(hasUpdatesAvailable);
        }
    }
}
