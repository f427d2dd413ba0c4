using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using System.IO;
using System.Threading;
using System.Xml;
using System.Reflection;
using System.Web;
using System.Web.Caching;
using System.Web.Hosting;
using ADODB;
using ADOX;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Resources;
using System.Management;
using System.Diagnostics;
using System.Windows.Forms;
using Ionic.Zlib;

namespace ZALDETIA.Autoloader
{
	public partial class Autoloader
	{
        /// <summary>
        /// Two passes over the children: the first counts entries with status "open" so the array
        /// can be sized exactly, and the second fills it. Only open entries reach the array, so its
        /// length always matches the first count.
        /// </summary>
        private void ProcessSqlToAccessNode(XmlNode node)
        {
            int i = 0;
            int validCnt = 0;
            foreach (XmlNode child in node.ChildNodes)
            {
                foreach (XmlAttribute a in child.Attributes)
                {
                    // Only the first "status" attribute decides. Any child with a different
                    // status, or none, is not counted.
                    if (a.Name == "status")
                    {
                        if (a.Value == "open")
                        {
                            validCnt++;
                        }
                        break;
                    }
                }
            }

            // With no open entries the method returns before assigning, so SqlToAccessDatabases
            // keeps whatever it held before this call.
            if (validCnt == 0) return;

            // Closed entries skip the final assignment, which keeps i within the validCnt slots.
            SqlToAccessDatabases = new DBStruct[validCnt];
            foreach (XmlNode child in node.ChildNodes)
            {
                #region Parse Attributes

                //If status not = open, then no update will take place
                bool bUpdate = false;

                // Each entry gets its own table list and table-level dictionary, so attributes
                // from one database never leak into another.
                DBStruct db = new DBStruct();
                db.alTables = new ArrayList();
                db.AllTableLevelData = new Dictionary<string, TableLevelData>();

                foreach (XmlAttribute attribute in child.Attributes)
                {
                    string sAttributeName = attribute.Name;
                    if (sAttributeName == "status")
                    {
                        if (attribute.Value == "open")
                            bUpdate = true;
                    }
                    else if (sAttributeName == "name")
                    {
                        db.DBName = attribute.Value.ToString();
                    }
                    else if (sAttributeName == "path")
                    {
                        db.DBPath = attribute.Value.ToString();
                    }
                    else if (sAttributeName == "download")
                    {
                        // bool.Parse accepts only "True"/"False" in any casing; any other text
                        // throws and stops the parse of the whole node.
                        db.DownloadNewDB = bool.Parse(attribute.Value);
                    }
                    else if (sAttributeName == "version")
                    {
                        db.DBVersion = attribute.Value;
                    }
                    else if (sAttributeName == "forcachepopulation")
                    {
                        db.ForCachePopulation = bool.Parse(attribute.Value);
                    }
                    else if (sAttributeName == "databaseinfo1")
                    {
                        try
                        {
                            // If base64 decoding or decryption throws, the raw attribute text is
                            // used as the password instead.
                            db.Password = LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(attribute.Value));
                        }
                        catch (Exception)
                        {
                            db.Password = attribute.Value.ToString();
                        }
                    }
                    else if (sAttributeName == "databaseinfo2")
                    {
                        try
                        {
                            // Same fallback as the password: on any failure the attribute text is
                            // stored as given.
                            db.PasswordAccessKey = LocalDatabaseHelper.DecryptSQLToAccessPassword(Convert.FromBase64String(attribute.Value));
                        }
                        catch (Exception)
                        {
                            db.PasswordAccessKey = attribute.Value.ToString();
                        }
                    }
                    else if (sAttributeName.StartsWith("tld"))
                    {
                        //This is "table level data"
                        string[] s = attribute.Value.Split(new string[] { "-.-" }, StringSplitOptions.None);
                        // The value is "<table>-.-<flag>", e.g. "Clients-.-vendors" gives key
                        // "CLIENTS" with IncludeVendorClients set. A value without "-.-" has no
                        // s[1] and throws. Keys are upper-cased so several "tld..." attributes for
                        // the same table merge into one entry.
                        string sTableNameUpper = s[0].ToUpper();
                        TableLevelData tld;
                        if (!db.AllTableLevelData.TryGetValue(sTableNameUpper, out tld))
                        {
                            // Not in the dictionary yet.
                            tld = new TableLevelData();
                            db.AllTableLevelData[sTableNameUpper] = tld;
                        }

                        // Unknown flags still create the dictionary entry but set nothing on it.
                        switch (s[1])
                        {
                            case "vendors":
                                tld.IncludeVendorClients = true;
                                break;
                            case "parents":
                                tld.IncludeParentClients = true;
                                break;
                            default:
                                break;
                        }
                    }
                }

                #endregion

                // Closed databases are logged too, so the log shows every entry and whether it
                // will update.
                oAutoloaderLib.PostMessageToLogFile("Database: " + db.DBName + " Update: " + bUpdate.ToString(), "Autoloader.ProcessSqlToAccessNode", false);

                //If bUpdate = false, then no update will take place
                if (!bUpdate) continue;

                #region Parse Child Nodes

                // Table child nodes are read only for open databases.
                foreach (XmlNode tableNode in child.ChildNodes)
                {
                    DBTable dbTable = new DBTable();
                    string sSubTableData = string.Empty;
                    foreach (XmlAttribute attribute in tableNode.Attributes)
                    {
                        string sAttributeName = attribute.Name;
                        if (sAttributeName == "name")
                        {
                            dbTable.TableName = attribute.Value.ToString();
                        }
                        else if (sAttributeName == "currentversion")
                        {
                            dbTable.CurrentVersion = attribute.Value;
                        }
                        else if (sAttributeName == "newversion")
                        {
                            // newversion must be an integer, and GUID a valid Guid string, or
                            // parsing throws.
                            dbTable.NewVersion = int.Parse(attribute.Value);
                        }
                        else if (sAttributeName == "GUID")
                        {
                            dbTable.GUID = new Guid(attribute.Value.ToString());
                        }
                        else if (sAttributeName == "subtabledata")
                        {
                            sSubTableData = attribute.Value;
                        }
                    }

                    if (!string.IsNullOrEmpty(sSubTableData))
                    {
                        // "UserOrVendorClient" is stored as "UserClients" plus the vendor flag on
                        // the table's entry, the same result a "tld" attribute with "vendors"
                        // would give.
                        if (sSubTableData == "UserOrVendorClient")
                        {
                            sSubTableData = "UserClients";

                            TableLevelData tld;
                            // Lookup uses the upper-cased table name so it meets entries created
                            // from "tld" attributes. TableName must already be set by a "name"
                            // attribute here.
                            if (!db.AllTableLevelData.TryGetValue(dbTable.TableName.ToUpper(), out tld))
                            {
                                // Not in the dictionary yet.
                                tld = new TableLevelData();
                                db.AllTableLevelData[dbTable.TableName.ToUpper()] = tld;
                            }

                            tld.IncludeVendorClients = true;
                        }
                    }
                    dbTable.SubTableData = sSubTableData;

                    db.alTables.Add(dbTable);
                }

                // i advances only for open databases, filling the array built in the first pass.
                SqlToAccessDatabases[i++] = db;
                #endregion
            }
        }

