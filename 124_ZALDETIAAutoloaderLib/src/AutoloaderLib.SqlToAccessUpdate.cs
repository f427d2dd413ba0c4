/*
 * Builds an update request that lists each SQL-to-Access database and its local table versions,
 * sends it to the update server, and uses the reply and the local cache to decide which databases
 * go on the update list. It also sends failure and throttling e-mails, and reads and writes schema
 * version rows in local databases. It reads zip file versions and creates or checks PK vendor
 * client databases from blank template files. The methods share instance state such as
 * m_oDataAccessModule, m_oCacheRole, RootDirectory, bErrorEmailSent and oLogUtil. The two e-mail
 * methods share one sent flag, so only the first send attempt in an instance goes out.
 */
namespace ZALDETIA.AutoloaderLib
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Common;
    using System.Diagnostics.CodeAnalysis;
    using System.IO;
    using System.Net.Mail;
    using System.Text;
    using System.Threading;
    using System.Xml;

    public partial class AutoloaderLib
    {
        /// <summary>
        /// Checks to see if an update is available for the data
        /// </summary>
        /// <param name="SqlToAccessDatabases">Contains a list of the sqltoaccess databases to update</param>
        /// <param name="remoteManifest">The xml received from the local manifest</param>
        /// <param name="DownloadsAvailable">Indicates if there are any existing downloads in the cache, if there are
        /// then we will only validate the data in the cache and not do the work of the download. The download knows
        /// how to build the sqltoaccess dbs from the downloaded files. Used to speed up cache validation.
        /// </param>
        /// <returns>True if update available</returns>
        [SuppressMessage("Microsoft.Security", "CA2100:ReviewSqlQueriesForSecurityVulnerabilities", Justification = "Not a vulnerability. Only results obtained from executing xml returned from the server.")]
        private bool CheckSQLToAccessUpdate(ref List<DBStruct> SqlToAccessDatabases, string remoteManifest,
          ref bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // The method works in two phases. First it builds request XML from the remote manifest
            // plus local version numbers and sends it through m_oDataAccessModule. Then it turns
            // each Database element of the reply into a DBStruct and decides whether that database
            // joins SqlToAccessDatabases. databaseInfoData maps each database name to
            // [databaseinfo1, databaseinfo2] from the manifest, because the second phase needs
            // these values to decrypt passwords and reads them only from this map.
            Dictionary<string, List<string>> databaseInfoData = new Dictionary<string, List<string>>();

            // The module is created on demand here because the server call after the request is
            // built goes through it.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            bool IsInternal = false;

            // generate table list xml
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            // The writer fills sb. The root element gets the user attributes, followed by one
            // Database child for each database that is not skipped. When the manifest is null or
            // empty, or has no Versioned node, the request still goes out with just the root
            // element.
            XmlWriter writer = XmlWriter.Create(sb, settings);
            writer.WriteStartElement(@"SqlToAccessTables");

            // UserID must parse as a Guid or the constructor throws. IsInternal drives
            // skipforinternalusers below and is also passed to the server call and to the cache
            // checks in the second phase.
            IsInternal = IsUserInternal(new Guid(UserID));
            writer.WriteAttributeString("IsInternalUser", IsInternal.ToString());
            writer.WriteAttributeString("UserID", UserID);
            
            if (remoteManifest != null && remoteManifest.Length > 0)
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(remoteManifest);

                XmlNode versionedNode = doc.DocumentElement.SelectSingleNode("Versioned");
                if (versionedNode != null)
                {
                    XmlNode sqlToAccessTables = versionedNode.SelectSingleNode("SqlToAccessTables");
                    // A Versioned node whose SqlToAccessTables is missing or has no children ends
                    // the method with false before the session check or any server call.
                    if (sqlToAccessTables == null || sqlToAccessTables.ChildNodes.Count == 0)
                    {
                        return false;
                    }

                    int localVersionFromManifest = -1;
                    string sqlDB = "";
                    string accessDBPath = "";
                    string dbversion = "";
                    string sqlTable = "";
                    string versionFromManifest = "-1";
                    List<Guid> allClientsToUpdate = null;
                    List<Guid> allGroupsToUpdate = null;
                    // Only element children count as databases. The NodeType check skips
                    // whitespace, text and comment nodes.
                    foreach (XmlNode dbNode in sqlToAccessTables)
                    {
                        if (dbNode.NodeType == XmlNodeType.Element)
                        {
                            bool bSkipDatabase = false;
                            bool bCreateDatabaseOnly = false;
                            string databaseInfo1 = string.Empty;
                            string databaseInfo2 = string.Empty;
                                
                            // When skipforinternalusers matches, the break stops reading this
                            // node, so any databaseinfo attributes after it stay empty in the
                            // values stored in databaseInfoData.
                            foreach (XmlAttribute dbAttr in dbNode.Attributes)
                            {
                                if (dbAttr.Name == "name")
                                {
                                    sqlDB = dbAttr.Value;
                                }
                                else if (dbAttr.Name == "path")
                                {
                                    accessDBPath = dbAttr.Value;
                                }
                                else if (dbAttr.Name == "version")
                                {
                                    dbversion = dbAttr.Value;
                                }
                                else if (dbAttr.Name == "skipforinternalusers")
                                {
                                    // if this DB should be skipped for internal users, skip and then break out of the foreach loop the iterates over the database attributes
                                    if (dbAttr.Value.Equals("true", StringComparison.InvariantCultureIgnoreCase) && IsInternal == true)
                                    {
                                        bSkipDatabase = true;
                                        break;
                                    }
                                }
                                else if (dbAttr.Name == "createdatabaseonly")
                                {
                                    const string trueStr = "true";
                                    if (dbAttr.Value.Equals(trueStr, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        bCreateDatabaseOnly = true;
                                    }
                                }
                                else if (dbAttr.Name == "databaseinfo1")
                                {
                                    databaseInfo1 = dbAttr.Value.ToString();
                                }
                                else if (dbAttr.Name == "databaseinfo2")
                                {
                                    databaseInfo2 = dbAttr.Value.ToString();
                                }
                            } // end for each each retrieving the attributes of the current database

                            // If the values don't exist in the dictionary already, add them to the dictionary for use later (for decrypting passwords of new mdbs)
                            if (!databaseInfoData.ContainsKey(sqlDB))
                            {
                                // A name is stored only the first time it appears, so a repeated
                                // database name keeps the databaseinfo values of its first node.
                                databaseInfoData.Add(sqlDB, new List<string>());
                                databaseInfoData[sqlDB].Add(databaseInfo1);
                                databaseInfoData[sqlDB].Add(databaseInfo2);
                            }
                                
                            // If this DB is a completely new database, there's no need to validate anything in it other than it exists
                            if (bCreateDatabaseOnly && File.Exists(RootDirectory + accessDBPath))
                            {
                                // A createdatabaseonly database is left out of the request once
                                // its file exists under RootDirectory. While the file is missing,
                                // it is sent like any other database.
                                bSkipDatabase = true;
                            }
                                
                            if (bSkipDatabase == false)
                            {
                                // Add the database information into the XML that will be sent to the server to check for updates for this db
                                writer.WriteStartElement("Database");
                                // This Database element stays open across both table loops below.
                                // Every tld attribute has to be written in the first loop, because
                                // XmlWriter accepts attributes only before the first child Table
                                // element is started.
                                writer.WriteAttributeString("name", sqlDB);
                                writer.WriteAttributeString("path", accessDBPath);
                                writer.WriteAttributeString("version", dbversion);
                                if (!string.IsNullOrEmpty(databaseInfo1))
                                {
                                    writer.WriteAttributeString("databaseinfo1", databaseInfo1);
                                }

                                if (!string.IsNullOrEmpty(databaseInfo2))
                                {
                                    writer.WriteAttributeString("databaseinfo2", databaseInfo2);
                                }

                                // The local database is opened with a password decoded from base64
                                // and then decrypted from databaseinfo2. Without databaseinfo2, an
                                // empty password is used.
                                string password = !string.IsNullOrEmpty(databaseInfo2) ? LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(databaseInfo2)) : string.Empty;
                                // localDBVersions supplies the filter GUID lists and the current
                                // table versions written into the Table elements of the second
                                // loop.
                                DBVersions localDBVersions = GetLocalDBVersionsTable(sqlDB, accessDBPath, password);

                                // Build a list of tables that the local database contains and send them to the server as part of the request to see if there are updates
                                HashSet<string> listOfTablesInTheDatabase = new HashSet<string>();

                                // The counter runs across all tables of this database, so the
                                // names tld1, tld2, and so on never repeat inside one Database
                                // element. For example, table Clients with subtabledata
                                // UserOrVendorClient, parents True and version 5 yields tld1
                                // CLIENTS<sep>vendors, tld2 CLIENTS<sep>parents and tld3
                                // CLIENTS<sep>version<sep>5, and the next table starts at tld4.
                                int numAttributesNeeded = 0;
                                foreach (XmlNode tableNode in dbNode)
                                {
                                    if (tableNode.NodeType == XmlNodeType.Element)
                                    {
                                        // For each table, we may invoke some special logic where we are going to need to check some additional "tables" -- these tables may have special names (e.g. marked with the
                                        // UserClients / ClientGroupings tags) -- don't include in the "regular" tables array then.

                                        string sTableName = string.Empty;
                                        string SubTableData = string.Empty;
                                        string Parents = string.Empty;
                                        string version = string.Empty;

                                        foreach (XmlAttribute tableAttr in tableNode.Attributes)
                                        {
                                            string attributeName = tableAttr.Name;
                                            string attributeValue = tableAttr.Value;

                                            if (attributeName == "name")
                                            {
                                                // Capitalize the value here to ensure that at one end or the other every value will be in all caps -- this ensures that we will be able
                                                // to do case insensitive comparisons (just all uppers since we always uppercase the table name when looking up against dictionary values)
                                                sTableName = attributeValue.ToUpper();
                                            }
                                            else if (attributeName == "version")
                                            {
                                                version = attributeValue;
                                            }
                                            else if (attributeName == "subtabledata")
                                            {
                                                if (attributeValue == "UserOrVendorClient")
                                                {
                                                    SubTableData = "True";
                                                }
                                            }
                                            else if (attributeName == "vendors")
                                            {
                                                // The vendors value overwrites SubTableData, so
                                                // whichever of subtabledata and vendors comes later
                                                // on the node decides. Only a final value of True,
                                                // in any case, produces a vendors entry.
                                                SubTableData = attributeValue;
                                            }
                                            else if (attributeName == "parents")
                                            {
                                                Parents = attributeValue;
                                            }
                                        }

                                        // Both this check and the parents check compare with True
                                        // while ignoring case, so True, TRUE and true all add an
                                        // entry.
                                        if (string.Equals(SubTableData, "True", StringComparison.OrdinalIgnoreCase))
                                        {
                                            ++numAttributesNeeded;

                                            string sTableLevelDataName = sTableName + SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR + "vendors";
                                            writer.WriteAttributeString("tld" + numAttributesNeeded.ToString(), sTableLevelDataName);
                                            listOfTablesInTheDatabase.Add(sTableLevelDataName);
                                        }

                                        if (string.Equals(Parents, "True", StringComparison.OrdinalIgnoreCase))
                                        {
                                            ++numAttributesNeeded;
                                            string sTableLevelDataName = sTableName + SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR + "parents";
                                            writer.WriteAttributeString("tld" + numAttributesNeeded.ToString(), sTableLevelDataName);
                                            listOfTablesInTheDatabase.Add(sTableLevelDataName);
                                        }

                                        // Add the version tracking entry for the table too
                                        ++numAttributesNeeded;
                                        // The version entry is written for every table. When the
                                        // table has no version attribute, the entry ends with the
                                        // separator followed by an empty string.
                                        string sVersionEntry = sTableName + SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR + "version" + SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR + version;
                                        writer.WriteAttributeString("tld" + numAttributesNeeded.ToString(), sVersionEntry);
                                        listOfTablesInTheDatabase.Add(sVersionEntry);
                                    }
                                }

                                // The filter lists are cached per database. They are reset here so
                                // each database reads its own localDBVersions, and each list is
                                // filled at most once, by the first table that needs that filter
                                // type.
                                allClientsToUpdate = null;
                                allGroupsToUpdate = null;
                                foreach (XmlNode tableNode in dbNode)
                                {
                                    if (tableNode.NodeType == XmlNodeType.Element)
                                    {
                                        // The second pass writes the Table elements: one per table
                                        // when unfiltered, or one per filter GUID for tables
                                        // filtered by client or client grouping.
                                        sqlTable = string.Empty;
                                        string sClientHoldingSectionName = string.Empty;
                                        SQLToAccessFilterType eFilterType = SQLToAccessFilterType.None;
                                        string sVendors = string.Empty;

                                        foreach (XmlAttribute tableAttr in tableNode.Attributes)
                                        {
                                            if (tableAttr.Name == "name")
                                            {
                                                sqlTable = tableAttr.Value;
                                            }
                                            else if (tableAttr.Name == "version")
                                            {
                                                versionFromManifest = tableAttr.Value;
                                            }
                                            else if (tableAttr.Name == "subtabledata")
                                            {
                                                // UserClients maps to the Client filter and
                                                // ClientGroupings to the ClientGrouping filter.
                                                // UserOrVendorClient maps to the Client filter under
                                                // UserClients with vendors set to True. Any other
                                                // value leaves the filter at None, so the table is
                                                // sent unfiltered.
                                                switch (tableAttr.Value)
                                                {
                                                    case "UserClients":
                                                        sClientHoldingSectionName = tableAttr.Value;
                                                        eFilterType = SQLToAccessFilterType.Client;
                                                        break;

                                                    case "ClientGroupings":
                                                        sClientHoldingSectionName = tableAttr.Value;
                                                        eFilterType = SQLToAccessFilterType.ClientGrouping;
                                                        break;

                                                    case "UserOrVendorClient":
                                                        sClientHoldingSectionName = "UserClients";
                                                        eFilterType = SQLToAccessFilterType.Client;
                                                        sVendors = "True";
                                                        break;
                                                }
                                            }
                                            else if (tableAttr.Name == "vendors")
                                            {
                                                sVendors = tableAttr.Value;
                                            }
                                        }

                                        if (eFilterType != SQLToAccessFilterType.None)
                                        {
                                            List<Guid> itemsToCheck = null;

                                            if (eFilterType == SQLToAccessFilterType.Client)
                                            {
                                                if (allClientsToUpdate == null)
                                                {
                                                    allClientsToUpdate = localDBVersions.GetAllFiltersInTable(SQLToAccessFilterType.Client);
                                                }
                                                itemsToCheck = allClientsToUpdate;
                                            }
                                            else if (eFilterType == SQLToAccessFilterType.ClientGrouping)
                                            {
                                                if (allGroupsToUpdate == null)
                                                {
                                                    allGroupsToUpdate = localDBVersions.GetAllFiltersInTable(SQLToAccessFilterType.ClientGrouping);
                                                }
                                                itemsToCheck = allGroupsToUpdate;
                                            }

                                            // One Table element is written per GUID. For example,
                                            // three local client GUIDs give three elements with
                                            // the same name but different GUIDRecord and
                                            // CurrentVersion. If the local database holds no GUIDs
                                            // of that type, this table writes no Table element at
                                            // all.
                                            foreach (Guid filter in itemsToCheck)
                                            {
                                                writer.WriteStartElement("Table");
                                                writer.WriteAttributeString("name", sqlTable);
                                                writer.WriteAttributeString("version", versionFromManifest);
                                                writer.WriteAttributeString("GUIDRecord", filter.ToString());
                                                // UserClients with vendors True is folded back into
                                                // UserOrVendorClient. This way the reply carries the
                                                // vendor marker that the second phase turns into
                                                // IncludeVendorClients.
                                                string sSubTableData = (sClientHoldingSectionName == "UserClients" && string.Equals(sVendors, "True", StringComparison.OrdinalIgnoreCase)) ? "UserOrVendorClient" : sClientHoldingSectionName;
                                                writer.WriteAttributeString("subtabledata", sSubTableData);
                                                    
                                                // The local version is read per filter GUID under
                                                // the key table name plus _Version. Unfiltered
                                                // tables use the same key with Guid.Empty.
                                                localVersionFromManifest = localDBVersions.GetTableVersion(filter, sqlTable + "_Version");
                                                    
                                                writer.WriteAttributeString("CurrentVersion", localVersionFromManifest.ToString());
                                                writer.WriteEndElement();
                                            }
                                        }
                                        else
                                        {
                                            // The "table" is just the whole database in no filtering layout
                                            writer.WriteStartElement("Table");
                                            // The versionFromManifest written here is the last
                                            // version attribute read from a table node, as in the
                                            // filtered branch.
                                            writer.WriteAttributeString("name", sqlTable);
                                            writer.WriteAttributeString("version", versionFromManifest);
                                            localVersionFromManifest = localDBVersions.GetTableVersion(Guid.Empty, sqlTable + "_Version");
                                            writer.WriteAttributeString("CurrentVersion", localVersionFromManifest.ToString());
                                            writer.WriteEndElement();
                                        }
                                    }
                                }

                                // End the database element
                                writer.WriteEndElement();
                            }
                        }
                    }
                }
            }

            // This closes the root element. Flush and Close must run before sb is read, or
            // buffered output would be missing from localManifest.
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            string localManifest = @"";
            localManifest = sb.ToString();
            // The session is checked after the request is built but before the server call. An
            // invalid session returns false and leaves SqlToAccessDatabases unchanged.
            if (!IsSessionIdValid())
            {
                return false;
            }

            // strData starts as an empty root and is replaced through ref by the server reply. The
            // last argument tells the server whether this instance populates the full cache.
            string strData = "<SqlToAccessTables></SqlToAccessTables>";
            AutoloaderReturnCode res = m_oDataAccessModule.CheckSqlToAccessUpdate(ref strData, localManifest, IsInternal, UpdateServer, SessionID, m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache);
            XmlElement xmlDocElement = null;
            if (res == AutoloaderReturnCode.Success)
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(strData);
                xmlDocElement = xmlDoc.DocumentElement;
            }

            // A failed call, or a reply without child nodes, returns false before
            // SqlToAccessDatabases is replaced.
            if (xmlDocElement == null || xmlDocElement.ChildNodes.Count == 0)
            {
                return false;
            }

            // The outer loop here decides if we should update at all -- this is loop is just to decide, per-database, which ones we will update
            // once we get into the next loop, we will construct individual update paths per database
            SqlToAccessDatabases = new List<DBStruct>();
            // From here the caller's SqlToAccessDatabases has already been replaced by a fresh
            // list. Each reply Database element becomes one DBStruct, which is added only when the
            // checks below allow it.
            foreach (XmlNode dbNode in xmlDocElement)
            {
                if (dbNode.NodeType == XmlNodeType.Element)
                {
                    DBStruct currentDB;
                    // The struct starts from its default value, so alTables and AllTableLevelData
                    // are created here before the attribute and table loops add to them.
                    currentDB = default(DBStruct);
                    currentDB.alTables = new ArrayList();
                    currentDB.AllTableLevelData = new Dictionary<string, TableLevelData>();

                    string tableName;
                    TableLevelData allTableLevelDataForTable;

                    foreach (XmlAttribute dbAttr in dbNode.Attributes)
                    {
                        if (dbAttr.Name == "name")
                        {
                            currentDB.DBName = dbAttr.Value;
                        }
                        else if (dbAttr.Name == "path")
                        {
                            currentDB.DBPath = dbAttr.Value;
                        }
                        else if (dbAttr.Name == "version")
                        {
                            currentDB.DBVersion = dbAttr.Value;
                        }
                        else if (dbAttr.Name == "DLNewDB")
                        {
                            // Only the exact value 1 requests a new database download. Any other
                            // value leaves DownloadNewDB false.
                            currentDB.DownloadNewDB = (dbAttr.Value == "1");
                        }
                        else if (dbAttr.Name.StartsWith("tld"))
                        {
                            // Each tld value is split on the separator, reversing the encoding
                            // from the first phase. Index 0 is the table name, uppercased to match
                            // the keys used elsewhere, and index 1 is the kind. Every tld entry
                            // creates a TableLevelData for its table, including version entries,
                            // but only parents and vendors set a flag.
                            string[] tableLevelDataSplit = dbAttr.Value.Split(new string[] { SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR }, StringSplitOptions.None);
                            tableName = tableLevelDataSplit[0].ToUpper();

                            // May be the first occurence for this particular table in this particular database -- may not already have the TableLevelData object instantiated right now

                            if (!currentDB.AllTableLevelData.TryGetValue(tableName, out allTableLevelDataForTable))
                            {
                                allTableLevelDataForTable = new TableLevelData();
                                currentDB.AllTableLevelData[tableName] = allTableLevelDataForTable;
                            }

                            switch (tableLevelDataSplit[1])
                            {
                                case "parents":
                                    allTableLevelDataForTable.IncludeParentClients = true;
                                    break;

                                case "vendors":
                                    allTableLevelDataForTable.IncludeVendorClients = true;
                                    break;
                            }
                        }
                    }

                    // Password is decrypted from databaseinfo1 and PasswordAccessKey from
                    // databaseinfo2, and an empty value becomes an empty string. A database name
                    // that the reply contains but the manifest did not leaves both values at their
                    // defaults.
                    if (databaseInfoData.ContainsKey(currentDB.DBName))
                    {
                        if (databaseInfoData[currentDB.DBName].Count >= 1)
                        {
                            string databaseInfo1 = databaseInfoData[currentDB.DBName][0];
                            currentDB.Password = string.IsNullOrEmpty(databaseInfo1) ? string.Empty : LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(databaseInfo1));
                        }

                        if (databaseInfoData[currentDB.DBName].Count >= 2)
                        {
                            string databaseInfo2 = databaseInfoData[currentDB.DBName][1];
                            currentDB.PasswordAccessKey = string.IsNullOrEmpty(databaseInfo2) ? string.Empty : LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(databaseInfo2));
                        }
                    }

                    foreach (XmlNode tableNode in dbNode.ChildNodes)
                    {
                        if (tableNode.NodeType == XmlNodeType.Element)
                        {
                            DBTable currentTable;
                            currentTable = new DBTable();
                            string subTableData = string.Empty;

                            foreach (XmlAttribute tableAttr in tableNode.Attributes)
                            {
                                if (tableAttr.Name == "name")
                                {
                                    currentTable.TableName = tableAttr.Value;
                                }
                                else if (tableAttr.Name == "version")
                                {
                                    // A non-numeric version makes int.Parse throw a
                                    // FormatException out of this method. A table without a
                                    // version attribute keeps the default NewVersion.
                                    currentTable.NewVersion = int.Parse(tableAttr.Value);
                                }
                                else if (tableAttr.Name == "GUIDRecord")
                                {
                                    currentTable.GUID = new Guid(tableAttr.Value);
                                }
                                else if (tableAttr.Name == "CurrentVersion")
                                {
                                    currentTable.CurrentVersion = tableAttr.Value;
                                }
                                else if (tableAttr.Name == "subtabledata")
                                {
                                    subTableData = tableAttr.Value;
                                }
                            }

                            if (!string.IsNullOrEmpty(subTableData))
                            {
                                // UserOrVendorClient is stored as UserClients. The vendor part
                                // moves into AllTableLevelData under the uppercased table name,
                                // creating that entry if no tld attribute made it already.
                                if (subTableData == "UserOrVendorClient")
                                {
                                    subTableData = "UserClients";

                                    // Ensure that we indicate that this table should also include vendor client data (will be used in the update logic, specifically determining what filter type to use for a given user when getting incremental updates)
                                    if (!currentDB.AllTableLevelData.TryGetValue(currentTable.TableName.ToUpper(), out allTableLevelDataForTable))
                                    {
                                        allTableLevelDataForTable = new TableLevelData();
                                        currentDB.AllTableLevelData[currentTable.TableName.ToUpper()] = allTableLevelDataForTable;
                                    }
                                    allTableLevelDataForTable.IncludeVendorClients = true;
                                }

                                currentTable.SubTableData = subTableData;
                            }

                            currentDB.alTables.Add(currentTable);
                        }
                    } // end foreach on children of the database that are tables

                    // Validation-only mode applies to non-internal users when this instance may
                    // update only from the cache.
                    bool bDoValidation = (m_oCacheRole == CacheRoles.UpdateFromCacheOnly && !IsInternal);
                        
                    bool bAddDatabaseToUpdate = false;
                    // Unless SkipManifestCacheCheck is set, the cache is checked in these cases:
                    // when running from the service, when populating the full cache for a database
                    // marked ForCachePopulation, in validation mode, or when no downloads are in
                    // the cache yet. In every other case the database is added unchecked by the
                    // else branch.
                    if (!SkipManifestCacheCheck && (RunningFromService || (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache && currentDB.ForCachePopulation) || bDoValidation || !DownloadsAvailable))
                    {
                        bool bAllAvailability;

                        // A requested new download, or a missing file for a database not used for
                        // cache population, checks the cache for the whole database. Otherwise the
                        // incremental updates are checked table by table.
                        if (currentDB.DownloadNewDB || (!currentDB.ForCachePopulation && !File.Exists(RootDirectory + currentDB.DBPath)))
                        {
                            // if downloadnewdb is requested or if this db (eg a pkvendor, an mdb version for trustee/pro, etc) is not used for caching and the file doesnt exist,
                            // we need to check the cache for all the tables that make up the contents of the new database we are downloading for the cdc/pkgenerator, etc
                            bAllAvailability = CheckCacheForSqlToAccessData(currentDB, IsInternal, ref cacheValidationErrors);
                        }
                        else
                        {
                            bAllAvailability = true;

                            foreach (DBTable currentTable in currentDB.alTables)
                            {
                                SqlToAccessIncrementalUpdateList updateList = new SqlToAccessIncrementalUpdateList();
                                // The list holds the incremental updates between CurrentVersion
                                // and NewVersion for this table's GUID. A failed listing, or the
                                // first update missing from the cache, marks the database
                                // unavailable and stops checking its remaining tables.
                                if (GetListOfXMLRowUpdates(ref updateList, currentDB.DBName, currentTable.TableName, IsInternal, currentTable.GUID, Convert.ToInt32(currentTable.CurrentVersion), Convert.ToInt32(currentTable.NewVersion)))
                                {
                                    foreach (SqlToAccessIncrementalUpdate update in updateList)
                                    {
                                        List<string> errors = new List<string>();
                                        if (!CheckCacheForSqlToAccessIncrementalUpdate(currentDB, currentTable, IsInternal, update, ref errors))
                                        {
                                            bAllAvailability = false;
                                            break;
                                        }
                                        else if (cacheValidationErrors != null && errors.Count > 0)
                                        {
                                            foreach (string error in errors)
                                            {
                                                ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord cacheRecord = cacheValidationErrors.GetUpdateRecord((int)UpdateTypes.CacheValidation);
                                                cacheValidationErrors.RecordUpdateError(cacheRecord, error);
                                            }
                                        }
                                    }

                                    if (!bAllAvailability)
                                    {
                                        break;
                                    }
                                }
                                else
                                {
                                    bAllAvailability = false;
                                    break;
                                }
                            }
                        }

                        if (bAllAvailability)
                        {
                            // When all data is already in the cache, a service run, or a full
                            // cache population for a cache database, does not put the database on
                            // the update list.
                            if (RunningFromService || (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache && currentDB.ForCachePopulation))
                            {
                                bAddDatabaseToUpdate = false;
                            }
                            else
                            {
                                // Update is available for this database, but our cache is up to date for all filtered data -- so we at least
                                // want to validate the data was right in this particular instance -- basically this check allows us to update the cache NOW if it needs it, but still
                                // check the entire local state (as opposed to just the latest download)
                                bAddDatabaseToUpdate = true;
                            }
                        }
                        else
                        {
                            // cache is not up to date -- when only validating the cache, record the failure instead of adding this database to the list of DBs to update
                            if (bDoValidation)
                            {
                                // ErrorMessages gains a line of the form CacheValidation code, a
                                // colon and the database name. FailedSections gains the
                                // SQLToAccessDatabases flag by OR, so flags set earlier are kept.
                                ErrorMessages = ErrorMessages + ((int)UpdateTypes.CacheValidation).ToString() + ":" + currentDB.DBName + "\n";
                                FailedSections = FailedSections | AutoloaderSectionsThatCanFail.SQLToAccessDatabases;
                                bAddDatabaseToUpdate = false;
                            }
                            else
                            {
                                bAddDatabaseToUpdate = true;
                                // DownloadsAvailable is set through ref. The caller sees it, and
                                // for the remaining databases in this loop the
                                // not-DownloadsAvailable clause of the outer condition becomes
                                // false.
                                DownloadsAvailable = true;
                            }
                        }
                    }
                    else
                    {
                        bAddDatabaseToUpdate = true;
                    }

                    if (bAddDatabaseToUpdate)
                    {
                        SqlToAccessDatabases.Add(currentDB);
                    }
                }
            }
            // The result is true only when at least one database was put on the update list.
            return SqlToAccessDatabases != null && SqlToAccessDatabases.Count > 0;
        }

        /// <summary>
        /// Sends an e-mail with the given failure message once, if the e-mail settings have been defined.
        /// </summary>
        public bool SendFailureEmailIfRequired(string Message)
        {
            // A return of true means there is nothing left to do: the e-mail settings are
            // incomplete or an e-mail was already attempted. False is returned only when building
            // or sending the message threw.
            bool retVal = false;
            if (EmailServer == "" || EmailTo == "" || EmailFrom == "" || bErrorEmailSent)
            {
                return true;
            }

            // The flag is set before the attempt, so a failed send is not retried.
            // SendMailForThrottling uses the same flag, so after either method has tried once,
            // both return true without sending.
            bErrorEmailSent = true;

            try
            {
                MailMessage message = new MailMessage();
                message.From = new MailAddress(EmailFrom);
                // An empty or malformed recipient entry makes MailAddress parsing throw inside the
                // try, and the failure is logged below.
                SetToAddresses(EmailTo, message);
                message.IsBodyHtml = false;
                message.Priority = MailPriority.High;
                // The body names the location of the library's assembly and the machine name ahead
                // of the caller's message.
                message.Body = "Autoloader failed to update the terminal server located at " + typeof(AutoloaderLib).Assembly.Location + " on " + Environment.MachineName + " with the follow message: \n\n" + Message;
                // The timestamp in the subject is formatted with the current thread's culture.
                message.Subject = "Autoloader Failure: " + DateTime.Now.ToString(Thread.CurrentThread.CurrentCulture);
                SmtpClient client = new SmtpClient(EmailServer);
                client.Send(message);
                retVal = true;
            }
            catch (Exception ex)
            {
                // The log entry repeats the message that could not be sent, so the failure text is
                // not lost.
                oLogUtil.PostMessage("Failed attempt to email autoloader error: " + ex.Message + " The message being sent was " + Message, "AutoloaderLib.SendFailureEmail", false);
                retVal = false;
            }

            return retVal;
        }

        public bool SendMailForThrottling(string sTo, string sMessage)
        {
            // The configuration is parsed before the e-mail settings are checked. The recipients
            // come from sTo rather than EmailTo, so EmailTo is not needed here.
            ParseTerminalServicePathsConfig();
            bool retVal = false;
            // These are the same early-exit rules as the failure e-mail minus the EmailTo check. A
            // return of true also covers the case where an e-mail was already attempted by either
            // method.
            if (EmailServer == "" || EmailFrom == "" || bErrorEmailSent)
            {
                return true;
            }

            bErrorEmailSent = true;

            try
            {
                MailMessage message = new MailMessage();
                message.From = new MailAddress(EmailFrom);
                SetToAddresses(sTo, message);
                message.IsBodyHtml = false;
                message.Priority = MailPriority.High;
                message.Body = sMessage;
                message.Subject = " Maximum Throttling Count Exceeded : " + DateTime.Now.ToString(Thread.CurrentThread.CurrentCulture);
                SmtpClient client = new SmtpClient(EmailServer);
                client.Send(message);
                retVal = true;
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed attempt to email autoloader error: " + ex.Message + " The message being sent was " + sMessage, "AutoloaderLib.SendFailureEmail", false);
                retVal = false;
            }

            return retVal;
        }

        private static void SetToAddresses(string to, MailMessage message)
        {
            // Every address that GetAddresses returns is added to the To list.
            // MailAddressCollection.Add throws on a malformed address, which the callers catch.
            List<string> addresses = GetAddresses(to);
            foreach (string address in addresses)
            {
                message.To.Add(address);
            }
        }

        private static List<string> GetAddresses(string list)
        {
            List<string> results = new List<string>();
            // Addresses are separated by semicolons, then trimmed, and blank pieces are dropped.
            // For example, "first ; ;second" gives first and second. A null list throws, which the
            // callers catch inside their try blocks.
            string[] listSplit = list.Split(new[]{';'});
            string addressToProcess = "";
            foreach (string address in listSplit)
            {
                addressToProcess = address.Trim();
                if (addressToProcess.Length > 0)
                {
                    results.Add(addressToProcess);
                }
            }

            return results;
        }

        private bool CheckIfManifestFilesWereZipped(string sRemoteManifest, ref bool bZipped)
        {
            bool bCheckSucceeded = false;
            // Without a manifest, or without a zipped attribute on its root, the method returns
            // false and bZipped is left as it was. Malformed XML makes LoadXml throw out of the
            // method.
            if (sRemoteManifest != null && sRemoteManifest.Length > 0)
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(sRemoteManifest);
                if (doc.DocumentElement != null && doc.DocumentElement.Attributes != null)
                {
                    XmlNode attrNode = doc.DocumentElement.Attributes.GetNamedItem("zipped");
                    if (attrNode != null)
                    {
                        // The check succeeds whenever the attribute exists. TryParse accepts true
                        // or false in any case and sets bZipped to false for any other value.
                        Boolean.TryParse(attrNode.Value, out bZipped);
                        bCheckSucceeded = true;
                    }
                }
            }

            return bCheckSucceeded;
        }

        [SuppressMessage("Microsoft.Security", "CA2100:ReviewSqlQueriesForSecurityVulnerabilities", Justification = "Limited value since does not take user input, but will check current DB schema, which eventually would depend on a remote server, so at least remove the worry for bad practice.")]
        private void AddCenterpointDatabaseVersionEntry(string databaseLocation, VersionsSet version)
        {
            // The provider type and the password are both derived from the database location
            // through DBFactory.
            DataProviderType oType = DBFactory.GetDataProviderType(databaseLocation);
            using (DbConnection oConnection = DBFactory.GetConnection(oType, DBFactory.GetConnectionString(oType, databaseLocation, DBFactory.GetPassword(oType, databaseLocation))))
            {
                oConnection.Open();
                // The new row records one more than the highest known version for the set. For
                // example, HighestCurrentVersion 12 and SetNumber 3 insert CurrentVersion 13 with
                // SetNumber 3, which the version reader then reports as set 3's local version.
                using (DbCommand oCommand = DBFactory.GetCommand(oType, "insert into DatabaseVersion (CurrentVersion, SetNumber) Values (" + Convert.ToInt32(version.HighestCurrentVersion + 1).ToString() + ", " + version.SetNumber.ToString() + ")", oConnection))
                {
                    oCommand.ExecuteNonQuery();
                }

                oConnection.Close();
            }
        }

        /// <summary>
        /// This clears UserLastUpdated on every row of the users table, using a connection the
        /// caller has already opened.
        /// </summary>
        private void UpdateLastUpdateDateForUsers(DbConnection oleConnection)
        {
            // Initialize SqlCommand.
            using (DbCommand oleCommand = DBFactory.GetCommand(m_eDataProviderType, "UPDATE users SET UserLastUpdated = null", oleConnection))
            {
                oleCommand.CommandType = CommandType.Text;

                // Execute command.
                oleCommand.ExecuteNonQuery();
            }
        }

        public void UpdateLastUpdateDateForUsers()
        {
            // Service runs return before any database access.
            if (RunningFromService)
            {
                // the last update won't be exactly right if it is running from the service, so don't try to update it in such a manner
                return;
            }

            try
            {
                // The connection is disposed by the using block. Any exception from opening it or
                // running the update is logged and not rethrown.
                using (DbConnection oleConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    oleConnection.Open();
                    UpdateLastUpdateDateForUsers(oleConnection);
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to update last update date of users: " + ex.Message, "AutoloaderLib.UpdateLastUpdateDateForUsers", false);
            }
        }

        public int GetZipFileVersion(string FileName)
        {
            // The result is 0 when no row matches, -1 on any failure, and otherwise the Version of
            // the first matching row. GetInt32 expects an integer column.
            int iVersion = 0;
            try
            {
                using (DbConnection oleConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    oleConnection.Open();
                    string strSQL = @"select Version from zipversions where filename = @FileName";
                    using (DbCommand oleCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oleConnection))
                    {
                        oleCommand.CommandType = CommandType.Text;
                        DbParameter fileNameParameter = oleCommand.CreateParameter();
                        fileNameParameter.ParameterName = "@FileName";
                        // A null FileName is sent as an empty string, so the query compares
                        // against an empty name.
                        fileNameParameter.Value = FileName ?? string.Empty;
                        oleCommand.Parameters.Add(fileNameParameter);
                        using (DbDataReader oleDataReader = oleCommand.ExecuteReader())
                        {
                            if (oleDataReader.Read())
                            {
                                iVersion = oleDataReader.GetInt32(0);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                iVersion = -1;
                oLogUtil.PostMessage("Failed to read ZipVersions table for " + FileName + ": " + ex.Message, "AutoloaderLib.GetZipFileVersion", true);
            }

            return iVersion;
        }

        public static VersionsSetList GetCenterpointDatabaseSchemaUpdateInformation(out bool SuccessfullyReadDBSchemaUpdaterXML, string CenterpointDBLocation, string DBSchemaUpdaterXMLFilePath, LogUtility oLogUtil)
        {
            // The out flag is set by the XML reader. A null list from the reader ends here with
            // null, before any database is opened.
            VersionsSetList newLocalCenterpointDBSchemaInfo = ReadHighestVersionFromDBSchemaUpdaterXML(out SuccessfullyReadDBSchemaUpdaterXML, DBSchemaUpdaterXMLFilePath);
            if (newLocalCenterpointDBSchemaInfo == null)
                return null;
            // An empty password makes the reader look up the database password through DBFactory.
            VersionsSetList existingLocalCenterpointDBSchemaInfo = GetLocalCenterpointDatabaseSchemaVersions(newLocalCenterpointDBSchemaInfo, CenterpointDBLocation, oLogUtil, string.Empty);

            return existingLocalCenterpointDBSchemaInfo;
        }

        public VersionsSetList GetLocalCenterpointDatabaseSchemaVersions(VersionsSetList latestVersionSets, string databaseLocation, string Password)
        {
            // This instance overload supplies the instance's own logger to the static reader.
            return GetLocalCenterpointDatabaseSchemaVersions(latestVersionSets, databaseLocation, oLogUtil, Password);
        }

        private static VersionsSetList GetLocalCenterpointDatabaseSchemaVersions(VersionsSetList latestVersionSets, string databaseLocation, LogUtility oLogUtil, string Password)
        {
            // The method works on the list returned by Clone and returns that list. The caller
            // gets the highest versions from latestVersionSets, with LocalCurrentVersion filled in
            // from the DatabaseVersion rows.
            VersionsSetList existingVersionSets = (VersionsSetList)latestVersionSets.Clone();
            DbCommand oleCommand = null;

            DbDataReader oleDataReader = null;
            DbConnection oleConnection = null;
            try
            {
                // first check the version of the local database
                DataProviderType oDataProviderType = DBFactory.GetDataProviderType(databaseLocation);
                // A null or empty password is replaced by the one DBFactory gives for this
                // location.
                if (string.IsNullOrEmpty(Password))
                {
                    Password = DBFactory.GetPassword(oDataProviderType, databaseLocation);
                }

                oleConnection = DBFactory.GetConnection(oDataProviderType, DBFactory.GetConnectionString(oDataProviderType, databaseLocation, Password));
                oleConnection.Open();
                string strSQL = "select * from DatabaseVersion";

                // Initialize SqlCommand.
                using (oleCommand = DBFactory.GetCommand(oDataProviderType, strSQL, oleConnection))
                {
                    oleCommand.CommandType = CommandType.Text;

                    // Execute command.
                    oleDataReader = oleCommand.ExecuteReader();

                    while (oleDataReader.Read())
                    {
                        int dbCurrentVersionNumber = Convert.ToInt32(oleDataReader["CurrentVersion"]);
                        int setNumber = 0;
                        try
                        {
                            // SetNumber falls back to 0 when the column is missing or its value
                            // cannot be converted, and the exception is swallowed.
                            setNumber = Convert.ToInt32(oleDataReader["SetNumber"]);
                        }
                        catch
                        {
                        }

                        VersionsSet existingVersionSet = existingVersionSets.GetVersionsSetBySetNumber(setNumber);
                        if (existingVersionSet != null)
                        {
                            // A value of -1 means no row has been seen yet for the set, and
                            // afterwards the largest version wins. For example, rows (5,1), (9,1)
                            // and (3,2) give set 1 the value 9 and set 2 the value 3. Rows whose
                            // set number is not in the list are ignored.
                            if ((existingVersionSet.LocalCurrentVersion == -1 || dbCurrentVersionNumber > (existingVersionSet.LocalCurrentVersion)))
                            {
                                existingVersionSet.LocalCurrentVersion = dbCurrentVersionNumber;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // On failure the error is logged when a logger exists. The list is still returned,
                // with whatever local versions were read before the failure.
                if (oLogUtil != null)
                {
                    oLogUtil.PostMessage("Failed to read DatabaseVersion table from " + (oleConnection != null ? oleConnection.DataSource : databaseLocation) + ": " + ex.Message, "AutoloaderLib.GetLocalCenterpointDatabaseSchemaVersions", true);
                }
            }
            finally
            {
                if (oleConnection != null)
                {
                    // The connection is closed in finally so it is released on both the success
                    // and the failure paths.
                    oleConnection.Close();
                }
            }

            return existingVersionSets;
        }

        private static void CreateNonCenterpointDB(string sDatabaseLocation, VersionsSetList versionSets, AutoloaderLib oAutoloaderLib, Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            string ExceptionMessage = string.Empty;
            Exception excepThrown = new Exception();
            bool ObtainedVersionSets = false;
            // This wrapper discards the error message, the exception and the obtained flag that
            // the public overload reports through ref.
            CreateNonCenterpointDB(sDatabaseLocation, oAutoloaderLib, versionSets, ref obtainCenterpointPasswordRecords, ref ExceptionMessage, ref excepThrown, ref ObtainedVersionSets);
        }

        public static bool CreateNonCenterpointDB(string sDatabaseLocation, AutoloaderLib oAutoloaderLib, VersionsSetList versionSets, ref Shared.AutoloaderServerSideUpdateRecordList autoloaderUpdateRecords, ref string sExceptionMessage, ref Exception oExceptionThrown, ref bool bObtainedVersionSets)
        {
            string directory = Path.GetDirectoryName(sDatabaseLocation);
            string blankFile = null;
            // OleDb databases start from BlankPKVendorClient.mdb in the target directory, and
            // SQLCE databases from CENTERPOINT_DB_SQLCE_BLANK appended to it. Any other provider
            // leaves blankFile null, which File.Exists reports as missing.
            switch (oAutoloaderLib.DataProviderType)
            {
                case DataProviderType.OleDb:
                    blankFile = directory + "\\BlankPKVendorClient.mdb";
                    break;
                case DataProviderType.SQLCE:
                    blankFile = directory + CENTERPOINT_DB_SQLCE_BLANK;
                    break;
            }

            if (!File.Exists(blankFile))
            {
                oAutoloaderLib.PostMessageToLogFile(blankFile + " does not exist. On the server, this file must be added to the AutoloaderFiles table in the CenterPoint/FENMERO database and must be added to the list of exceptions in ManifestGenerator, such that the file downloads when AutoloaderUpdater runs.", "Autoloader.UpdateCenterpointDB", true);
                // A missing template is logged and returns false, and no file is created.
                return false;
            }

            try
            {
                // File.Copy without overwrite throws if the target already exists. The catch below
                // then deletes that existing file.
                File.Copy(blankFile, sDatabaseLocation);
                if (oAutoloaderLib.DataProviderType == DataProviderType.SQLCE)
                {
                    // The order matters. The password is fetched from the server first, the copied
                    // blank database is compacted from the blank password to that password, and
                    // then the .dat file is written holding the same password.
                    string sPkPassword = ObtainCenterpointPasswordFromServer(oAutoloaderLib, autoloaderUpdateRecords, sDatabaseLocation);
                    string compactError;
                    DBFactory.CompactDatabase(DataProviderType.SQLCE, sDatabaseLocation, BLANKCENTERPOINT_DB_PASSWORD, sPkPassword, out compactError);
                    oAutoloaderLib.CreateCenterpointDatFile(directory, Path.GetFileNameWithoutExtension(sDatabaseLocation) + ".dat", sPkPassword);
                    foreach (VersionsSet versionSet in versionSets)
                    {
                        // Sets up to 7 get a DatabaseVersion row in the new database. Sets above 7
                        // are marked -1 so they count as having no local version.
                        if (versionSet.SetNumber <= 7)
                        {
                            oAutoloaderLib.AddCenterpointDatabaseVersionEntry(sDatabaseLocation, versionSet);
                        }
                        else if (versionSet.SetNumber > 7)
                        {
                            versionSet.LocalCurrentVersion = -1;
                        }
                    }
                }

                // The versions are reread from the new file, and bObtainedVersionSets becomes true
                // only when every step above succeeded.
                versionSets = oAutoloaderLib.GetLocalCenterpointDatabaseSchemaVersions(versionSets, sDatabaseLocation, string.Empty);
                bObtainedVersionSets = true;
            }
            catch (Exception ex)
            {
                // On any failure the new database and its .dat file are deleted, so no partly
                // built database is left behind.
                if (File.Exists(sDatabaseLocation))
                {
                    File.Delete(sDatabaseLocation);
                }

                string datFile = Path.Combine(directory ?? string.Empty, Path.GetFileNameWithoutExtension(sDatabaseLocation) + ".dat");
                if (File.Exists(datFile))
                {
                    File.Delete(datFile);
                }

                sExceptionMessage = ex.Message + Environment.NewLine + "The local database has been deleted to avoid invalid data.";
                oExceptionThrown = ex;
            }

            // True is returned whenever the template existed, even after the catch ran. The caller
            // learns of a failure through sExceptionMessage and oExceptionThrown.
            return true;
        }

        private void ProcessPKVendor(PKVendorAutoloaderInformation oNextPKVendorAutoloaderInformation, VersionsSetList NewLocalCenterpointDBSchemaInfo, AutoloaderLib oAutoloaderLib, Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords, bool NeedToUpdateAllActivePKVendorClientDBs)
        {
            bool usesClientDatabase = oNextPKVendorAutoloaderInformation.PKVendorInfoFromWebServices.UsesClientDatabase;
            string pkBackendName = oNextPKVendorAutoloaderInformation.PKVendorInfoFromWebServices.BackendName;
            bool needsUpdate = false;

            string fullPKVendorClientDBLocation = GetPKVendorClientDBLocation(m_eDataProviderType, pkBackendName);
            bool dbExists = File.Exists(fullPKVendorClientDBLocation);
            // The .dat path drops the last four characters of the database path, for example
            // Vendor1.sdf becomes Vendor1.dat. This assumes the path ends in a four-character
            // extension.
            bool datExists = File.Exists(fullPKVendorClientDBLocation.Substring(0, fullPKVendorClientDBLocation.Length - 4) + ".dat");

            if (usesClientDatabase)
            {
                //Create the blank pkdb if the file doesn't exist or if it is corrupt and will need new versions
                bool recreatePKDB = false;
                if (dbExists)
                {
                    DataProviderType type = DBFactory.GetDataProviderType(fullPKVendorClientDBLocation);
                    // Opening a connection is the validity test. Any exception deletes the file so
                    // it can be recreated from the blank template.
                    try
                    {
                        // make sure the database is a valid .mdb file
                        using (DbConnection oleConnection = DBFactory.GetConnection(type, DBFactory.GetConnectionString(type, fullPKVendorClientDBLocation, DBFactory.GetPassword(type, fullPKVendorClientDBLocation))))
                        {
                            oleConnection.Open();
                        }
                    }
                    catch (Exception)
                    {
                        recreatePKDB = true;
                        oAutoloaderLib.PostMessageToLogFile(fullPKVendorClientDBLocation + " is corrupt. It will be deleted and copied from BlankPKVendorClient.mdb.", "Autoloader.UpdateCenterpointDB", false);
                        File.Delete(fullPKVendorClientDBLocation);
                    }
                }
                else
                {
                    recreatePKDB = true;
                    oAutoloaderLib.PostMessageToLogFile(fullPKVendorClientDBLocation + " does not exist. It will be copied from BlankPKVendorClient.mdb.", "Autoloader.UpdateCenterpointDB", false);
                }

                if (recreatePKDB)
                {
                    // A missing or deleted database is rebuilt from the blank template through the
                    // wrapper, which discards error details.
                    CreateNonCenterpointDB(fullPKVendorClientDBLocation, NewLocalCenterpointDBSchemaInfo, oAutoloaderLib, obtainCenterpointPasswordRecords);
                }

                // Get DB information
                VersionsSetList existingSQLCE4CenterpointDBSchemaInfo = GetLocalCenterpointDatabaseSchemaVersions(NewLocalCenterpointDBSchemaInfo, fullPKVendorClientDBLocation, null);
                oNextPKVendorAutoloaderInformation.LocalDBVersionInformation = existingSQLCE4CenterpointDBSchemaInfo;
                foreach (VersionsSet curSet in existingSQLCE4CenterpointDBSchemaInfo)
                {
                    // Every set that is out of date is logged, and any one of them marks the
                    // vendor as needing an update.
                    if (curSet.IsLocalOutOfDate)
                    {
                        oLogUtil.PostMessage(pkBackendName + " PK Vendor client mdb update detected for set " + curSet.SetNumber.ToString() + ". Highest version: " + curSet.HighestCurrentVersion.ToString() + ", local version was " + curSet.LocalCurrentVersion.ToString(), "AutoloaderLib.CreateAutoloaderManifest", false);
                        needsUpdate = true;
                    }
                }

                // The caller's flag forces an update even when every set is current.
                if (NeedToUpdateAllActivePKVendorClientDBs)
                {
                    needsUpdate = true;
                }
            }
            else
            {
                // A vendor without a client database still needs an update when a leftover
                // database or .dat file exists, and is then marked so those files are deleted.
                bool removePendingPKVendorUpdateMarkers = dbExists || datExists;
                oNextPKVendorAutoloaderInformation.DeleteLocalPKVendorClientsDB = removePendingPKVendorUpdateMarkers;
                needsUpdate = removePendingPKVendorUpdateMarkers;
            }

            // The result is stored on the vendor information rather than returned.
            oNextPKVendorAutoloaderInformation.NeedsAnyKindOfUpdate = needsUpdate;
        }
    }
}
