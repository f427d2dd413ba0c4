/*
 * Keeps local database files in step with the server by reading schema versions, creating
 * databases from blank templates and running schema updates.
 * ReadHighestVersionFromDBSchemaUpdaterXML turns DBSchemaUpdater.xml into a VersionsSetList, one
 * entry per set number, with LocalCurrentVersion set to -1.
 * GetLocalCenterpointDatabaseSchemaVersions then fills LocalCurrentVersion from the local
 * DatabaseVersion table. UpdateCenterpointDB uses that merged list to decide which sets to pass to
 * a PostProcess object loaded from AutoloaderProcess.dll. CreateNonCenterpointDB and
 * CheckAndReCreateVenderDB copy a blank template over a missing or unopenable file; for SQLCE they
 * also set a password fetched from the server and add version rows. The remaining members read
 * version numbers, DBVersions rows and SQL-to-Access connection strings, and most of them log
 * failures instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO;
using System.Reflection;
using System.Xml;
using System.Xml.XPath;
using ZALDETIA.Autoloader;
using ZALDETIA.Autoloader.Shared;
using WeltaRia;
using Xceed.Compression;
using Xceed.Zip;

namespace ZALDETIA.AutoloaderLib
{
    //<summary>
    // Class to perform common autoloader functions on a centerpoint database
    //</summary>
    public partial class AutoloaderLib
    {
        #region SQLCE Replication Support
        /// <summary>
        /// Opens a connection from this instance's provider type and connection string and passes
        /// it, already open, to the overload that takes a connection. Any exception is logged and
        /// swallowed, so callers never see a failure.
        /// </summary>
        public void UpdateLastUpdateDateForUsers()
        {
            // When running from the service the method does nothing, and it does not log either.
            if (RunningFromService == false)
            {
                try
                {
                    // The using block disposes the connection whether the overload returns or
                    // throws; a throw then reaches the catch below after disposal.
                    using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
                    {
                        conn.Open();
                        this.UpdateLastUpdateDateForUsers(conn);
                    }
                }
                catch (Exception ex)
                {
                    this.oLogUtil.PostMessage("Failed to update last update date of users: " + ex.Message, "AutoloaderLib.UpdateLastUpdateDateForUsers");
                }
            }
        }
        #endregion

        #region Zip File Management
        //<summary>
        // Gets a serial number, in double-word format, indicating the version of the zip file downloaded,
        // 0 if the specified Filename does not exist in the ZipVersions table of FENMERO or FENMEROStub,
        // or -1 if an error occurred.
        //</summary>
        //<param name="FileName">String name of the zip file to lookup, such as 'common.zip'</param>
        public int GetZipFileVersion(string FileName)
        {
            // Stays 0 when the query returns no row, which the summary reads as the file not being
            // listed. The catch overwrites it with -1.
            int oFileVersion = 0;
            DbCommand oCommand = null;
            DbDataReader oReader = null;
            DbConnection conn = null;

            try
            {
                conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
                conn.Open();

                // The file name is bound as a parameter value instead of being concatenated into
                // the SQL text.
                string sFilter = "select Version from zipversions where filename = @FileName";
                oCommand = DBFactory.GetCommand(this.m_eDataProviderType, sFilter, conn);
                oCommand.CommandType = CommandType.Text;
                DbParameter oFileNameParam = oCommand.CreateParameter();
                oFileNameParam.ParameterName = "@FileName";
                // A null FileName is bound as an empty string, so the query runs and normally
                // finds no row, giving 0.
                oFileNameParam.Value = FileName ?? string.Empty;
                oCommand.Parameters.Add(oFileNameParam);
                oReader = oCommand.ExecuteReader();

                // Only the first returned row is used. If several rows share a file name,
                // whichever the provider returns first wins. A NULL Version makes GetInt32 throw,
                // and the result becomes -1.
                if (oReader.Read() == true)
                    oFileVersion = oReader.GetInt32(0);

                oReader.Close();
            }
            catch (Exception insideEx)
            {
                // -1 lets callers tell a read failure apart from an unlisted file (0) and a real
                // version (positive).
                oFileVersion = -1;
                this.oLogUtil.PostMessage("Failed to read ZipVersions table for " + FileName + ": " + insideEx.Message, "AutoloaderLib.GetZipFileVersion");
            }
            finally
            {
                conn.Close();
            }

            return oFileVersion;
        }
        #endregion

        #region CenterpointDB DB Schema Updater

        //<summary>
        // Gets a structure containing information regarding the class and highest known version of the
        // CenterpointDB database from DBSchemaUpdater.  Also gets a structure containing information regarding the current
        // database version of the local Centerpoint database identified in the provided xml file info path.
        //</summary>
        public static VersionsSetList GetCenterpointDatabaseSchemaUpdateInformation(out bool SuccessfullyReadDBSchemaUpdaterXML, string CenterpointDBLocation, string DBSchemaUpdaterXMLFilePath, LogUtility oLogUtil)
        {
            // A null list from an unreadable XML file is returned as null without reading the
            // local database.
            VersionsSetList XMLVersions = ReadHighestVersionFromDBSchemaUpdaterXML(out SuccessfullyReadDBSchemaUpdaterXML, DBSchemaUpdaterXMLFilePath);
            if (XMLVersions == null)
                return null;
            // The XML list supplies the set numbers and highest versions, and the local read adds
            // LocalCurrentVersion. Passing a null oLogUtil, as UpdateCenterpointDB does, silences
            // logging of local read failures.
            return GetLocalCenterpointDatabaseSchemaVersions(XMLVersions, CenterpointDBLocation, oLogUtil);
        }

        //<summary>
        // Gets a structure containing information regarding the class and current version set of the
        // CenterpointDB database from a local Centerpoint database.
        //</summary>
        public VersionsSetList GetLocalCenterpointDatabaseSchemaVersions(VersionsSetList latestVersionSets, string databaseLocation)
        {
            // Instance wrapper that supplies this object's own oLogUtil to the static overload.
            return GetLocalCenterpointDatabaseSchemaVersions(latestVersionSets, databaseLocation, oLogUtil);
        }

        /// <summary>
        /// Returns the list produced by Clone, in which each set found in the local DatabaseVersion
        /// table has LocalCurrentVersion raised to the highest CurrentVersion seen for its
        /// SetNumber. Sets with no local rows keep their incoming value, which is -1 when the list
        /// came from the XML reader. On an error the result keeps whatever rows were applied before
        /// the failure.
        /// </summary>
        private static VersionsSetList GetLocalCenterpointDatabaseSchemaVersions(VersionsSetList latestVersionSets, string databaseLocation, LogUtility oLogUtil)
        {
            // The return value is built on the object returned by Clone rather than on the
            // argument itself.
            VersionsSetList updatedVersions = (VersionsSetList)latestVersionSets.Clone();
            DbCommand oCommand = null;
            DbDataReader oReader = null;
            DbConnection conn = null;
            try
            {
                // The provider, password and connection string all come from the file path alone.
                // This lets the static method read any local database file without using an
                // instance's provider setting.
                DataProviderType databaseType = DBFactory.GetDataProviderType(databaseLocation);
                conn = DBFactory.GetConnection(databaseType, DBFactory.GetConnectionString(databaseType, databaseLocation,
                    DBFactory.GetPassword(databaseType, databaseLocation)));
                conn.Open();

                string sFilter = "select * from DatabaseVersion";
                oCommand = DBFactory.GetCommand(databaseType, sFilter, conn);
                oCommand.CommandType = CommandType.Text;
                oReader = oCommand.ExecuteReader();

                // A set can have several rows, so every row is read and the largest version per
                // set is kept.
                while (oReader.Read() == true)
                {
                    // Convert.ToInt32 throws on a NULL CurrentVersion. That stops the loop and
                    // sends control to the catch, keeping the values gathered so far.
                    int currentVersion = Convert.ToInt32(oReader["CurrentVersion"]);
                    // When the SetNumber column is absent or cannot be converted, the empty catch
                    // leaves 0. The row is then counted toward set 0.
                    int setNumber = 0;
                    try
                    {
                        setNumber = Convert.ToInt32(oReader["SetNumber"]);
                    }
                    catch { }

                    // Rows whose set number has no entry in the list from the XML file are
                    // ignored.
                    VersionsSet foundSet = updatedVersions.GetVersionsSetBySetNumber(setNumber);
                    if (foundSet != null)
                    {
                        // The -1 test accepts the first row for a set whatever its value. Example:
                        // rows for set 0 with versions 5, 9 and 7, starting from -1, give 5, then
                        // 9, and 9 is kept because 7 is smaller.
                        if (foundSet.LocalCurrentVersion == -1 || currentVersion > foundSet.LocalCurrentVersion)
                            foundSet.LocalCurrentVersion = currentVersion;
                    }

                }
            }
            catch (Exception ioEx)
            {
                // A null logger is allowed, and read failures then pass silently.
                if (oLogUtil != null)
                {
                    oLogUtil.PostMessage("Failed to read DatabaseVersion table from " + conn.DataSource + ": " + ioEx.Message, "AutoloaderLib.GetLocalCenterpointDatabaseSchemaVersions");
                }
            }
            finally
            {
                // conn is still null when the exception came from building or creating the
                // connection, so it is closed only if it exists.
                if (conn != null)
                {
                    conn.Close();
                }
            }

            return updatedVersions;
        }
        #endregion

        #region Paradigm Office/FENMERO update

        //<summary>
        // Creates the database at the specified location from the blank database, discarding the details of any failure.
        //</summary>
        public static void CreateNonCenterpointDB(string sDatabaseLocation, VersionsSetList versionSets, AutoloaderLib oAutoloaderLib, AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            //Use default values
            string sExceptionMessage = string.Empty;
            // These locals only fill the ref parameters of the full overload and are dropped on
            // return. Callers of this overload learn nothing about success or failure.
            Exception oExceptionThrown = new Exception();
            bool bObtainedVersionsSets = false;

            CreateNonCenterpointDB(sDatabaseLocation, oAutoloaderLib, versionSets, ref obtainCenterpointPasswordRecords, ref sExceptionMessage, ref oExceptionThrown, ref bObtainedVersionsSets);
        }

        /// <summary>
        /// Copies the blank template for the current provider to sDatabaseLocation. For SQLCE it
        /// then sets a server-supplied password, writes the .dat file and inserts version rows, and
        /// finally rereads the local versions. False is returned only when the template is missing.
        /// In every other case the method returns true, and the outcome is read from
        /// bObtainedVersionSets and the two exception outputs.
        /// </summary>
        public static bool CreateNonCenterpointDB(string sDatabaseLocation, AutoloaderLib oAutoloaderLib, VersionsSetList versionSets, ref AutoloaderServerSideUpdateRecordList autoloaderUpdateRecords, ref string sExceptionMessage, ref Exception oExceptionThrown, ref bool bObtainedVersionSets)
        {
            // The blank template is expected in the same directory as the target database.
            string sLocalRootDirectory = Path.GetDirectoryName(sDatabaseLocation);

            //Locate the blank mdb file
            string sBlankDBLocation = null;
            // The template is chosen by this AutoloaderLib's DataProviderType, not by the target
            // file's extension. For any other provider the path stays null. File.Exists(null)
            // returns false, so the method logs and returns false.
            switch (oAutoloaderLib.DataProviderType)
            {
                case DataProviderType.OleDb:
                    sBlankDBLocation = sLocalRootDirectory + @"\BlankPKVendorClient.mdb";
                    break;
                case DataProviderType.SQLCE:
                    sBlankDBLocation = sLocalRootDirectory + AutoloaderLib.CENTERPOINT_DB_SQLCE_BLANK;
                    break;
            }
            if (!File.Exists(sBlankDBLocation))
            {
                oAutoloaderLib.PostMessageToLogFile(sBlankDBLocation + @" does not exist. On the server, "
                    + "this file must be added to the AutoloaderFiles table in the CenterPoint/FENMERO database and "
                    + "must be added to the list of exceptions in ManifestGenerator, such that the file downloads "
                    + "when AutoloaderUpdater runs.", @"Autoloader.UpdateCenterpointDB");
                return false;
            }

            //We have everything we need to complete the update, so attempt the update
            try
            {
                // File.Copy is called without overwrite and throws if the target already exists,
                // so the file must be absent beforehand. CheckAndReCreateVenderDB deletes it
                // before calling.
                File.Copy(sBlankDBLocation, sDatabaseLocation);

                // Only a SQLCE copy gets a new password, a .dat file and version rows; an OleDb
                // copy is used as copied.
                if (oAutoloaderLib.DataProviderType == DataProviderType.SQLCE)
                {
                    //Set the password for the local database
                    string CenterpointPassword = ObtainCenterpointPasswordFromServer(oAutoloaderLib, autoloaderUpdateRecords, sDatabaseLocation);
                    string sCompactedDBLocation;
                    // CompactDatabase receives both the blank template's password and the server
                    // password. The compacted location it reports is not used further here.
                    DBFactory.CompactDatabase(DataProviderType.SQLCE, sDatabaseLocation, BLANKCENTERPOINT_DB_PASSWORD, CenterpointPassword, out sCompactedDBLocation);
                    // The .dat file takes the database's base name in the same directory. For
                    // example, dir\SampleClient.x gets dir\SampleClient.dat.
                    oAutoloaderLib.CreateCenterpointDatFile(sLocalRootDirectory, Path.GetFileNameWithoutExtension(sDatabaseLocation) + ".dat", CenterpointPassword);

                    //Since we just created a fresh SQLCE DB, we know there are no records in the DatabaseVersion table
                    //Go through the versionsSets object and insert appropriate GUIDs for the SetNumbers we know about
                    foreach (VersionsSet set in versionSets)
                    {
                        // Sets numbered 7 or lower get a DatabaseVersion row in the new file, and
                        // higher sets are marked -1 as never applied locally. Example: sets 0, 3
                        // and 9 give rows for 0 and 3, while set 9 gets LocalCurrentVersion -1.
                        if (set.SetNumber <= 7)
                        {
                            oAutoloaderLib.AddCenterpointDatabaseVersionEntry(sDatabaseLocation, set);
                        }
                        else if (set.SetNumber > 7)
                        {
                            set.LocalCurrentVersion = -1;
                        }
                    }
                }

                //Obtain information regarding the newly-created DB
                versionSets = oAutoloaderLib.GetLocalCenterpointDatabaseSchemaVersions(versionSets, sDatabaseLocation);

                // This is reached only after the copy and, for SQLCE, the password, .dat and
                // version steps have all succeeded.
                bObtainedVersionSets = true;
            }
            catch (Exception oUpdateException)
            {
                //Attempt to delete the central database, in order to avoid possible 
                //invalid data being written to the file.  It will be downloaded the next
                //time AutoloaderUpdater runs
                if (System.IO.File.Exists(sDatabaseLocation))
                {
                    // Removing the partly built file means the next call finds it missing and
                    // starts again from the template.
                    System.IO.File.Delete(sDatabaseLocation);
                }
                if (System.IO.File.Exists(Path.GetFileNameWithoutExtension(sDatabaseLocation) + ".dat"))
                {
                    System.IO.File.Delete(Path.GetFileNameWithoutExtension(sDatabaseLocation) + ".dat");
                }

                // The message carries the original error text plus a note that the file was
                // removed. The exception object itself goes out through oExceptionThrown.
                sExceptionMessage = oUpdateException.Message + Environment.NewLine + "The local database has been deleted to avoid invalid data.";
                oExceptionThrown = oUpdateException;
            }

            return true;
        }

        /// <summary>
        /// Recreates a database from the blank template when the file is missing or cannot be
        /// opened. A file whose base name is "centerpoint", in any letter case, is never checked
        /// here, because bFailedToOpenDB stays false. Example: a missing SampleClient file is
        /// logged and created, while centerpoint.x is left alone.
        /// </summary>
        private static void CheckAndReCreateVenderDB(string sDatabaseLocation, VersionsSetList versionSets, AutoloaderLib oAutoloaderLib, ref AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            bool bFailedToOpenDB = false;
            // ToLower makes the comparison case-insensitive, so "CenterPoint" is skipped as well.
            if (Path.GetFileNameWithoutExtension(sDatabaseLocation).ToLower() != "centerpoint")
            {
                if (!File.Exists(sDatabaseLocation))
                {
                    bFailedToOpenDB = true;
                }
                else
                {
                    // The provider and password come from the path, as in the other per-file
                    // readers.
                    DataProviderType type = DBFactory.GetDataProviderType(sDatabaseLocation);
                    DbConnection connection = null;
                    try
                    {
                        string sPassword = DBFactory.GetPassword(type, sDatabaseLocation);
                        connection = DBFactory.GetConnection(type, DBFactory.GetConnectionString(type, sDatabaseLocation, sPassword));
                        // A successful Open is the whole test, and no table is queried. Any
                        // exception, including a password mismatch or a lock, counts as a failure.
                        connection.Open();
                    }
                    catch (Exception)
                    {
                        //Failed to open the desired MDB, most likely due to a lock issue.
                        bFailedToOpenDB = true;
                    }
                    finally
                    {
                        // The connection is closed in finally so that a file opened successfully
                        // is not left held.
                        if (connection != null)
                        {
                            connection.Close();
                        }
                    }
                }
            }

            if (bFailedToOpenDB == true)
            {
                if (File.Exists(sDatabaseLocation))
                {
                    oAutoloaderLib.PostMessageToLogFile(sDatabaseLocation + " is corrupt. It will be deleted and copied from BlankPKVendorClient.mdb.", @"Autoloader.UpdateCenterpointDB");
                    // The existing file must be deleted first, because the copy in
                    // CreateNonCenterpointDB does not overwrite.
                    File.Delete(sDatabaseLocation);
                }
                else
                {
                    // A missing file is only logged, and creation then proceeds the same way as
                    // for a deleted one.
                    oAutoloaderLib.PostMessageToLogFile(sDatabaseLocation + @" does not exist. It will be copied from BlankPKVendorClient.mdb.", @"Autoloader.UpdateCenterpointDB");
                }
                // This uses the overload that discards the outcome, so a failed creation is not
                // visible here.
                CreateNonCenterpointDB(sDatabaseLocation, versionSets, oAutoloaderLib, obtainCenterpointPasswordRecords);
            }
            return;
        }

        //<summary>
        // Gets the password used to access the CenterpointSQL database, queried from the specified database
        //</summary>
        public static string ObtainCenterpointPasswordFromServer(AutoloaderLib oAutoloaderLib, AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords, string brandName)
        {
            // sDBPassword is filled by the data access call below as base64 text.
            string sDBPassword = string.Empty;
            // Looks up the tracking record for the ObtainCenterpointPassword update type. The
            // record is marked finished on success or marked with an error when both attempts
            // fail.
            AutoloaderServerSideUpdateRecord currentRecordRunning = obtainCenterpointPasswordRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.ObtainCenterpointPassword));
            // The brand recorded is the file name without extension, with every "Client" removed.
            // Example: C:\Data\SampleClient.x gives "Sample".
            currentRecordRunning.RecordBrandProcessed(Path.GetFileNameWithoutExtension(brandName).Replace("Client", ""));

            // Asks the server for the password using this session's ID, and the return code
            // decides which branch runs.
            if (oAutoloaderLib.DataAccessModule.GetCenterpointDBPassword(ref sDBPassword, oAutoloaderLib.SessionID) == AutoloaderReturnCode.Success)
            {

                // The server value is base64-decoded, then decrypted with Rijndael under
                // CENTERPOINT_PASSWORD_KEY, and its text is returned. Malformed base64 makes
                // Convert.FromBase64String throw before any error is recorded.
                Data decryptedData = new Symmetric(Symmetric.Provider.Rijndael, true)
                {
                    Key = new Data(AutoloaderLib.CENTERPOINT_PASSWORD_KEY)
                }.Decrypt(new Data(Convert.FromBase64String(sDBPassword)));
                obtainCenterpointPasswordRecords.RecordUpdateFinished(currentRecordRunning);
                return decryptedData.Text;
            }
            else if (oAutoloaderLib.DataAccessModule.GetCenterpointDBPassword(ref sDBPassword, oAutoloaderLib.SessionID) == AutoloaderReturnCode.Success)
            {
                Data decryptedData = new Symmetric(Symmetric.Provider.Rijndael, true)
                {
                    Key = new Data(AutoloaderLib.CENTERPOINT_PASSWORD_KEY)
                }.Decrypt(new Data(Convert.FromBase64String(sDBPassword)));
                obtainCenterpointPasswordRecords.RecordUpdateFinished(currentRecordRunning);
                return decryptedData.Text;
            }
            else
            {
                // The error is recorded on the tracking record before the throw, which the
                // creation code catches and turns into cleanup.
                string sError = "Unable to obtain password information from the server";
                obtainCenterpointPasswordRecords.RecordUpdateError(currentRecordRunning, sError);
                throw new Exception(sError);
            }
        }

        //<summary>
        // Reads the last line from the DBSchemaUpdater.xml file and determines the highest version
        // of the CenterpointDB database available from the Centerpoint Client Center
        //</summary>
        private static VersionsSetList ReadHighestVersionFromDBSchemaUpdaterXML(out bool SuccessfullyReadDBSchemaUpdaterXML, string DBSchemaUpdaterXMLFilePath)
        {
            // This stays false until Load succeeds, so every early exit reports failure.
            SuccessfullyReadDBSchemaUpdaterXML = false;

            XmlDocument oDBSchemaUpdaterXML = new XmlDocument();
            // With no resolver, external DTDs and entities are not fetched while the file loads.
            oDBSchemaUpdaterXML.XmlResolver = null;

            //Open the DBSchemaUpdater.xml file
            try
            {
                // Any load failure, such as a missing file or malformed XML, is swallowed. The
                // caller then gets null and false.
                oDBSchemaUpdaterXML.Load(DBSchemaUpdaterXMLFilePath);
                SuccessfullyReadDBSchemaUpdaterXML = true;
            }
            catch { }

            if (SuccessfullyReadDBSchemaUpdaterXML == false)
            {
                return null;
            }

            VersionsSetList xmlHighestVersions = new VersionsSetList();
            // Selects Versions elements under Database children of the root. Example:
            // <Root><Database><Versions set="2"><Version Number="1"/><Version
            // Number="4"/></Versions></Database></Root> yields one match.
            XmlNodeList versionsList = oDBSchemaUpdaterXML.DocumentElement.SelectNodes(@"Database/Versions");
            foreach (XmlNode item in versionsList)
            {
                XmlElement oCurrentVersionSet = item as XmlElement;
                if (oCurrentVersionSet != null)
                {
                    // A missing set attribute means set 0. A set value that is not an integer
                    // skips that whole Versions element.
                    XmlNode oSetNumberNode = oCurrentVersionSet.Attributes.GetNamedItem(@"set");
                    int iSetNumber = 0;
                    if (oSetNumberNode == null)
                        iSetNumber = 0;
                    else if (!Int32.TryParse(oSetNumberNode.Value, out iSetNumber))
                        continue;
                    // The last Version child in document order is taken as the highest, so
                    // versions must be listed in ascending order. In the example above this gives
                    // set 2 with a highest version of 4.
                    XmlElement lastVersion = oCurrentVersionSet.SelectSingleNode("(Version)[last()]") as XmlElement;
                    if (lastVersion != null)
                    {
                        string sVersion = lastVersion.GetAttribute("Number");
                        int iVersion;
                        // A Number that is not an integer drops the set entirely rather than
                        // defaulting it.
                        if (Int32.TryParse(sVersion, out iVersion))
                        {
                            VersionsSet currentVersionSet = new VersionsSet();
                            currentVersionSet.SetNumber = iSetNumber;
                            currentVersionSet.HighestCurrentVersion = iVersion;
                            // -1 marks that no local version has been read yet.
                            // GetLocalCenterpointDatabaseSchemaVersions replaces it, and
                            // UpdateCenterpointDB treats it as starting from version 1.
                            currentVersionSet.LocalCurrentVersion = -1;
                            xmlHighestVersions.Add(currentVersionSet);
                        }
                    }
                }
            }

            return xmlHighestVersions;
        }
        #endregion

        #region DatabaseLocations and Providers
        //<summary>
        // Gets a string representing the appropriate data path for the specified DataProviderType, data source, and backend database name
        //</summary>
        public string GetPKVendorClientDBLocation(DataProviderType type, string backendName)
        {
            // With no DatabaseLocation there is no directory to build from, so the method returns
            // null.
            if (this.DatabaseLocation == null)
                return null;

            string sClientDBName = this.GetPKVendorClientMDBName(type, backendName);
            // The client file sits in the same directory as DatabaseLocation. Example:
            // DatabaseLocation C:\App\main.x with backend "Sample" gives C:\App\SampleClient plus
            // the provider's extension.
            return Path.GetDirectoryName(this.DatabaseLocation) + @"\" + sClientDBName;
        }

        //<summary>
        // Gets a string representing the appropriate connection string for the specified DataProviderType, data source, and backend database name
        //</summary>
        public string GetPKVendorClientMDBConnectionString(DataProviderType type, string backendName)
        {
            // The null check is repeated so the connection-string path also returns null instead
            // of passing a null path on.
            if (this.DatabaseLocation == null)
                return null;

            string sClientDBPath = this.GetPKVendorClientDBLocation(type, backendName);
            // The password is looked up from the same client path the connection string points to.
            return DBFactory.GetConnectionString(type, sClientDBPath, DBFactory.GetPassword(type, sClientDBPath));
        }

        //<summary>
        // Gets a string representing the appropriate data path for the specified DataProviderType and backend database name
        //</summary>
        public string GetPKVendorClientMDBName(DataProviderType type, string backendName)
        {
            string sExtension = DBFactory.GetDbFileExtension(type, true);
            // Example: backend "Sample" gives "SampleClient" followed by the extension that
            // GetDbFileExtension returns for the type.
            return backendName + @"Client" + sExtension;
        }

        /// <summary>
        /// Only the presence of Reporting.db3 in the directory is checked, and the file is not
        /// opened.
        /// </summary>
        public bool ReportingDatabaseIsSQLite(string directory)
        {
            return File.Exists(Path.Combine(directory, "Reporting.db3"));
        }
        #endregion

        /// <summary>
        /// Returns MAX(CurrentVersion) over every row regardless of set, or -1 on any error. An
        /// aggregate returns one row even for an empty table, holding NULL, and Convert.ToInt32
        /// throws on DBNull. An empty table therefore ends at -1 through the catch.
        /// </summary>
        private int GetSQLiteCurrentDBVersion(string databaseName, string connectionString)
        {
            int oCurrentDBVersion = 0;

            try
            {
                // The nested using blocks dispose the reader, command and connection in reverse
                // order, even when a read throws.
                using (SQLiteConnection sqliteConn = new SQLiteConnection(connectionString))
                {
                    sqliteConn.Open();
                    using (SQLiteCommand myCommand = new SQLiteCommand(@"SELECT MAX(CurrentVersion) FROM DatabaseVersion", sqliteConn))
                    {
                        using (SQLiteDataReader sqliteReader = myCommand.ExecuteReader())
                        {
                            if (sqliteReader.Read())
                            {
                                oCurrentDBVersion = Convert.ToInt32(sqliteReader[0]);
                            }
                            else
                            {
                                oCurrentDBVersion = 0;
                                oLogUtil.PostMessage("Failed to get local " + databaseName + " version", "AutoloaderLib.GetSQLiteCurrentDBVersion");
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                oCurrentDBVersion = -1;
                this.oLogUtil.PostMessage("Failed to read DatabaseVersion table from " + databaseName + ": " + ex.Message, "AutoloaderLib.GetSQLiteCurrentDBVersion");
            }
            return oCurrentDBVersion;
        }

        #region CenterpointDB DB Schema Updater

        /// <summary>
        /// Merges the XML and local versions, then runs the loaded PostProcess once per qualifying
        /// set, in list order, and stops at the first failure. It returns false when the XML cannot
        /// be read, when the process cannot be created, or when any run fails. It returns true when
        /// no set qualifies.
        /// </summary>
        private bool UpdateCenterpointDB(string databaseLocation, string RootDirectory, out string ErrorMessage)
        {
            ErrorMessage = string.Empty;

            // The path is built by plain concatenation with a backslash, so RootDirectory should
            // not end with one.
            string DBSchemaUpdaterXMLFilePath = RootDirectory + @"\DBSchemaUpdater.xml";
            bool success = false;
            bool SuccessfullyReadDBSchemaUpdaterXML = false;

            // The logger argument is null, so failures reading the local DatabaseVersion table are
            // not logged on this path.
            ZALDETIA.AutoloaderLib.VersionsSetList AvailableVersions = GetCenterpointDatabaseSchemaUpdateInformation(out SuccessfullyReadDBSchemaUpdaterXML, databaseLocation, RootDirectory + @"\DBSchemaUpdater.xml", null);

            if (SuccessfullyReadDBSchemaUpdaterXML && AvailableVersions != null)
            {
                VersionsSetList updatableVersions = new VersionsSetList();
                foreach (VersionsSet set in AvailableVersions)
                {
                    // The >= test still sends a set that is already at its highest version, and a
                    // set at -1 always qualifies. Example: highest 12 with local 12 is included,
                    // while local 13 is skipped.
                    if (set.HighestCurrentVersion >= set.LocalCurrentVersion)
                        updatableVersions.Add(set);
                }

                if (updatableVersions.Count > 0)
                {
                    string sAutoloaderProcessDLLDirectory = RootDirectory + @"\AutoloaderProcess.dll";
                    string sDBUpdaterXMLFilePath = RootDirectory + @"\DBRowsUpdater.xml";
                    IAutoloaderProcess Autoloader = null;
                    try
                    {
                        // The assembly is loaded from the root directory at run time.
                        // CreateInstance returns null when the type is not found, so Autoloader
                        // stays null, success stays false and ErrorMessage stays empty.
                        Assembly objZALDETIA_Autoloader = Assembly.LoadFrom(sAutoloaderProcessDLLDirectory);
                        Autoloader = (IAutoloaderProcess)objZALDETIA_Autoloader.CreateInstance("ZALDETIA.Autoloader.PostProcess");
                    }
                    catch (Exception ex)
                    {
                        success = false;
                        Autoloader = null;
                        ErrorMessage = ex.ToString();
                    }
                    if (Autoloader != null)
                    {
                        foreach (VersionsSet itemSet in updatableVersions)
                        {
                            try
                            {
                                int iLocalCurrentVersion;
                                // A set never seen locally starts from version 1.
                                if (itemSet.LocalCurrentVersion == -1)
                                    iLocalCurrentVersion = 1;
                                else
                                    iLocalCurrentVersion = itemSet.LocalCurrentVersion;
                                // Each run gets the database, both XML files, the start and end
                                // versions and the set number.
                                success = Autoloader.RunProcess(databaseLocation, sDBUpdaterXMLFilePath, DBSchemaUpdaterXMLFilePath, iLocalCurrentVersion, itemSet.HighestCurrentVersion, itemSet.SetNumber, null);
                            }
                            catch (Exception ex)
                            {
                                success = false;
                                ErrorMessage = ex.ToString();
                            }
                            // The loop breaks at the first failed set, and later sets are not
                            // attempted. ErrorMessage is set only when an exception was thrown.
                            if (!success)
                                break;
                        }
                    }
                }
                else
                {
                    // With nothing to run the update counts as successful.
                    success = true;
                }
            }
            return success;
        }
        #endregion

        //<summary>
        // Gets an integer value containing the current CenterpointDB version of the given database
        //</summary>
        //<param name="FullPathToDataBase">String containing the full path to the database, including path and file name</param>
        private int GetCurrentDBVersion(string FullPathToDataBase)
        {
            int oCurrentDBVersion = 0;
            // The provider type is recomputed from the path for each call that needs it.
            string sCurConnectionString = DBFactory.GetConnectionString(DBFactory.GetDataProviderType(FullPathToDataBase),
                FullPathToDataBase, DBFactory.GetPassword(DBFactory.GetDataProviderType(FullPathToDataBase), FullPathToDataBase));

            DbCommand oCommand = null;
            DbDataReader oReader = null;
            DbConnection conn = null;
            try
            {
                conn = DBFactory.GetConnection(DBFactory.GetDataProviderType(FullPathToDataBase), sCurConnectionString);
                conn.Open();

                // The maximum is taken across all rows, so versions of every set are mixed into
                // one number.
                string sFilter = "select max(CurrentVersion) from DatabaseVersion";
                oCommand = DBFactory.GetCommand(DBFactory.GetDataProviderType(FullPathToDataBase),
                    sFilter, conn);
                oCommand.CommandType = CommandType.Text;
                oReader = oCommand.ExecuteReader();

                // MAX over an empty table returns a single NULL row, and GetInt32 throws on it.
                // That case ends at -1 rather than in the else branch.
                if (oReader.Read() == true)
                    oCurrentDBVersion = oReader.GetInt32(0);
                else
                {
                    oLogUtil.PostMessage("Failed to get local " + FullPathToDataBase + " version", "AutoloaderLib.GetCurrentCenterpointDBVersion");
                    oCurrentDBVersion = 0;
                }
            }
            catch (Exception ex)
            {
                oCurrentDBVersion = -1;
                this.oLogUtil.PostMessage("Failed to read DatabaseVersion table from " + FullPathToDataBase + ": " + ex.Message, "AutoloaderLib.GetCurrentDBVersion");
            }
            finally
            {
                conn.Close();
            }
            return oCurrentDBVersion;
        }

        private int GetLocalDBTableVersion(string dbName, string dbPath, string tableName)
        {
            // Guid.Empty selects the master row with ID 1 in the overload below.
            return GetLocalDBTableVersion(dbName, dbPath, tableName, Guid.Empty);
        }

        //<summary>
        // Gets an integer value containing the current version of a table in the specified DB.
        //
        // Each table has a corresponding column in the DBVersions table of the database, where the
        // field will equal its current version. For example, if the table to query is parameter,
        // the DBVersions.Parameter_Version column will be queried for there value.
        //</summary>
        private int GetLocalDBTableVersion(string dbName, string dbPath, string tableName, Guid SubTableKey)
        {
            // -1 is returned for no row, a NULL value or any error.
            int oTableVersion = -1;

            DbConnection conn = null;
            try
            {
                //Determine the provider based on the dbPath passed in
                string fullPath = RootDirectory + dbPath;
                DataProviderType type = DBFactory.GetDataProviderType(fullPath);

                //Get a connection string
                string connectionString = DBFactory.GetConnectionString(type, fullPath, DBFactory.GetPassword(type, fullPath));
                conn = DBFactory.GetConnection(type, connectionString);
                conn.Open();

                // Example: tableName "Parameter" gives SELECT Parameter_Version FROM DBVersions
                // WHERE ID = 1.
                string sColumn = tableName + "_Version";
                string sFilter = @"SELECT " + sColumn + @" FROM DBVersions";
                if (SubTableKey != System.Guid.Empty)
                {
                    //If the desired table uses a Guid_Key column, filter for that
                    sFilter += " WHERE GUID_KEY ='" + SubTableKey + "'";
                }
                else
                {
                    //When not using a guid_key column, filter for the 'master' row in the DBVersions table
                    sFilter += " WHERE ID = 1 ";
                }

                DbCommand oCommand = DBFactory.GetCommand(type, sFilter, conn);
                oCommand.CommandType = CommandType.Text;
                DbDataReader oReader = oCommand.ExecuteReader();

                // Only the first row is used, and a NULL column leaves the -1 default.
                if (oReader.Read() == true && oReader.IsDBNull(0) == false)
                {
                    oTableVersion = oReader.GetInt32(0);
                }
            }
            catch (Exception ex)
            {
                oTableVersion = -1;
                this.oLogUtil.PostMessage("Failed to read DBVersions table from " + dbName + ": " + ex.Message, "AutoloaderLib.GetLocalDBTableVersion");
            }
            finally
            {
                if (conn != null)
                    conn.Close();
            }
            return oTableVersion;
        }

        #region Autoloader related SQLTOAccess

        //<summary>
        // Builds the connection string used by the SQL to Access utility for the given database
        //</summary>
        //<param name="dbPath">String containing the physical path of the database to open. This path is relative to the root Centerpoint directory</param>
        //<param name="passwordDBPath">Used to pass the same directory as the password access key for SQLTOAccess restricted
        //      access when using the Autoloader. This allows it to access the same key as SqlToAccess.exe uses when launching</param>
        public string BuildSQLToAccessDBConnection(string dbPath, string passwordDBPath, string dbPasswordAccessKey)
        {
            // Providers other than OleDb and SQLite leave the empty string as the result.
            string sBuiltConnectionString = string.Empty;
            // The provider is chosen from the relative dbPath, while the connection string uses
            // RootDirectory + dbPath.
            switch (DBFactory.GetDataProviderType(dbPath))
            {
                case DataProviderType.OleDb:
                    //ConnectionString for OleDB is always the same
                    sBuiltConnectionString = DBFactory.GetConnectionString(DataProviderType.OleDb, this.RootDirectory + dbPath, @"OLEDB_PASSWORD_PLACEHOLDER");
                    break;
                case DataProviderType.SQLite:
                    // The SQLite password is read from this instance's own database, using
                    // Connection_String, under passwordDBPath and dbPasswordAccessKey.
                    sBuiltConnectionString = LocalDatabaseHelper.BuildSQLiteConnectionString(this.RootDirectory + dbPath,
                        LocalDatabaseHelper.GetSQLToAccessPasswordFromDB(this.m_eDataProviderType,
                            this.Connection_String, passwordDBPath, dbPasswordAccessKey));
                    break;
            }
            return sBuiltConnectionString;
        }

        /// <summary>
        /// Same as the overload above, except that the caller supplies the SQLite password directly
        /// instead of having it looked up.
        /// </summary>
        public string BuildSQLToAccessDBConnection(string dbPath, string dbPassword)
        {
            string sBuiltConnectionString = string.Empty;
            switch (DBFactory.GetDataProviderType(dbPath))
            {
                case DataProviderType.OleDb:
                    //ConnectionString for OleDB is always the same
                    sBuiltConnectionString = DBFactory.GetConnectionString(DataProviderType.OleDb, this.RootDirectory + dbPath, @"OLEDB_PASSWORD_PLACEHOLDER");
                    break;
                case DataProviderType.SQLite:
                    sBuiltConnectionString = LocalDatabaseHelper.BuildSQLiteConnectionString(this.RootDirectory + dbPath, dbPassword);
                    break;
            }
            return sBuiltConnectionString;
        }

        public bool SQLToAccessPasswordMatchesLocalCenterpoint(DBStruct db)
        {
            // Lookup databases always report a match, so they never trigger an update of the
            // stored password.
            if (db.DatabaseType == DatabaseType.Lookup)
            {
                //Only the Centerpoint DB should have the password stored in it.  Others similar to VendorLookup can use the parameter in the config xml file.
                return true;
            }
            string localCenterpointPassword = LocalDatabaseHelper.GetSQLToAccessPasswordFromDB(m_eDataProviderType, Connection_String, db.DBPath, db.PasswordAccessKey);
            // string.Equals compares ordinally, so the passwords must match exactly, including
            // letter case.
            return db.Password.Equals(localCenterpointPassword);
        }

        //<summary>
        // Changes the password stored in Centerpoint associated with the SQL to Access utility for the given database
        //</summary>
        public void UpdateLocalCenterpointSQLToAccessPassword(DBStruct db)
        {
            if (db.DatabaseType == DatabaseType.Lookup)
            {
                //Only the Centerpoint DB should have the password stored in it.  Others similar to VendorLookup can use the parameter in the config xml file.
                return;
            }
            // Stores db.Password under db.DBPath and db.PasswordAccessKey in this instance's
            // database, the same key the check above reads.
            LocalDatabaseHelper.SaveSQLToAccessPasswordToDB(m_eDataProviderType, this.Connection_String, db.DBPath, db.Password, db.PasswordAccessKey);
        }
        #endregion


        //<summary>
        // Reads all values in the DBVersions table and places the values into a DBVersions object
        //</summary>
        private DBVersions GetLocalDBVersionsTable(string dbName, string dbPath, string dbPasswordAccessKey)
        {
            // An empty DBVersions is returned when the file is missing or any error occurs. After
            // an error it keeps the records added so far.
            DBVersions oLocalDBVersions = new DBVersions();

            string fullDBPath = this.RootDirectory + dbPath;
            if (File.Exists(fullDBPath) == false)
                return oLocalDBVersions;

            try
            {
                //Determine the provider based on the dbPath passed in
                DataProviderType type = DBFactory.GetDataProviderType(dbPath);
                // dbPath serves both as the file to open and as the key for the stored SQLite
                // password.
                string connectionStr = this.BuildSQLToAccessDBConnection(dbPath, dbPath, dbPasswordAccessKey);

                //Get a connection string
                using (IDbConnection conn = DBFactory.GetConnection(type, connectionStr))
                {
                    conn.Open();

                    string sFilter = @"SELECT * FROM DBVersions";

                    using (IDbCommand oCommand = DBFactory.GetCommand(type, sFilter, conn))
                    {
                        oCommand.CommandType = CommandType.Text;
                        // The command timeout is 900 seconds.
                        oCommand.CommandTimeout = 900;
                        using (IDataReader oReader = oCommand.ExecuteReader())
                        {
                            // The column names are read once from the reader's schema and then
                            // walked for each row.
                            List<string> columns = GetColumnsFromDataReader(oReader);
                            while (oReader.Read())
                            {
                                Guid guid = Guid.Empty;
                                // Rows with a NULL GUID_KEY keep Guid.Empty, which marks the
                                // master row.
                                if (oReader["GUID_KEY"] != DBNull.Value)
                                    guid = DBFactory.GetGUID(type, oReader["GUID_KEY"]);

                                DBVersionsRecord record = new DBVersionsRecord(guid);
                                bool successfulFilterType = false;
                                foreach (string col in columns)
                                {
                                    // GUID_TYPE becomes FilterType, and every other column except
                                    // GUID_KEY becomes a table-version entry named after the
                                    // column, with NULL read as -1. Example: Parameter_Version = 3
                                    // adds the entry ("Parameter_Version", 3), keeping the suffix.
                                    if (col == "GUID_TYPE")
                                    {
                                        if (oReader[col] != DBNull.Value)
                                        {
                                            record.FilterType = (SQLToAccessFilterType)Convert.ToInt32(oReader[col]);
                                            successfulFilterType = true;
                                        }
                                    }
                                    else if (col != "GUID_KEY")
                                    {
                                        int version = -1;
                                        if (oReader[col] != DBNull.Value)
                                            version = Convert.ToInt32(oReader[col]);
                                        DBTableVersion oCurrentTableVersion = new DBTableVersion(col, version);
                                        record.AddTableVersion(oCurrentTableVersion);
                                    }
                                }
                                // A row with a GUID but no usable GUID_TYPE defaults to Client.
                                // The master row keeps whatever default DBVersionsRecord sets.
                                if (successfulFilterType == false && guid != System.Guid.Empty)
                                    record.FilterType = SQLToAccessFilterType.Client;

                                oLocalDBVersions.AddVersionRecord(record);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                this.oLogUtil.PostMessage("Failed to read DBVersions table from " + dbName + ": " + ex.Message, "AutoloaderLib.GetLocalDBVersionsTable");
            }
            return oLocalDBVersions;
        }

        /// <summary>
        /// The list follows the reader's field order, so index i in the list matches field i.
        /// </summary>
        private List<string> GetColumnsFromDataReader(IDataReader oReader)
        {
            List<string> columns = new List<string>();
            for (int i = 0; i < oReader.FieldCount; i++)
            {
                columns.Add(oReader.GetName(i));
            }
            return columns;
        }

        /// <summary>
        /// Walks the tree in pre-order: the node is passed to ProcessNode first, then each child
        /// subtree in document order. A null node does nothing.
        /// </summary>
        private void ProcessTree(XmlNode node)
        {
            // Do something with the node.
            if (node != null)
                ProcessNode(node);

            // Do the children.
            if (node != null && node.HasChildNodes)
            {
                // node is reused to step through the siblings. Recursion goes one level per tree
                // depth, so very deep documents use a matching amount of stack.
                node = node.FirstChild;
                while (node != null)
                {
                    ProcessTree(node);
                    node = node.NextSibling;
                }
            }
        }
    }
}