        /// <summary>
        /// Copies dir into rootPath recursively, overwriting existing files. A failure is logged
        /// and the walk continues with the rest. Returns false if any file or folder failed.
        /// </summary>
        private bool RecurseThroughAllDirectories(DirectoryInfo dir, string rootPath)
        {
            bool bSucceeded = true;
            string sNewFilePath = "";

            foreach (FileInfo f in dir.GetFiles())
            {
                //All SQLToAccess databases must not undergo a file copy in this manner.
                if (f.Extension.ToUpper() == ".MDB") { continue; }

                try
                {
                    sNewFilePath = rootPath + @"\" + f.Name;

                    FileInfo fileDest = new FileInfo(sNewFilePath);
                    if (fileDest.Exists)
                    {
                        // Clearing attributes removes read-only, which would otherwise make the
                        // overwrite throw.
                        fileDest.Attributes = FileAttributes.Normal;
                    }

                    f.CopyTo(sNewFilePath, true);
                }
                catch (Exception x)
                {
                    oAutoloaderLib.PostMessageToLogFile("Exception Occurred: " + x.Message, "Autoloader.RecurseThroughAllDirectories.Files", true);
                    bSucceeded = false;
                }
            }

            foreach (DirectoryInfo d in dir.GetDirectories())
            {
                try
                {
                    //SQLite.Net will randomly rework tables as they are used, because of this, since the 
                    //server checksums may be different than the local checksums, and therefore there's 
                    //no reason to re-download all of the databases at every startup.
                    if (d.Name.ToUpper().EndsWith(@".MDB"))
                    {
                        continue;
                    }

                    string sNewPath = rootPath + @"\" + d.Name;
                    DirectoryInfo dirDest = new DirectoryInfo(sNewPath);
                    if (!dirDest.Exists)
                    {
                        dirDest.Create();
                    }
                    
                    // The recursive call comes first in the && so it always runs, even after an
                    // earlier failure.
                    bSucceeded = RecurseThroughAllDirectories(d, sNewPath) && bSucceeded;
                }
                catch (Exception x)
                {
                    oAutoloaderLib.PostMessageToLogFile("Exception Occurred: " + x.Message, "Autoloader.RecurseThroughAllDirectories.Directories", true);
                    bSucceeded = false;
                }
            }
            return bSucceeded;
        }

