/*
 * Brings local databases up to date in two ways. UpdateCenterpointDB chooses one local database
 * file, which is either the master file, a temporary .sdf copy or a vendor file. It then either
 * downloads a fresh master file when the local version is too old, creates a missing vendor file,
 * or runs each version set that needs work through PostProcess.RunProcess over a computed min..max
 * version range. UpdateDatabase walks an array of DBStruct entries. Each entry is either
 * downloaded whole or patched from XML files table by table, with one transaction per file on a
 * shared connection, and a full download is the fallback when a patch fails. Both methods report
 * through oAutoloaderLib's log file, the threaded UI delegates and m_sAutoloaderErrorMessage, and
 * UpdateDatabase also records update records and removes the DBIntegration folder when it
 * finishes.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Collections;
using System.Data.Common;
using System.Diagnostics;
using ZALDETIA.AutoloaderLib;
using ADODB;
using Ionic.Zip;
using System.ServiceProcess;
using ZALDETIA.AutoloaderException;
using ZALDETIA.AutoloaderLib.Shared;
using System.DirectoryServices;

namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        /// <summary>
        /// Updates the CenterPoint DB. 
        /// </summary>
        /// <param name="newWay">if set to <c>true</c> [new way].</param>
        /// <param name="versionSets">The version sets.</param>
        /// <returns></returns>
        private bool UpdateCenterpointDB(bool newWay, VersionsSetList versionSets,
            String vendorBackendName,
            UpdateLocalDatabaseContext Context,
            String Password)
        {
            // Stays false unless some set is handled or skipped; the empty-list case is set to
            // true further down.
            bool bResult = false;                   // Result of updating center point
            Exception excpt = null;                 // Stores an exception if there is one
            string logMessage = "";                 // Log message line to be posted to the log file
            // Set through a ref argument by CreateNonCenterpointDB; when true, the schema versions
            // are not re-read from the new file.
            bool bDBWithCustomSchemaCreated = false;
            bool bIsMasterDatabase = false;
            string localDB;
            String localDBName;

            // A null vendor backend name selects the master database; any other value takes its
            // path and name from the vendor-specific lookups.
            if (vendorBackendName == null)
            {
                bIsMasterDatabase = true;

                if (Context == UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB)
                {
                    // When bringing the SDF in line with the MDB, the work is done on a temporary
                    // Centerpoint-temp.sdf in the same folder as the configured database, not on
                    // the configured file itself.
                    localDB = Path.GetDirectoryName(oAutoloaderLib.DatabaseLocation) + @"\Centerpoint-temp.sdf";
                    // Trimming the leading backslash leaves the label text as just
                    // Centerpoint-temp.sdf.
                    localDBName = ("\\Centerpoint-temp.sdf").Trim(new Char[] { '\\' });
                }
                else
                {
                    localDB = oAutoloaderLib.DatabaseLocation;
                    localDBName = oAutoloaderLib.CenterpointDatabaseFileName;
                }
            }
            else
            {
                localDB = oAutoloaderLib.GetPKVendorClientDBLocation(oAutoloaderLib.DataProviderType, vendorBackendName);
                localDBName = oAutoloaderLib.GetPKVendorClientMDBName(oAutoloaderLib.DataProviderType, vendorBackendName);
            }

            // Takes the last three characters of the path, so C:\Data\Centerpoint.sdf gives "sdf";
            // the value is only used in the per-set log lines.
            String ExtensionBasedOnDataProviderType = localDB.Substring(localDB.Length - 3);

            // Post file type to labels.
            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDSetFileType, ZALDETIA.AutoloaderLib.Resources.Strings.Database);

            // Post file name to labels.
            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDSetFileName, localDBName);

            // checking if local Centerpoint.mdb version is less than required version
            if (bIsMasterDatabase && m_iSetZeroLocalVersion < CENTERPOINT_VERSION)
            {
                // A master database below CENTERPOINT_VERSION is not patched. The latest file is
                // fetched instead and its result returned at once, so none of the set logic below
                // runs.
                string msg = "The current version of Centerpoint.mdb (" + m_iSetZeroLocalVersion.ToString() + ") is too old, it will be overriden with the latest version!";

                // In silent mode the message box is skipped, but the message is still written to
                // the log.
                if (!IsSilentMode)
                {
                    MessageBox.Show(msg);
                }

                oAutoloaderLib.PostMessageToLogFile(msg, "Autoloader.UpdateCenterpointDB", false);

                // get the latest version of Centerpoint.mdb
                bResult = GetCenterpointDB(m_oALThreadHelper, newWay, CENTERPOINT_VERSION);

                // done
                return bResult;
            }

            // A missing vendor file is created first. If creation fails, the method returns false
            // straight away without reaching the error block, so m_sAutoloaderErrorMessage is left
            // as it was.
            if (!bIsMasterDatabase && !File.Exists(localDB))
            {
                oAutoloaderLib.PostMessageToLogFile(localDB + " does not exist. It will be copied from BlankPKVendorClient.mdb.", "Autoloader.UpdateCenterpointDB", false);
            
                if (!AutoloaderLib.AutoloaderLib.CreateNonCenterpointDB(localDB, oAutoloaderLib, versionSets, ref m_lAutoloaderUpdateRecords, ref logMessage, ref excpt, ref bDBWithCustomSchemaCreated)){
                    return false;               // done - don't continue trying to update the db    
                }
            }

            // if we've gotten here, the centerpoint db is older so we should give updating it a go!
            if (excpt == null && m_bConvertCenterpointDB && !bDBWithCustomSchemaCreated)
            {
                // Replaces versionSets with the list returned after reading the schema versions
                // actually stored in localDB. This way LocalCurrentVersion reflects the file on
                // disk, but only when conversion is enabled and no custom-schema file was just
                // created.
                versionSets = oAutoloaderLib.GetLocalCenterpointDatabaseSchemaVersions(versionSets, localDB, Password);      // Double check for existence of all local databases
            }

            // Both XML paths sit under RootDirectory and are passed unchanged to every RunProcess
            // call below.
            String DBRowUpdater = RootDirectory + DBRowUpdaterXml;
            String DBSchemaUpdater = RootDirectory + DBSchemaUpdaterXml;

            PostProcess myPostProcess = null;

            // Uses the same guard as the set loop below, so myPostProcess is never null where it
            // is used.
            if (excpt == null)
            {
                myPostProcess = new PostProcess();
            }

            // check if compact and repair is configured
            if (bIsMasterDatabase && oAutoloaderLib.CompactAndRepairCenterPointDBBeforeUpdate
                    && Context != UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB)
            {
                oAutoloaderLib.PerformDBCompact();
            }

            if (excpt == null)
            {
                //////////////////////////////////////////////////////////////////////////////////////////////
                // Start new set-logic
                int iTotalProgressBarValue = 0;
                foreach (VersionsSet set in versionSets)
                {
                    if (set.LocalCurrentVersion == -1)
                    {
                        iTotalProgressBarValue += (set.HighestCurrentVersion);      // Gets updates from 1
                    }
                    else
                    {
                        iTotalProgressBarValue += (set.HighestCurrentVersion - set.LocalCurrentVersion + 1);
                    }
                }
                AutoloaderStatus.InitializeProgressBar(iTotalProgressBarValue, 1, false, m_oALThreadHelper);

                // An empty list counts as success; otherwise bResult ends up as the result of the
                // last set handled.
                if (versionSets.Count == 0) { bResult = true; }                
                foreach (VersionsSet set in versionSets)
                {
                    // Going by the inline comments, sets 1 to 7 are base databases and higher
                    // numbers are branded ones. MDB-to-SDF processes only sets up to 7, and
                    // SDF-to-MDB processes only sets above 7.
                    if ((Context == UpdateLocalDatabaseContext.UpdateCenterpointMDBToMatchCenterpointSDF) && (set.SetNumber > 7))
                    { 
                        bResult = true; //skip branded databsaes
                    }
                    else if ((Context == UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB) && (set.SetNumber <= 7))
                    { 
                        bResult = true; //skip base databases
                    }
                    else if ((!set.IsLocalOutOfDate) && (Context != UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB))
                    { 
                        bResult = true;     // Nothing to do here
                    }
                    else
                    {
                        try
                        {
                            int min;
                            // min is inclusive. It starts at 1 for a set never applied or for the
                            // SDF rebuild, and otherwise at the local version itself, which
                            // matches the "+1" in the progress count.
                            if ((set.LocalCurrentVersion == -1) || (Context == UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB))
                            {
                                //if Context is UpdateCenterpointSDFToMatchCenterpointMDB
                                //then it should start to apply from number one
                                min = 1;
                            }
                            else
                            {
                                min = set.LocalCurrentVersion;
                            }

                            int max;
                            // In the SDF context the range stops one below the local version, so
                            // local 5 applies 1 to 4 and local -1 gives -1, meaning nothing to
                            // apply. Otherwise the range runs up to the highest available version.
                            if (Context == UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB)
                            {
                                max = set.LocalCurrentVersion == -1 ? -1 : set.LocalCurrentVersion - 1;
                            }
                            else
                            {
                                max = set.HighestCurrentVersion;
                            }

                            string setLogMessage;
                            // A max of -1 only produces a log line such as "No sdf updates to
                            // apply for set 9"; RunProcess is not called.
                            if (max == -1)
                            {
                                setLogMessage =  "No " + ExtensionBasedOnDataProviderType + " updates to apply for set " + set.SetNumber;
                            }
                            else
                            {
                                // Apply set to database.    
                                bResult = myPostProcess.RunProcess(localDB, DBRowUpdater, DBSchemaUpdater, min, max, set.SetNumber
                                                                    , new ApplyingDBSchemaUpdateCallback(ApplyDBSchemaUpdateCallback), Password);
                                // Each successfully applied set advances the total progress bar
                                // and the download percentage once.
                                if (bResult)
                                {
                                    RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateTotalProgressBar, null);
                                    m_oDownloadInfo.UpdatePercentCompleted();
                                    setLogMessage = "Applied";
                                }
                                else
                                {
                                    setLogMessage = "Failed to apply";
                                }

                                // Produces text such as "Applied sdf updates for set 3 (1 to 4)".
                                // It is logged with the error flag set when the set failed.
                                setLogMessage = setLogMessage + " " + ExtensionBasedOnDataProviderType 
                                            + " updates for set " + set.SetNumber + " (" + min + " to " + max + ")";
                            }

                            oAutoloaderLib.PostMessageToLogFile(setLogMessage, "Autoloader.UpdateCenterpointDB", !bResult);
                        }
                        catch (FileNotFoundException ex)
                        {
                            // Each catch stores the exception and a message. The loop then exits
                            // through the check below, and the error block appends the stack
                            // traces.
                            excpt = ex;
                            logMessage = "FileNotFoundException occurs: " + ex.Message;
                        }
                        catch (SolvaLin ex)
                        {
                            // SolvaLin is reported through its ErrorDescription rather than
                            // Message.
                            excpt = ex;
                            logMessage = "SolvaLin occurs: " + ex.ErrorDescription;
                        }
                        catch (Exception ex)
                        {
                            excpt = ex;
                            logMessage = "Exception occurs: " + ex.Message;
                        }

                        // Any failed set stops the remaining sets from being processed.
                        if (!bResult) { break; }
                        if (excpt != null) { break; }   // Some problem occured along the way, exit the loop and post the error
                    }
                }

                if (bResult)
                {
                    // The manifest's CenterpointDB node is updated only for the master database in
                    // the MDB-to-SDF context.
                    if (bIsMasterDatabase && Context == UpdateLocalDatabaseContext.UpdateCenterpointMDBToMatchCenterpointSDF)
                    {
                        UpdateManifestNode(NodeTypes.CenterpointDB);
                    }
                    // Under SQLCE, the .mdb twin of the updated file is removed, for example
                    // Centerpoint.mdb next to Centerpoint.sdf. Replace changes every ".sdf" in the
                    // path, not just the extension.
                    if (oAutoloaderLib.DataProviderType == DataProviderType.SQLCE && File.Exists(localDB.Replace(".sdf", ".mdb")) )
                    {
                        // Remove the CenterPointDB.mdb after applying updates
                        File.Delete(localDB.Replace(".sdf",".mdb"));
                    }
                    
                }


                
            }

            // End new set-logic
            //////////////////////////////////////////////////////////////////////////////////////////////


            // Error recovery code block
            if (excpt != null)
            {
                // A stored exception always forces failure. Its stack trace, plus the inner
                // exception's message and trace when present, are appended to the log text.
                bResult = false;
                logMessage = logMessage + Environment.NewLine  + excpt.StackTrace;
                if (excpt.InnerException != null)
                {
                    logMessage = logMessage + Environment.NewLine  + "Inner Exception:" + excpt.InnerException.Message + Environment.NewLine  + excpt.InnerException.StackTrace;
                }
                
                oAutoloaderLib.PostMessageToLogFile(logMessage, "Autoloader.UpdateCenterpointDB", true);
            }

            // Always overwrites the shared error message, so a run without errors leaves it set to
            // the empty string.
            m_sAutoloaderErrorMessage = logMessage;
            return bResult;
        }

        /// <summary>
        /// Update requested databases.
        /// </summary>
        public bool UpdateDatabase(AutoloaderStatusThreadHelper ThreadHelper, bool newWay,
            DBStruct[] databases,
            ArrayList xmlPatches,
            NodeTypes updateType)
        {
            // Database update'rs return value which determines whether or not the database was completely updated.
            bool laReturn = true; 
            // A single connection variable is reused for every patched database; the finally block
            // closes whichever one is still open.
            System.Data.Common.DbConnection oDbConn = null;
            // Passed to UpdateManifestNodeForDatabaseUpdate for each database patched
            // successfully.
            string manifestXmlPath = RootDirectory + "\\AutoloaderManifest.xml";     // Location of service-side manifest file 

            PostProcess myPostProcess = null;

            // Check if no databases exist to update.  If not, simply return now.
            if (databases == null) { return false; }

            // Single out sql files
            if (xmlPatches.Count > 0 && !RunningFromService)
            {
                // The patch engine is created only when patch files exist and the code is not
                // running as a service. The patch branch below is likewise limited to non-service
                // runs.
                myPostProcess = new PostProcess();
            }
         
            try
            {
                foreach (DBStruct oDB in databases)
                {
                    // Filled by GetDatabaseMdb through its out parameter and used only in log
                    // text.
                    DownloadSources ds = DownloadSources.None;
                    // Handle User Cancellation.
                    if (ThreadHelper.oThreadedUI.Canceled) { return false; }

                    // Each database takes the Databases update record, then marks it finished or
                    // errored depending on its outcome.
                    var updateRecord = 
                    m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.Databases));

                    // Post message of with name of database to status labels via the delegate setter
                    RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, oDB.DBName);

                    // For a full download, the result is ANDed into laReturn. A failed download
                    // therefore makes the overall result false, but the loop still moves on to the
                    // next database.
                    if (oDB.DownloadNewDB)
                    {
                        // Update to user that service is connecting to the server
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus,
                            ZALDETIA.AutoloaderLib.Resources.Strings.ConnectingToTheServer);

                        // Get new branded db's
                        bool bDownloaded = GetDatabaseMdb(ThreadHelper, newWay, oDB.DBPath, oDB.DBVersion, false, string.Empty, oDB.ForCachePopulation, out ds);
                        laReturn &= bDownloaded;

                        if (bDownloaded)
                        {
                            // Integration sub-tables are updated only after a successful download.
                            UpdateDBIntegrationSubTables(ThreadHelper, newWay, oDB, oDB.ForCachePopulation);

                            // Update progress bar
                            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
                            oAutoloaderLib.PostMessageToLogFile("SUCCESSFUL download of new database " + oDB.DBName + ".[Download Source: " + ds.ToString() + "]", "Autoloader.UpdateDatabase", false);
                            // The record's version is the database's DBVersion converted to an
                            // integer.
                            updateRecord.PKVersion = Convert.ToInt32(oDB.DBVersion);

                            // The brand name is the part of DBName before the first dot, so
                            // "Brand.mdb" gives "Brand"; a name with no dot records an empty
                            // string.
                            if (updateType.Equals(ZALDETIA.AutoloaderLib.Shared.NodeTypes.BrandedDatabases))
                            {
                                var brandedName = string.Empty;
                                if (oDB.DBName.Contains("."))
                                {
                                    brandedName = oDB.DBName.Substring(0, oDB.DBName.IndexOf("."));
                                }
                                updateRecord.RecordBrandProcessed(brandedName);
                            }

                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(updateRecord);
                        }
                        else
                        {
                            string logMessage = "UNSUCCESSFUL download of new database " + oDB.DBName + ".[Download Source: " + ds.ToString() + "]";
                            // The ?? keeps the first error message already stored and fills it
                            // only when none exists.
                            m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? logMessage;
                            oAutoloaderLib.PostMessageToLogFile(logMessage, "Autoloader.UpdateDatabase", true);
                            m_lAutoloaderUpdateRecords.RecordUpdateError(updateRecord, m_sAutoloaderErrorMessage);
                        }

                    }
                    else if (! RunningFromService)  // Update databases only on install.
                    {
                        // Apply sql patches.
                        RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, ZALDETIA.AutoloaderLib.Resources.Strings.UpdatingDatabases);
                        // The provider type is worked out from the full path RootDirectory +
                        // DBPath and is used for the connection string, the password and the
                        // connection.
                        string connString = DBFactory.GetConnectionString(DBFactory.GetDataProviderType(RootDirectory + oDB.DBPath),
                                                                            RootDirectory + oDB.DBPath,
                                                                            DBFactory.GetPassword(DBFactory.GetDataProviderType(RootDirectory + oDB.DBPath),
                                                                                                    RootDirectory + oDB.DBPath));
                        oDbConn = DBFactory.GetConnection(DBFactory.GetDataProviderType(RootDirectory + oDB.DBPath),
                                                            connString);
                        oDbConn.Open();

                        // Holds the result of the latest patch file. It starts true, so a table
                        // with no files counts as success.
                        bool bApplyUpdateResult = true;
                        foreach (DBTable dbTable in oDB.alTables)
                        {
                            // Tracks the table version as a string. For tables without a GUID it
                            // is bumped after each committed file, so "4" becomes 5 and then 6
                            // after two files.
                            string newVersion = dbTable.CurrentVersion;
                            foreach (string xmlFile in dbTable.alXMLFiles)
                            {
                                // On cancellation laReturn becomes false and the file loop ends.
                                // The table loop then stops, and the failure branch logs the error
                                // and records it.
                                if (ThreadHelper.oThreadedUI.Canceled)
                                {
                                    laReturn = false;
                                    break;
                                }

                                // If anything goes wrong during a patch being applied, roll back the transaction.
                                DbTransaction oTrans = oDbConn.BeginTransaction();

                                string filePath = RootDirectory + xmlFile;

                                // Each patch file gets its own transaction, so a failure rolls
                                // back only that file while earlier committed files stay applied.
                                ArrayList alFiles = new ArrayList();
                                alFiles.Add(filePath);

                                // Apply "standard" patches, i.e. patches that don't require applying to additional databases.
                                try
                                {
                                    // Any exception from the patch run is logged and turned into a
                                    // false result, so the rollback path below still runs.
                                    bApplyUpdateResult =
                                        myPostProcess.RunProcess(oDbConn, oTrans, alFiles, false, RootDirectory, oDB.DBPath);
                                }
                                catch (SolvaLin ex)
                                {
                                    bApplyUpdateResult = false;
                                    oAutoloaderLib.PostMessageToLogFile("An exception occurred during database patching: " +
                                        ex.ErrorDescription + "\n" + ex.StackTrace, "Autoloader.UpdateDatabase", true);
                                }
                                catch (Exception ex)
                                {
                                    bApplyUpdateResult = false;
                                    oAutoloaderLib.PostMessageToLogFile("An exception occurred during database patching: " +
                                        ex.Message + "\n" + ex.StackTrace, "Autoloader.UpdateDatabase", true);
                                }

                                if (bApplyUpdateResult)
                                {
                                    // Committing before recording the version means the stored
                                    // version only covers committed patches.
                                    oTrans.Commit();

                                    //increment version and update local DB with new version
                                    if (dbTable.GUID != System.Guid.Empty)
                                    {
                                        AddVersionRecord(dbTable.TableName, RootDirectory + oDB.DBPath, dbTable.GUID, dbTable.NewVersion, oDB);
                                    }
                                    else
                                    {
                                        int currentVersion = int.Parse(newVersion) + 1;

                                        oAutoloaderLib.UpdateLocalDBTableVersion(oDB.DBName, oDB.DBPath, dbTable.TableName, currentVersion, oDB);
                                        newVersion = currentVersion.ToString();
                                    }

                                    oAutoloaderLib.PostMessageToLogFile("SUCCESSFUL update of " + oDB.DBName + " - " + dbTable.TableName + " with " + filePath,
                                                                "Autoloader.UpdateDatabase", false);
                                }
                                else
                                {
                                    // A failed file is rolled back and the connection closed, then
                                    // the whole database is downloaded instead of patched.
                                    oTrans.Rollback();
                                    oDbConn.Close();

                                    oAutoloaderLib.PostMessageToLogFile("UNSUCCESSFUL update of " + oDB.DBName + " - " + dbTable.TableName + " with " + filePath,
                                                                "Autoloader.UpdateDatabase", false);
                                    // If update failed - download entire database.
                                    bApplyUpdateResult = false;
                                    oAutoloaderLib.PostMessageToLogFile("Attempting to download database " + oDB.DBName,
                                                                "Autoloader.UpdateDatabase", false);
                                    // A successful download leaves the file loop with
                                    // bApplyUpdateResult false, which stops the table loop.
                                    // Because laReturn stays true, the database is still treated
                                    // as updated below.
                                    if (GetDatabaseMdb(ThreadHelper, newWay, oDB.DBPath, oDB.DBVersion, false, string.Empty, oDB.ForCachePopulation, out ds))
                                    {
                                        UpdateDBIntegrationSubTables(ThreadHelper, newWay, oDB, oDB.ForCachePopulation);

                                        oAutoloaderLib.PostMessageToLogFile("SUCCESSFUL download of new database " + oDB.DBName +
                                                                            ".[Download Source: " + ds.ToString() + "]", "Autoloader.UpdateDatabase", false);
                                        break;
                                    }
                                    else
                                    {
                                        // A failed replacement download marks the whole run as
                                        // failed and keeps the first error message.
                                        laReturn = false;

                                        string logMessage = "UNSUCCESSFUL download of new database " + oDB.DBName + ".[Download Source: " + ds.ToString() + "]";
                                        m_sAutoloaderErrorMessage = m_sAutoloaderErrorMessage ?? logMessage;
                                        oAutoloaderLib.PostMessageToLogFile(logMessage, "Autoloader.UpdateDatabase", true);
                                        break;
                                    }
                                }
                            }
                            // Stops the remaining tables after a failed patch, a fallback download
                            // or a cancellation.
                            if (!bApplyUpdateResult || !laReturn)
                            { break; }
                        }
                        // On success the connection is closed, progress advances, the manifest
                        // entry for this database is updated and the update record is finished.
                        if (laReturn)
                        {
                            oDbConn.Close();
                            // Update progress bar
                            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);

                            // Update manifest entry
                            UpdateManifestNodeForDatabaseUpdate(oDB.DBName, manifestXmlPath, updateType);

                            updateRecord.PKVersion = Convert.ToInt32(oDB.DBVersion);

                            if (updateType.Equals(ZALDETIA.AutoloaderLib.Shared.NodeTypes.BrandedDatabases))
                            {
                                var brandedName = string.Empty;
                                if (oDB.DBName.Contains("."))
                                {
                                    brandedName = oDB.DBName.Substring(0, oDB.DBName.IndexOf("."));
                                }
                                updateRecord.RecordBrandProcessed(brandedName);
                            }

                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(updateRecord);
                        }
                        else
                        {
                            // A patch or download failure here ends processing of all remaining
                            // databases. This differs from the download branch, which moves on to
                            // the next database.
                            oAutoloaderLib.PostMessageToLogFile("UNSUCCESSFUL update or download of database " + oDB.DBName + ".",
                                                                "Autoloader.UpdateDatabase", true);

                            m_lAutoloaderUpdateRecords.RecordUpdateError(updateRecord, m_sAutoloaderErrorMessage);
                            // Some database patching went wrong - exit the main loop and return failure
                            break;
                        }
                    }
                }

                // Update manifest entry
                if (laReturn)
                {
                    // Retireved all databases and patches successfully.  Update manifest.
                    UpdateManifestNode(updateType);

                    // Update customer database(s) last update.
                    if (oAutoloaderLib.CustomDBUpdate && !RunningFromService)
                    {
                        // The custom database last-update time is stamped per machine ID or per
                        // user ID. It is written only after every database succeeded and only
                        // outside the service.
                        if (oAutoloaderLib.UseMachineIDForCustomDBUpdates)
                        {
                            oAutoloaderLib.DataAccessModule.SetCustomDBLastUpdateForMachine(m_gMachineID.ToString(), DateTime.Now, UpdateServer, SessionID);
                        }
                        else
                        {
                            oAutoloaderLib.DataAccessModule.SetCustomDBLastUpdate(this.UserID.ToString(), DateTime.Now, UpdateServer, SessionID);
                        }
                    }
                }
            }
            catch (SolvaLin ex)
            {
                // Exceptions raised anywhere in the loop mark the run as failed. They overwrite
                // the error message instead of keeping an earlier one.
                laReturn = false;
                m_sAutoloaderErrorMessage = "An exception occurred: " + ex.ErrorDescription;

                oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.UpdateDatabase", true);
            }
            catch (Exception ex)
            {
                laReturn = false;
                m_sAutoloaderErrorMessage = "An exception occurred: " + ex.Message + "\n" + ex.StackTrace;

                oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.UpdateDatabase", true);
            }
            finally
            {
                // Runs on every exit, including the early returns on cancellation, and closes a
                // connection that is still open.
                if (oDbConn != null && oDbConn.State != System.Data.ConnectionState.Closed)
                { oDbConn.Close(); }
                oDbConn = null;
                
                // Delete db integration files once we are done
                var dbInfo = new DirectoryInfo(RootDirectory + "\\DBIntegration");
                // Deletes the DBIntegration folder and everything under it, whether or not the
                // updates succeeded.
                if (dbInfo.Exists) {dbInfo.Delete(true);}
            }

            return laReturn;
        }
    }
}
