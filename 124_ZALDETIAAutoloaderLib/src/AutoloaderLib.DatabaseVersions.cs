/*
 * Part of AutoloaderLib that handles local database versions and credentials: it decrypts a
 * password fetched from the server, reads the highest schema version of each set from an updater
 * XML file, and queries local databases for their current versions. It applies schema updates set
 * by set through PostProcess and builds connection strings for OleDb and SQLite files under
 * RootDirectory. The version readers share one convention: -1 when the query fails and 0 or a real
 * number when it runs, so callers can tell a broken database from an empty one. Several methods
 * read instance state (RootDirectory, DatabaseLocation, m_eDataProviderType, Connection_String)
 * and log through oLogUtil.
 */
using System;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.Autoloader;
using System.Collections.Generic;
using System.Management;
using System.Xml;
using ZALDETIA.AutoloaderLib.Shared;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Security.Cryptography;
using System.Security.Permissions;
using System.Text;
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using System.Data.SQLite;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// Returns the plain-text Centerpoint password and tracks progress on the
        /// ObtainCenterpointPassword update record. The brand is marked processed before any fetch.
        /// On success the record is marked finished. If both fetch attempts fail, the error is
        /// recorded and an exception is thrown, so callers never get an empty password back.
        /// </summary>
        public static string ObtainCenterpointPasswordFromServer(AutoloaderLib oAutoloaderLib, AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords, string brandName)
        {
            string EncryptedPassword = string.Empty;

            AutoloaderServerSideUpdateRecord updateRecord = obtainCenterpointPasswordRecords.GetUpdateRecord((int)UpdateTypes.ObtainCenterpointPassword);

            // The brand name is reduced to its file name without extension, with "Client" removed;
            // for example "C:\Apps\ShopClient.exe" is recorded as "Shop".
            updateRecord.RecordBrandProcessed(Path.GetFileNameWithoutExtension(brandName).Replace("Client", ""));

            if (oAutoloaderLib.DataAccessModule.GetCenterpointDBPassword(out EncryptedPassword, oAutoloaderLib.SessionID) == AutoloaderReturnCode.Success)
            {
                // The server value is Base64 text. It is decoded to bytes, decrypted with Rijndael
                // under the key built from the UTF-8 bytes of CENTERPOINT_PASSWORD_KEY, and then
                // read back as code page 1252 text.
                Symmetric objectSymmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                objectSymmetric.Key = new Data(CENTERPOINT_PASSWORD_KEY, Encoding.UTF8);
                Data dataEncryptedPassword = new Data(Convert.FromBase64String(EncryptedPassword));
                Data DecryptedPassword = objectSymmetric.Decrypt(dataEncryptedPassword);
                obtainCenterpointPasswordRecords.RecordUpdateFinished(updateRecord);
                return DecryptedPassword.GetText(Data.CODE_PAGE_1252);
            }
            else
            {
                // A second attempt with the same call and the same decryption steps; only when
                // this one also fails is the error recorded.
                if (oAutoloaderLib.DataAccessModule.GetCenterpointDBPassword(out EncryptedPassword, oAutoloaderLib.SessionID) == AutoloaderReturnCode.Success)
                {
                    Symmetric objectSymmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                    objectSymmetric.Key = new Data(CENTERPOINT_PASSWORD_KEY, Encoding.UTF8);
                    Data dataEncryptedPassword = new Data(Convert.FromBase64String(EncryptedPassword));
                    Data DecryptedPassword = objectSymmetric.Decrypt(dataEncryptedPassword);
                    obtainCenterpointPasswordRecords.RecordUpdateFinished(updateRecord);
                    return DecryptedPassword.GetText(Data.CODE_PAGE_1252);
                }

                string ErrorMessage = "Unable to obtain password information from the server";
                obtainCenterpointPasswordRecords.RecordUpdateError(updateRecord, ErrorMessage);
                throw new Exception(ErrorMessage);
            }
        }

        /// <summary>
        /// Loads the schema updater XML and builds one VersionsSet per Database/Versions element
        /// that names a usable last Version. If the file cannot be loaded, the out flag stays false
        /// and null is returned. A loaded file with no usable elements gives an empty list.
        /// </summary>
        private static VersionsSetList ReadHighestVersionFromDBSchemaUpdaterXML(out bool SuccessfullyReadDBSchemaUpdaterXML,
                                                                      string DBSchemaUpdaterXMLFilePath)
        {
            SuccessfullyReadDBSchemaUpdaterXML = false;
            var dbSchemaOuterXml = new XmlDocument();
            try
            {
                dbSchemaOuterXml.Load(DBSchemaUpdaterXMLFilePath);
                // The flag is set only after Load returns, so any load or parse exception leaves
                // it false.
                SuccessfullyReadDBSchemaUpdaterXML = true;
            }
            catch
            {
                // ignored
            }

            if (!SuccessfullyReadDBSchemaUpdaterXML) return null;

            var versionsSetList = new VersionsSetList();

            foreach (var node in dbSchemaOuterXml.DocumentElement.SelectNodes("Database/Versions"))
            {
                if (node is XmlElement versionsNode)
                {
                    var setAttribute = versionsNode.Attributes.GetNamedItem("set");
                    var setNumber = 0;
                    // A Versions element without a "set" attribute is treated as set 0. One whose
                    // "set" value is not an integer is skipped entirely.
                    if (setAttribute == null)
                    {
                        setNumber = 0;
                    }
                    else if (!Int32.TryParse(setAttribute.Value, out setNumber))
                    {
                        continue;
                    }
                    // The highest version is taken from the last Version child in document order,
                    // not from the largest Number. For <Versions set="2"> containing Numbers 5, 6,
                    // 7 this yields SetNumber 2 and HighestCurrentVersion 7. A set whose last
                    // Number does not parse adds nothing.
                    if (versionsNode.SelectSingleNode("(Version)[last()]") is XmlElement lastVersionNode &&
                        Int32.TryParse(lastVersionNode.GetAttribute("Number"), out var highestCurrentVersion))
                    {
                        var vs = new VersionsSet
                        {
                            SetNumber = setNumber,
                            HighestCurrentVersion = highestCurrentVersion,
                            LocalCurrentVersion = -1
                        }; // starting value intended to be lower than actual lowest version
                        versionsSetList.Add(vs);
                    }
                }
            }
            return versionsSetList;
        }

        /// <summary>
        /// Builds the client database path next to DatabaseLocation. For example, with
        /// DatabaseLocation "C:\Data\Main.mdb", backend "Shop" and an extension of ".db3", the
        /// result is "C:\Data\ShopClient.db3". It returns null when DatabaseLocation is unset.
        /// </summary>
        public string GetPKVendorClientDBLocation(DataProviderType type, string backendName)
        {
            if (DatabaseLocation == null) return null;
            var vendorClientMDBName = GetPKVendorClientMDBName(type, backendName);

            return Path.GetDirectoryName(DatabaseLocation) + @"\" + vendorClientMDBName;
        }

        public string GetPKVendorClientMDBName(DataProviderType type, string backendName)
        {
            // The file extension comes from DBFactory for the given provider type, so the same
            // backend name yields different file names for different providers.
            var databaseFileExtension = DBFactory.GetDbFileExtension(type, true);

            return backendName + "Client" + databaseFileExtension;
        }

        public bool ReportingDatabaseIsSQLite(string directory)
        {
            // SQLite reporting is detected only by the presence of Reporting.db3 in the directory;
            // the file is not opened.
            return File.Exists(Path.Combine(directory, "Reporting.db3"));
        }

        /// <summary>
        /// Returns MAX(CurrentVersion) from the DatabaseVersion table. It returns 0 when no row is
        /// read and -1 after any exception; both cases are logged with the database name.
        /// </summary>
        private int GetSQLiteCurrentDBVersion(string databaseName, string connectionString)
        {
            var version = 0;
            try
            {
                using (var cn = new SQLiteConnection(connectionString, true))
                {
                    cn.Open();

                    using (var cmd = new SQLiteCommand("SELECT MAX(CurrentVersion) FROM DatabaseVersion", cn))
                        using (var reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            // MAX over an empty table yields one row holding NULL, and converting
                            // DBNull to Int32 throws, so that case ends in the catch and returns
                            // -1 rather than 0.
                            version = Convert.ToInt32(reader[0]);
                        }
                        else
                        {
                            version = 0;
                            oLogUtil.PostMessage("Failed to get local " + databaseName + " version", "AutoloaderLib.GetSQLiteCurrentDBVersion", true);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                version = -1;
                oLogUtil.PostMessage("Failed to read DatabaseVersion table from " + databaseName + ": " + e.Message, "AutoloaderLib.GetSQLiteCurrentDBVersion", true);
            }

            return version;
        }

        /// <summary>
        /// Compares each schema set's local version with the highest version in DBSchemaUpdater.xml
        /// under RootDirectory and runs PostProcess for each applicable set, using
        /// DBRowsUpdater.xml from the same directory. It returns false if the version information
        /// cannot be read or if any set fails. Otherwise it returns the result of the last run, or
        /// true when no set applies.
        /// </summary>
        private bool UpdateCenterpointDB(string databaseLocation, string RootDirectory, out string ErrorMessage)
        {
            ErrorMessage = string.Empty;
            var centerPointSchemaUpdaterXMLFilePath = RootDirectory + @"\" + "DBSchemaUpdater.xml";
            var updateSuccessful = false;

            var readHighestVersionSuccessful = false;
            var centerpointVersionsSetList = GetCenterpointDatabaseSchemaUpdateInformation(out readHighestVersionSuccessful, databaseLocation, centerPointSchemaUpdaterXMLFilePath, null);
            if (readHighestVersionSuccessful && centerpointVersionsSetList != null)
            {
                var applicableSchemaSets = new VersionsSetList();
                foreach (var oNextSet in centerpointVersionsSetList)
                {
                    oLogUtil.PostMessage("oNextSet:" + oNextSet.SetNumber + " oNextSet.HighestCurrentVersion:" +
                                         oNextSet.HighestCurrentVersion + " oNextSet.LocalCurrentVersion:" +
                                         oNextSet.LocalCurrentVersion, "UpdateCenterpointDB", false);

                    // A set is applied when the XML's highest version is greater than or equal to
                    // the local one, so a set already at the top version is still passed to
                    // PostProcess.
                    if (oNextSet.HighestCurrentVersion >= oNextSet.LocalCurrentVersion)
                        applicableSchemaSets.Add(oNextSet);
                }

                if (applicableSchemaSets.Count > 0)
                {
                    var centerpointRowsXMLPath = RootDirectory + @"\" + "DBRowsUpdater.xml";
                    var oPostProcesser = new PostProcess();
                    foreach (var applicableSet in applicableSchemaSets)
                    {
                        try
                        {
                            int startSchemaVersionNumber;
                            // A LocalCurrentVersion of -1 means no local version was recorded, so
                            // the update starts at version 1. Otherwise it starts from the local
                            // version itself.
                            if (applicableSet.LocalCurrentVersion == -1)
                            {
                                startSchemaVersionNumber = 1;
                            }
                            else
                            {
                                startSchemaVersionNumber = applicableSet.LocalCurrentVersion;
                            }
                            updateSuccessful = oPostProcesser.RunProcess(databaseLocation,
                                                                         centerpointRowsXMLPath,
                                                                         centerPointSchemaUpdaterXMLFilePath,
                                                                         startSchemaVersionNumber,
                                                                         applicableSet.HighestCurrentVersion,
                                                                         applicableSet.SetNumber,
                                                                         null,
                                                                         string.Empty);
                        }
                        catch (Exception e)
                        {
                            updateSuccessful = false;
                            ErrorMessage = e.ToString();
                        }
                        // Sets run in list order, and the first failure or exception stops the
                        // loop. ErrorMessage then holds the exception text, or stays empty when
                        // RunProcess simply returned false.
                        if (!updateSuccessful) break;
                    }
                }
                else
                {
                    updateSuccessful = true;
                }
            }

            return updateSuccessful;
        }

        /// <summary>
        /// Reads MAX(CurrentVersion) from DatabaseVersion in any DBFactory-supported database at
        /// the given full path. The provider type is derived from the path for the password, the
        /// connection string, the connection and the command. It returns 0 when no row is read and
        /// -1 on any exception.
        /// </summary>
        private int GetCurrentDBVersion(string FullPathToDataBase)
        {
            var version = 0;

            var password = DBFactory.GetPassword(DBFactory.GetDataProviderType(FullPathToDataBase), FullPathToDataBase);
            var connectionString = DBFactory.GetConnectionString(DBFactory.GetDataProviderType(FullPathToDataBase), FullPathToDataBase, password);

            try
            {
                using (var dbConnection = DBFactory.GetConnection(DBFactory.GetDataProviderType(FullPathToDataBase), connectionString))
                {
                    dbConnection.Open();
                    var sqlDBVersionString = @"select max(CurrentVersion) from DatabaseVersion";
                    using (var versionCommand = DBFactory.GetCommand(DBFactory.GetDataProviderType(FullPathToDataBase), sqlDBVersionString, dbConnection))
                    {
                        versionCommand.CommandType = CommandType.Text;
                        using (var oReader = versionCommand.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                // GetInt32 throws on a NULL maximum from an empty table, so that
                                // case is caught and yields -1.
                                version = oReader.GetInt32(0);
                            }
                            else
                            {
                                oLogUtil.PostMessage("Failed to get local " + FullPathToDataBase + " version", "AutoloaderLib.GetCurrentCenterpointDBVersion", false);
                                version = 0;
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                version = -1;
                oLogUtil.PostMessage("Failed to read DatabaseVersion table from " + FullPathToDataBase + ": " + e.Message, "AutoloaderLib.GetCurrentDBVersion", false);
            }

            return version;
        }

        private int GetLocalDBTableVersion(string dbName, string dbPath, string tableName)
        {
            // The overload without a key looks up the row with ID = 1.
            return GetLocalDBTableVersion(dbName, dbPath, tableName, Guid.Empty);
        }

        /// <summary>
        /// Reads the "&lt;tableName&gt;_Version" column from DBVersions in the database at
        /// RootDirectory + dbPath, joined by plain concatenation. A non-empty SubTableKey selects
        /// the row by GUID_KEY. The result is -1 when there is no row, the value is NULL, or
        /// anything throws.
        /// </summary>
        private int GetLocalDBTableVersion(string dbName, string dbPath, string tableName, Guid SubTableKey)
        {
            var version = -1;

            try
            {
                var fileName = RootDirectory + dbPath;
                var dataProvider = DBFactory.GetDataProviderType(fileName);
                var password = DBFactory.GetPassword(dataProvider, fileName);
                var connectionString = DBFactory.GetConnectionString(dataProvider, fileName, password);

                using (var dbConnection = DBFactory.GetConnection(dataProvider, connectionString))
                {
                    dbConnection.Open();
                    // For tableName "Items" with no key, the query is "SELECT Items_Version FROM
                    // DBVersions WHERE ID = 1".
                    var versionColumn = tableName + "_Version";

                    
                    var sqlDBVersionString = "SELECT " + versionColumn + " FROM DBVersions";
                    if (SubTableKey != Guid.Empty)
                    {
                        sqlDBVersionString += " WHERE GUID_KEY ='" + SubTableKey.ToString() + "'";
                    }
                    else
                    {
                        //If the table does not have subtable records, find the only row in DBVersions
                        sqlDBVersionString = sqlDBVersionString + " WHERE ID = 1 ";
                    }

                    
                    using (var versionCommand = DBFactory.GetCommand(dataProvider, sqlDBVersionString, dbConnection))
                    {
                        versionCommand.CommandType = CommandType.Text;

                        
                        using (var oReader = versionCommand.ExecuteReader())
                        {
                            if (oReader.Read() && !oReader.IsDBNull(0))
                            {
                                version = oReader.GetInt32(0);
                            }
                        }
                    }
                    
                }
            }
            catch (Exception e)
            {
                version = -1;
                oLogUtil.PostMessage("Failed to read DBVersions table from " + dbName + ": " + e.Message, "AutoloaderLib.GetLocalDBTableVersion", false);
            }

            return version;
        }

        /// <summary>
        /// Builds a connection string for the file at RootDirectory + dbPath, chosen by the
        /// provider type inferred from dbPath. OleDb uses a fixed password. SQLite uses the
        /// password read from the local Centerpoint database through m_eDataProviderType and
        /// Connection_String, looked up by passwordDBPath and the access key. Any other provider
        /// type yields an empty string.
        /// </summary>
        public string BuildSQLToAccessDBConnection(string dbPath, string passwordDBPath, string dbPasswordAccessKey)
        {
            var connectionString = string.Empty;

            var connectionDBType = DBFactory.GetDataProviderType(dbPath);

            switch (connectionDBType)
            {
                case DataProviderType.OleDb:
                    connectionString = DBFactory.GetConnectionString(DataProviderType.OleDb, RootDirectory + dbPath, "pointscentered");
                    break;
                case DataProviderType.SQLite:
                    connectionString = LocalDatabaseHelper.BuildSQLiteConnectionString(RootDirectory + dbPath, LocalDatabaseHelper.GetSQLToAccessPasswordFromDB(m_eDataProviderType, Connection_String, passwordDBPath, dbPasswordAccessKey));
                    break;
            }

            return connectionString;
        }

        /// <summary>
        /// Same provider choice as the other overload, but a SQLite file is opened with the
        /// password passed in rather than one read from the Centerpoint database.
        /// </summary>
        public string BuildSQLToAccessDBConnection(string dbPath, string dbPassword)
        {
            var connectionString = string.Empty;

            var connectionDBType = DBFactory.GetDataProviderType(dbPath);

            switch (connectionDBType)
            {
                case DataProviderType.OleDb:
                    connectionString = DBFactory.GetConnectionString(DataProviderType.OleDb, RootDirectory + dbPath, "pointscentered");
                    break;
                case DataProviderType.SQLite:
                    connectionString = LocalDatabaseHelper.BuildSQLiteConnectionString(RootDirectory + dbPath, dbPassword);
                    break;
            }

            return connectionString;
        }

        /// <summary>
        /// SQL Server databases are always reported as matching. For file databases, db.Password is
        /// compared exactly with the password stored in the local Centerpoint database for
        /// db.DBPath and db.PasswordAccessKey.
        /// </summary>
        public bool SQLToAccessPasswordMatchesLocalCenterpoint(DBStruct db)
        {
            if (DataProviderType.SQLServer == db.DatabaseType)
            {
                return true;
            }
            else
            {
                var passwordFromLocalCenterpoint = LocalDatabaseHelper.GetSQLToAccessPasswordFromDB(m_eDataProviderType, Connection_String, db.DBPath, db.PasswordAccessKey);
                return db.Password.Equals(passwordFromLocalCenterpoint);
            }
        }

        /// <summary>
        /// Stores db.Password in the local Centerpoint database for file databases; SQL Server
        /// entries are left untouched, matching the check above.
        /// </summary>
        public void UpdateLocalCenterpointSQLToAccessPassword(DBStruct db)
        {
            if (DataProviderType.SQLServer == db.DatabaseType)
            {
                return; //Do nothing
            }
            else
            {
                LocalDatabaseHelper.SaveSQLToAccessPasswordToDB(m_eDataProviderType, Connection_String, db.DBPath, db.Password, db.PasswordAccessKey);
            }
        }

        /// <summary>
        /// Loads every row of DBVersions into a DBVersions object. A missing file returns an empty
        /// object. A read error is logged and returns whatever rows were added before the failure,
        /// so callers cannot tell a partial read from a complete one.
        /// </summary>
        private DBVersions GetLocalDBVersionsTable(string dbName, string dbPath, string dbPasswordAccessKey)
        {
            var versions = new DBVersions();
            if (!File.Exists(RootDirectory + dbPath))
            {
                return versions;
            }
            try
            {
                var dataProvider = DBFactory.GetDataProviderType(dbPath);
                // dbPath is passed both as the file to open and as the key for the stored password
                // lookup.
                var connectionString = BuildSQLToAccessDBConnection(dbPath, dbPath, dbPasswordAccessKey);

                using (var dbConnection = DBFactory.GetConnection(dataProvider, connectionString))
                {
                    dbConnection.Open();
                    using (var oCommand = DBFactory.GetCommand(dataProvider, "SELECT * FROM DBVersions", dbConnection))
                    {
                        oCommand.CommandType = CommandType.Text;
                        // The timeout is 900 seconds, set on the command for this full-table read.
                        oCommand.CommandTimeout = 900;

                        using (var reader = oCommand.ExecuteReader())
                        {
                            var columns = GetColumnsFromDataReader(reader);
                            while (reader.Read())
                            {
                                var subTableKey = Guid.Empty;
                                // A NULL GUID_KEY leaves the key as Guid.Empty, which marks the
                                // row as having no sub-table key.
                                if (reader["GUID_KEY"] != DBNull.Value)
                                {
                                    subTableKey = DBFactory.GetGUID(dataProvider, reader["GUID_KEY"]);
                                }
                                var nextRecord = new DBVersionsRecord(subTableKey);
                                var filterTypeWasFound = false;

                                // GUID_KEY and GUID_TYPE are metadata columns. Every other column
                                // becomes a table version named after the column, and a NULL value
                                // is stored as version -1.
                                foreach (var columnName in columns)
                                {
                                    if (columnName == "GUID_TYPE")
                                    {
                                        if (reader[columnName] != DBNull.Value)
                                        {
                                            nextRecord.FilterType = (SQLToAccessFilterType)Convert.ToInt32(reader[columnName]);
                                            filterTypeWasFound = true;
                                        }
                                    }
                                    else if (columnName != "GUID_KEY")
                                    {
                                        var nextVersion = -1;
                                        if (reader[columnName] != DBNull.Value)
                                        {
                                            nextVersion = Convert.ToInt32(reader[columnName]);
                                        }
                                        var nextTableVersion = new DBTableVersion(columnName, nextVersion);
                                        nextRecord.AddTableVersion(nextTableVersion);
                                    }
                                }

                                // Rows in the DBVersions table that do not specify a type are treated as Client-type rows
                                if (!filterTypeWasFound && subTableKey != Guid.Empty)
                                {
                                    nextRecord.FilterType = SQLToAccessFilterType.Client;
                                }

                                versions.AddVersionRecord(nextRecord);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                oLogUtil.PostMessage("Failed to read DBVersions table from " + dbName + ": " + e.Message, "AutoloaderLib.GetLocalDBVersionsTable", false);
            }

            return versions;
        }

        /// <summary>
        /// Column names are returned in ordinal order, so index i in the list matches field i of
        /// the reader.
        /// </summary>
        private List<string> GetColumnsFromDataReader(IDataReader oReader)
        {
            var columns = new List<string>();

            for (var i = 0; i < oReader.FieldCount; i++)
            {
                columns.Add(oReader.GetName(i));
            }

            return columns;
        }

        /// <summary>
        /// Walks the XML tree depth-first in pre-order, handling each node before its children and
        /// the children in document order. A null node does nothing.
        /// </summary>
        private void ProcessConfigFileTree(XmlNode node)
        {
            if (node != null)
            {
                ProcessConfigFileNode(node);
            }
            if (node != null && node.HasChildNodes)
            {
                // The parameter is reused as the loop variable; this changes only the local copy,
                // and each child is passed down recursively.
                for (node = node.FirstChild; node != null; node = node.NextSibling)
                {
                    ProcessConfigFileTree(node);
                }
            }
        }
    }
}