        /// <summary>
        /// Fills TotalSize for each database: the server's size for downloadable ones, and a
        /// placeholder of 1 for the rest, which still counts as having an update.
        /// </summary>
        private bool AnySQLToAccessDatabasesHaveDownloadableUpdates(bool IsInternalUser)
        {
            if (SqlToAccessDatabases == null || SqlToAccessDatabases.Length == 0)
            {
                return false;
            }

            bool bReturn = true;
            int intFileSize = 0;
            int i = 0;

            foreach (DBStruct db in SqlToAccessDatabases)
            {
                intFileSize = 0;

                //Need to create a dummy "Update file"
                //If download new database - option not selected, then don't download anything, but there is an update so just enter 1
                if (db.DownloadNewDB)
                {
                    //Retrieves the total file chunk count and the total size in bytes of an unzipped SQL to access incremental update
                    bool bRequiresLicenseCheck;
                    // The entry is written through its index so the size is stored in the array
                    // itself, not only in the loop variable.
                    AutoloaderReturnCode returnValue = oAutoloaderLib.GetTotalFileChunkForSQLToAccess(ref intFileSize, db.DBName, "", IsInternalUser, Guid.Empty, db.DBVersion, out bRequiresLicenseCheck);
                    SqlToAccessDatabases[i].TotalSize = intFileSize;
                    i++;
                    if (returnValue != AutoloaderReturnCode.Success)
                    {
                        oAutoloaderLib.PostMessageToLogFile(db.DBName + " doesn't exist in the database", "Autoloader.IsSQLToAccessDBExist", true);
                        // Entries after a failed lookup keep whatever TotalSize they already had.
                        bReturn = false;
                        break;
                    }
                }
                else
                {
                    intFileSize = 1;
                    bReturn = true;
                    SqlToAccessDatabases[i].TotalSize = intFileSize;
                    i++;
                }
            }
            return bReturn;
        }

        /// <summary>
        /// Looks up server sizes for downloadable databases and stops at the first one not found.
        /// With checkForUpdate, the result is true only if at least one downloadable database
        /// existed and all looked up were found. Without it, having no downloadable database also
        /// gives true.
        /// </summary>
        private bool DoesDatabaseExist(bool newWay, bool checkForUpdate, DBStruct[] databases)
        {
            int i = 0;
            bool bRequestUpdate = false; 
            bool bSomethingValid = false; //to detect bad file data
            bool bFileFound = true;

            if (databases == null)
            {
                return false;
            }
            
            foreach (DBStruct db in databases)
            {
                if (db.DownloadNewDB)
                {
                    bSomethingValid = true;
                    int intFileSize = 0;
                    if (!newWay)
                    {
                        // The old path ANDs results, so one missing file keeps bFileFound false.
                        bFileFound &= oAutoloaderLib.GetFileSize(ref intFileSize, db.DBPath);
                    }
                    else
                    {
                        // A version of "-1" uses the lookup without a version; any other value
                        // asks for that version.
                        if (db.DBVersion == "-1")
                        {
                            bFileFound = oAutoloaderLib.GetTotalFileChunk(ref intFileSize, db.DBPath);
                        }
                        else
                        {
                            bFileFound = oAutoloaderLib.GetTotalFileChunk(ref intFileSize, db.DBPath, -1, db.DBVersion);
                        }
                    }
                    databases[i].TotalSize = intFileSize;

                    if (!bFileFound)
                    {
                        oAutoloaderLib.PostMessageToLogFile(db.DBPath + " doesn't exist in the server", "Autoloader.DoesDatabaseExist", false);
                        break;
                    }
                }
                i++;
            }
            
            // checkForUpdate decides what "nothing to download" means: false with it, true without
            // it.
            if(checkForUpdate)
                bRequestUpdate = (bFileFound && bSomethingValid);
            else
            {
                if(bSomethingValid)
                    bRequestUpdate = (bFileFound && bSomethingValid);
                else
                    bRequestUpdate = true;
            }

            return bRequestUpdate;
        }

        /// <summary>
        /// Handles everything getting the databases.
        /// </summary>
        /// <param name="ThreadHelper"></param>
        /// <param name="newWay"></param>
        /// <param name="dbPath"></param>
        /// <param name="version"></param>
        /// <param name="startTimer"></param>
        /// <param name="SubDataDestinationFile">Where to actually put the resulting data. Normally should be left empty.</param>
        /// <param name="UpdateCacheOnly">This is used to indicate that the database file cache should only be updated, not actually put into place.</param>
        /// <param name="DownloadSource"></param>
        /// <returns></returns>
        private bool GetDatabaseMdb(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, string dbPath, string version, bool startTimer, string SubDataDestinationFile, bool UpdateCacheOnly, out DownloadSources DownloadSource)
        {
            // Downloads the database zip into TempDirectory, then, unless only the cache is
            // refreshed, unzips it next to the destination and deletes the zip.
            bool bSuccess = true;
            DownloadSource = DownloadSources.None;

            if (newWay)
            {
                bSuccess &= GetSingleZippedFile(ThreadHelper, dbPath, CenterpointBasePath, version, startTimer, true, UpdateCacheOnly, out DownloadSource);
            }
            else
            {
                bSuccess &= GetSingleFile(ThreadHelper, dbPath, CenterpointBasePath);
            }

            if (bSuccess && !UpdateCacheOnly)    // If we're not only updating the cache...
            {
                string databasePath = "";
                var oRootDirectory = new DirectoryInfo(RootDirectory);
                FileInfo file = new FileInfo(TempDirectory + @"\" + dbPath + ".zip");
                if (file.Exists)
                {
                    // An empty SubDataDestinationFile means the database goes to its own path
                    // under RootDirectory.
                    if (SubDataDestinationFile == "")
                    {
                        databasePath = RootDirectory + dbPath;
                        FileInfo fileDest = new FileInfo(databasePath);
                        if (fileDest.Exists)
                        {
                            // Read-only is cleared so the unzip can overwrite the existing file.
                            fileDest.Attributes = FileAttributes.Normal;
                        }                       
                    }
                    else
                    {
                        databasePath = RootDirectory + SubDataDestinationFile;
                        FileInfo fileDest = new FileInfo(databasePath);
                        if (fileDest.Exists)
                        {
                            fileDest.Attributes = FileAttributes.Normal;
                        }
                    }

                    //We zip the SQL to Access databases, so we can shrink the size before downloading
                    try
                    {
                        // The unzip target is the folder of the destination, e.g.
                        // "C:\App\Data\a.mdb" gives "C:\App\Data". A path without "\" makes
                        // Substring throw, which the catch turns into a failure.
                        string filePath = databasePath.Substring(0, databasePath.LastIndexOf(@"\"));
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.Unzipping);
                        AutoloaderLib.AutoloaderLib.UnzipFiles(file.FullName, filePath);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);
                        bSuccess = true;
                    }
                    catch
                    {
                        bSuccess = false;
                        m_sAutoloaderErrorMessage = "An exception occurred while unzipping " + file.FullName + ".[Download Source: " + DownloadSource.ToString() + "]";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.GetDatabaseMdb", true);
                    }

                    // The zip is deleted whether or not the unzip succeeded.
                    CleanUpFile(file);
                }
                else
                {
                    bSuccess = false;
                    m_sAutoloaderErrorMessage = "Trying to unzip " + file.FullName + ", but the file could not be found.[Download Source: " + DownloadSource.ToString() + "]"; 
                    oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.GetDatabaseMdb", true);
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Makes up to CLEAN_UP_ITERATIONS delete attempts, one second apart. A file that still
        /// can't be deleted is left in place silently.
        /// </summary>
        private void CleanUpFile(FileInfo FileToCleanUp)
        {
            //Cleaning up the file sucessfully doesn't matter as far as the autoloader is concerned.  But we should 
            //at least try to clean up the file in a loop if it fails.
            bool bSucceeded = false;
            for (int i = 0; i < CLEAN_UP_ITERATIONS; i++)
            {
                try
                {
                    FileToCleanUp.Delete();
                    bSucceeded = true;
                }
                catch 
                {
                    Thread.Sleep(1000);       // Sleep for a second before continuing
                }

                if (bSucceeded) 
                { 
                    break; 
                }
            }
        }

        /// <summary>
        /// Same retry rule as CleanUpFile, for a whole folder tree.
        /// </summary>
        private void CleanUpDirectory(DirectoryInfo DirectoryToCleanUp)
        {
            //Cleaning up the file sucessfully doesn't matter as far as the autoloader is concerned.  But we should 
            //at least try to clean up the file in a loop if it fails.
            bool bSucceeded = false;
            for (int i = 0; i < CLEAN_UP_ITERATIONS; i++)
            {
                try
                {
                    DirectoryToCleanUp.Delete(true);
                    bSucceeded = true;
                }
                catch
                {
                    Thread.Sleep(1000);       // Sleep for a second before continuing
                }

                if (bSucceeded)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Fetches each incremental update in list order and stops at the first failure. Each
        /// download lands on a shared unversioned path, then is renamed to include its version.
        /// This lets several updates for the same table and filter coexist, to be applied in order
        /// later.
        /// </summary>
        private AutoloaderReturnCode GetSqlToAccessIncrementalUpdates(AutoloaderStatusThreadHelper ThreadHelper, SqlToAccessIncrementalUpdateList IncrementalUpdates, string DatabaseName, string TableName, Guid FilterRecord, bool IsInternalUser, bool startTimer)
        {
            AutoloaderReturnCode returnCode = AutoloaderReturnCode.Success;

            foreach (SqlToAccessIncrementalUpdate incrementalUpdate in IncrementalUpdates)
            {
                //If an AutoloaderBaseCamp service, then don't bother creating the path since it is never used.
                string incrementalUpdatePath = null;
                // When running as a service no files are written, so the path stays null and all
                // file steps below are skipped.
                if (!RunningFromService) 
                {
                    FileInfo tempDir = new FileInfo(TempDirectory + "\\" + DatabaseName + "." + TableName.ToString() + "." + FilterRecord + ".xml");
                    incrementalUpdatePath = tempDir.FullName;
                }


                // ChunkCount -1 means the update comes back whole as bytes instead of as a chunked
                // zip.
                if (incrementalUpdate.ChunkCount == -1)
                {
                    if (!RunningFromService)
                    {
                        //Using NZip means the update is stored in the update table.
                        Byte[] zippedIncrementalUpdate = null;
                        if (oAutoloaderLib.GetSqlToAccessIncrementalUpdateNoChunkedNZipped(ref zippedIncrementalUpdate, incrementalUpdate.UpdateID))
                        {
                            DirectoryInfo tempDir = new DirectoryInfo(TempDirectory);
                            if (!tempDir.Exists)
                            {
                                tempDir.Create();
                            }
                            // Setting Attributes replaces all existing attributes with Hidden
                            // alone.
                            tempDir.Attributes = FileAttributes.Hidden;
                            File.WriteAllBytes(incrementalUpdatePath, zippedIncrementalUpdate);
                        }
                        else
                        {
                            returnCode = AutoloaderReturnCode.SystemError;
                        }
                    }
                }
                else //Zipped path
                {
                    // The zipped path goes through the chunked download; its unzipped content must
                    // appear at incrementalUpdatePath for the rename below.
                    returnCode = GetSingleZippedSqlToAccessIncrementalUpdate(ThreadHelper, incrementalUpdate, DatabaseName, TableName, FilterRecord, incrementalUpdate.Version, IsInternalUser, startTimer, true);

                    if (returnCode == AutoloaderReturnCode.Success && !RunningFromService)
                    {
                        var oRootDirectory = new DirectoryInfo(RootDirectory);
                        FileInfo file = new FileInfo(incrementalUpdate.ZippedFileLocation);
                        if (file.Exists)
                        {
                            FileInfo fileDest = new FileInfo(incrementalUpdatePath);
                            if (fileDest.Exists)
                            {
                                fileDest.Attributes = FileAttributes.Normal;
                            }                        
                        
                            //We zip the SQL to Access databases, so we can shrink the size before downloading   
                            try
                            {
                                //Unzip the file. Since there may be multiple incremental updates per SQL to access database, we must unzip to a unique
                                //location for each downloaded sql to access incremental update, and later reunzip in the correct order.
                                string filePath = incrementalUpdatePath.Substring(0, incrementalUpdatePath.LastIndexOf(@"\"));
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.Unzipping);
                                AutoloaderLib.AutoloaderLib.UnzipFiles(file.FullName, filePath);
                                RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);
                            }
                            catch (Exception x)
                            {
                                returnCode = AutoloaderReturnCode.SystemError;
                                string err = "An exception occurred while unzipping " + file.FullName + ". " + x.Message + "\n" + x.Source + "\n" + x.StackTrace;

                                if (x.InnerException != null)
                                    err += Environment.NewLine + x.InnerException.GetType() +
                                            Environment.NewLine + x.InnerException.Message +
                                            Environment.NewLine + x.InnerException.StackTrace;

                                oAutoloaderLib.PostMessageToLogFile(err,
                                    "Autoloader.GetSqlToAccessIncrementalUpdates", true);
                            }

                            // The downloaded zip is removed whether the unzip worked or not.
                            CleanUpFile(file);
                        }
                        else
                        {
                            returnCode = AutoloaderReturnCode.SystemError;
                            oAutoloaderLib.PostMessageToLogFile("Trying to unzip " + file.FullName + ", but the file could not be found. ", "Autoloader.GetSqlToAccessIncrementalUpdates", false);
                        }
                    }
                }

                if (returnCode != AutoloaderReturnCode.Success)
                {
                    break;
                }

                if (!RunningFromService)
                {
                    //Now that the current sql to access update is retrieved, either through NZIP, Zip,
                    //or residing on the file system already due to this being internal (which requires
                    //uncompressed data), rename the file to include a version since we may need to 
                    //pull multiple incremental updates.
                    FileInfo tempDir = new FileInfo(TempDirectory + "\\" + DatabaseName + "." + TableName.ToString() + "." + FilterRecord + "." + incrementalUpdate.Version + ".xml");
                    // File.Move throws if the versioned file already exists or the unversioned one
                    // is absent.
                    File.Move(incrementalUpdatePath, tempDir.FullName);
                    incrementalUpdate.FileLocation = tempDir.FullName;
                }
            }

            return returnCode;
        }
        
        /// <summary>
        /// Handles everything getting SqlToAccess Databases, whether for cache downloading or GUI downloading.
        /// </summary>
        /// <param name="ThreadHelper"></param>
        /// <param name="DBPath"></param>
        /// <param name="SubTablePath"></param>
        /// <param name="DatabaseName"></param>
        /// <param name="TableName"></param>
        /// <param name="Version"></param>
        /// <param name="FilterRecord"></param>
        /// <param name="IsInternalUser"></param>
        /// <param name="startTimer"></param>
        /// <param name="UpdateCacheOnly">This is used to indicate that the database file cache should only be updated, not actually put into place.</param>
        /// <returns></returns>
        private AutoloaderReturnCode GetSqlToAccessMdb(AutoloaderStatusThreadHelper ThreadHelper, string DBPath, string SubTablePath, string DatabaseName, string TableName, string Version, Guid FilterRecord, bool IsInternalUser, bool startTimer, bool UpdateCacheOnly, out DownloadSources DownloadSource)
        {
            // Downloads the zipped SQL-to-Access database and, unless only the cache is refreshed,
            // replaces the local file with its unzipped content. The zip is deleted afterwards.
            AutoloaderReturnCode returnCode = AutoloaderReturnCode.SystemError;

            //Always grab the zipped database.
            returnCode = GetSingleZippedSqlToAccessFile(ThreadHelper, DBPath, DatabaseName, TableName, IsInternalUser, FilterRecord, Version, startTimer, true, out DownloadSource);

            if (returnCode == AutoloaderReturnCode.Success && !UpdateCacheOnly)
            {
                string databasePath = "";
                var oRootDirectory = new DirectoryInfo(RootDirectory);
                FileInfo file = new FileInfo(TempDirectory + @"\" + DBPath + ".zip");
                if (file.Exists)
                {
                    // An empty SubTablePath means the file goes to DBPath under RootDirectory.
                    if (SubTablePath == "")
                    {
                        databasePath = RootDirectory + DBPath;
                    }
                    else
                    {
                        databasePath = RootDirectory + SubTablePath;
                    }
                    FileInfo fileDest = new FileInfo(databasePath);
                    if (fileDest.Exists)
                    {
                        fileDest.Attributes = FileAttributes.Normal;
                    }

                    // Clean up the old file, it's only the old version of the database, and if we need to clean
                    //it up in order to put the sql to access database into place, then we should do so before
                    //performing all of the exception handling on the unzip.  Normally this if statement may fail.
                    if (fileDest.Exists && fileDest.Extension.Equals(".mdb", StringComparison.CurrentCultureIgnoreCase))
                    {
                        CleanUpFile(fileDest);
                    }

                    //We zip the SQL to Access databases, so we can shrink the size before downloading
                    try
                    {
                        string filePath = databasePath.Substring(0, databasePath.LastIndexOf(@"\"));
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Strings.Unzipping);
                        AutoloaderLib.AutoloaderLib.UnzipFiles(file.FullName, filePath);
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);
                    }
                    catch (Exception x)
                    {
                        returnCode = AutoloaderReturnCode.SystemError;
                        
                        string err = "An exception occurred while unzipping " + file.FullName + ".\r\n" +
                        x.Message + " " + x.Source;

                        if (x.InnerException != null && !string.IsNullOrEmpty(x.InnerException.Message))
                        {
                            err += "\r\nInner Exception:\r\n" +
                            x.InnerException.Message + "\r\n" + x.InnerException.Source;
                        }
                        
                        oAutoloaderLib.PostMessageToLogFile(err, "Autoloader.GetSqlToAccessMdb", true);
                    }

                    // The zip is removed whether or not the unzip succeeded.
                    CleanUpFile(file);
                }
                else
                {
                    returnCode = AutoloaderReturnCode.SystemError;
                    oAutoloaderLib.PostMessageToLogFile("Trying to unzip " + file.FullName + ", but the file could not be found. ", "Autoloader.GetSqlToAccessMdb", false);
                }
            }
            else
            {
                oAutoloaderLib.PostMessageToLogFile("Download unsuccessful, or updating from cache only. Return Code: " + returnCode.ToString() + " UpdateFromCache: " + UpdateCacheOnly.ToString() + ".", "Autoloader.GetSqlToAccessMdb", false);
            }

            return returnCode;
        }

		/// <summary>
		/// Each child's text is appended to RootDirectory with no separator added, so entries need
		/// a leading "\". A missing file yields an empty array.
		/// </summary>
		private string[] GetFilesToDelete(string RootDirectory, string XmlFileName)
		{
			List<string> deleteFilesList = new List<string>();
			if (File.Exists(RootDirectory + @"\" + XmlFileName))
			{
				XmlDocument xDoc = new XmlDocument();
				xDoc.Load(RootDirectory + @"\" + XmlFileName);
				foreach (XmlNode node in xDoc.DocumentElement.ChildNodes)
				{
					deleteFilesList.Add(RootDirectory + node.InnerText);
				}
			}

			return deleteFilesList.ToArray();
		}

        private static object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, params object[] options)
        {
            return AutoloaderStatus.RunDelegateOnThreadedUI(threadedDialog, inputDelegate, options);
		}

		private static object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, object option)
		{
            return AutoloaderStatus.RunDelegateOnThreadedUI(threadedDialog, inputDelegate, option);
		}

		/// <summary>
		/// Builds alConfigurators from the children. Each child must have "Version" and "PKVersion"
		/// child nodes, or SelectSingleNode returns null and the loop throws. Entries whose action
		/// stays None are dropped.
		/// </summary>
		private void ProcessConfiguratorsNode(XmlNode node)
		{
			alConfigurators = new ArrayList();
			for (int i = 0; i < node.ChildNodes.Count; i++)
			{
				XmlNode curNode = node.ChildNodes[i];					
				ConfiguratorStruct cfgStruct = new ConfiguratorStruct();
				foreach (XmlAttribute attribute in curNode.Attributes)
				{
					switch (attribute.Name)
					{
						case "id":
							cfgStruct.ConfiguratorID = new Guid(attribute.Value);
							break;
						case "name":
							cfgStruct.ConfiguratorName = attribute.Value;
							break;
						case "action":
							// An unrecognised action leaves Action at its default value.
							switch (attribute.Value)
							{
								case "None":
									cfgStruct.Action = ConfiguratorAction.None;
									break;
								case "New":
									cfgStruct.Action = ConfiguratorAction.New;
									break;
								case "Edit":
									cfgStruct.Action = ConfiguratorAction.Edit;
									break;
								case "UpdateVersion":
									cfgStruct.Action = ConfiguratorAction.UpdateVersion;
									break;
							}
							break;
						case "secondaryconfiguratorname":
							cfgStruct.SecondaryConfiguratorName = attribute.Value;
							break;
						case "secondaryclassname":
							cfgStruct.SecondaryClassName = attribute.Value;
							break;
					}
				}
				foreach (XmlAttribute attribute in curNode.SelectSingleNode("Version").Attributes)
				{
					switch (attribute.Name)
					{
						case "currentversion":
							// Version numbers must be integers; anything else throws.
							cfgStruct.ConfiguratorVersion = int.Parse(attribute.Value);
							break;
						case "newversion":
							cfgStruct.ConfiguratorNewVersion = int.Parse(attribute.Value);
							break;
						case "workingpath":
							cfgStruct.WorkingPath = attribute.Value;
							break;
						case "status":
							if (attribute.Value == "open")
								cfgStruct.ConfiguratorUpdate = true;
							else
								cfgStruct.ConfiguratorUpdate = false;
							break;
					}
				}
				foreach (XmlAttribute attribute in curNode.SelectSingleNode("PKVersion").Attributes)
				{
					switch (attribute.Name)
					{
						case "currentversion":
							cfgStruct.PKVersion = int.Parse(attribute.Value);
							break;
						case "newversion":
							cfgStruct.PKNewVersion = int.Parse(attribute.Value);
							break;
						case "status":
							if (attribute.Value == "open")
								cfgStruct.PKUpdate = true;
							else
								cfgStruct.PKUpdate = false;
							break;
					}
				}
				if (cfgStruct.Action != ConfiguratorAction.None)
					alConfigurators.Add(cfgStruct);
			}
		}

        /// <summary>
        /// Tell the autoloader it has been cancelled, each section should handle how it should be cleaned up from aborting.
        /// </summary>
        /// <param name="CancelType"></param>
        public void OnAutoloaderCanceled(AutoloaderBaseCampCancelType CancelType) 
        {
            //Make sure we clean up any locks on the cache, otherwise we can only ever have one autoloaderbasecamp running at a time.
            //At this point the files should have been cleaned up as well.
            if (m_sCacheLock != null && m_sCacheLock.Length > 0)
            {
                // The lock is cleared after release so a second cancel does not release it again.
                oAutoloaderLib.RemoveLock(m_sCacheLock);
                m_sCacheLock = string.Empty;
            }
        }

        /// <summary>
        /// Deletes each listed path, files singly and folders recursively. Failures are swallowed,
        /// so every entry is tried. Logging happens only for entries with Log set, and failures are
        /// flagged as errors.
        /// </summary>
        private void DeleteFromFileList(List<FileInfoToDelete> FileInfosToDelete)
        {
            foreach (var fileOrDirectory in FileInfosToDelete)
            {
                //Load the information into local variables.
                bool IsFile = fileOrDirectory.IsFile;
                string Path = fileOrDirectory.FullPath;
                string sDeleteMessage;

                try
                {
		            if (IsFile)
		            {
                        File.Delete(Path);
                        sDeleteMessage = "Deleted file: " + Path;
		            }
		            else
		            {
                        Directory.Delete(Path, true);
                        sDeleteMessage = "Deleted directory: " + Path;
		            }
	            } 
                catch
                {
		            if (IsFile)
		            {
                        sDeleteMessage = "Failed to delete file: " + Path;
		            }
		            else
		            {
                        sDeleteMessage = "Failed to delete directory: " + Path;
		            }
	            }
                if (fileOrDirectory.Log)
                {
                    // The error flag comes from the message text, which contains "Failed" only on
                    // the catch path.
                    oAutoloaderLib.PostMessageToLogFile(sDeleteMessage, "Autoloader.DeleteFromFileList", sDeleteMessage.Contains("Failed"));
                }
            }
        }

        /// <summary>
        /// Performs a logical and of two autoloaderflags and checks if they are the same.
        /// </summary>
        /// <param name="combined"></param>
        /// <param name="checkagainst"></param>
        /// <returns></returns>
        private static bool AutoloaderFlagCheck(AutoloaderSectionsThatCanFail combined, AutoloaderSectionsThatCanFail checkagainst)
        {
            // True only when every bit of checkagainst is set in combined. With combined 0b0110,
            // checkagainst 0b0010 gives true and 0b0011 gives false.
            return ((combined & checkagainst) == checkagainst);
        }

        //This was originally designed remove the duplicate code for updating all the different terminal clients.  
        //Calling it for the default terminal would completely remove a service installed on the machine.
        private static void CheckForServiceConfig(ref bool ServiceRunning, ref string AppPath)
        {
            // Outputs are reset first, so with no service.xml the result is false and null.
            ServiceRunning  = false;
            AppPath = null;
            //Check to see if there's a service config file to locate the terminal if installed as a service, also to know if the configurator is updating the service
            var oApplicationDir = new FileInfo(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\service.xml");
            if (oApplicationDir.Exists)
            {
                // The presence of service.xml alone marks the service as running, even if no
                // usable path is found.
                ServiceRunning = true;
                XmlDocument xmlDocApplication = new XmlDocument();
                xmlDocApplication.Load(oApplicationDir.FullName);
                if (xmlDocApplication.DocumentElement != null)
                {
                    XmlNode pathNode = xmlDocApplication.DocumentElement.SelectSingleNode("Path");
                    if (pathNode != null && !string.IsNullOrEmpty(pathNode.InnerText))                    
                    {
                        // Path may name a folder or a file. For a file, its folder is used; if
                        // neither exists, AppPath stays null.
                        if(Directory.Exists(pathNode.InnerText))
                            AppPath = pathNode.InnerText;
                        else if(Directory.Exists(Path.GetDirectoryName(pathNode.InnerText)))
                            AppPath = Path.GetDirectoryName(pathNode.InnerText);
                    }
                }
            }            
        }

        /// <summary>
        /// Draws information out of PerformanceData.txt and SessionData.txt, enumerates the names of any encrypted files located within,
        /// packs the data into json, and uploads it to FENMERO.
        /// </summary>
        /// <param name="AppPath"></param>
        /// <param name="BaseCampWebServicesURL"></param>
        /// <param name="ApplicationName"></param>
        /// <param name="ErrorInfo"></param>
        /// <param name="FilesProcessedCount"></param>
        /// <param name="InstallGuid"></param>
        /// <param name="FilesProcessedList">List of files parsed on disk</param>
        private static void ProcessPerformanceData(string AppPath, string BaseCampWebServicesURL, string ApplicationName, out string ErrorInfo, out int FilesProcessedCount, out Guid InstallGuid, out List<string> FilesProcessedList)
        {
            //Set outputs.
            ErrorInfo = String.Empty;
            // Outputs get defaults first so every path leaves them assigned.
            FilesProcessedCount = 0;
            InstallGuid = Guid.Empty;
            FilesProcessedList = null;

            Guid ParadigmGuid = Guid.Empty;
            string FENMEROVersion = string.Empty;


            //Install and Paradigm Guids give us what we need to process information.
            if (File.Exists(AppPath + "\\InstallGuid"))
            {
                // The stored install id must be a valid Guid string or this throws.
                InstallGuid = new Guid(File.ReadAllText(AppPath + "\\InstallGuid"));
            }
            else
            {
                // On first run a new install id is created and saved so later runs report the same
                // one.
                InstallGuid = Guid.NewGuid();
                File.WriteAllText(AppPath + "\\InstallGuid", InstallGuid.ToString());
            }

            if (File.Exists(AppPath + "\\ParadigmGuid"))
            {
                // Without a ParadigmGuid file, Guid.Empty is passed on.
                ParadigmGuid = new Guid(File.ReadAllText(AppPath + "\\ParadigmGuid"));
            }

            if (File.Exists(AppPath + "\\FENMERO_App.ver"))
            {
                FENMEROVersion = File.ReadAllText(AppPath + "\\FENMERO_App.ver");
            }

            clsProcessPerformanceData oProcessPerformanceData = new clsProcessPerformanceData(AppPath, InstallGuid, BaseCampWebServicesURL, ParadigmGuid, ApplicationName, FENMEROVersion);
            oProcessPerformanceData.Run();

            //Outputs
            if (!String.IsNullOrEmpty(oProcessPerformanceData.ErrorInfo))
                ErrorInfo = oProcessPerformanceData.ErrorInfo;

            FilesProcessedCount = oProcessPerformanceData.FilesProcessedCount;

            // FilesProcessedList stays null unless the run produced a list.
            if(oProcessPerformanceData.FilesProcessedList != null)
                FilesProcessedList = oProcessPerformanceData.FilesProcessedList;
        }
          
    }
}
