using System;
using System.IO;
using System.Xml;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using Xceed.Zip;
using Xceed.Compression;
using Xceed.FileSystem;
using IAutoloaderDataAccess;
using IAutoloaderProcess;
using ZALDETIA.Autoloader.Shared;
using ZALDETIA.AutoloaderLib.SharedClasses.UpdaterInterface;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Methods

        #region Public methods

        /// <summary>
        /// This function gets the currently installed brand versions i.e. application versions from the local database
        /// </summary>
        /// <param name="ConfiguratorType">Configurator type</param>
        /// <param name="PKVersion">PK version</param>
        /// <returns></returns>
        public BrandVersionList GetLocalBrandVersions(int ConfiguratorType, int PKVersion)
        {
            // Return list object
            BrandVersionList lBrands = new BrandVersionList();

            string sSQL;
            System.Data.Common.DbConnection conn = null;
            System.Data.Common.DbCommand Command;
            System.Data.Common.DbDataReader oDataReader = null;
            try
            {
                // Using DBFactory to get Database connection type.
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                // Returns every brand row stored for this configurator type and PK version. An
                // empty list means nothing is recorded for that pair, while null means the
                // connection or query failed.
                sSQL = "SELECT BrandID, BrandName FROM BrandVersions WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString();
                Command = DBFactory.GetCommand(m_eDataProviderType, sSQL, conn);
                Command.CommandType = CommandType.Text;
                oDataReader = Command.ExecuteReader();
                while (oDataReader.Read())
                {
                    BrandVersion oBrand = new BrandVersion();
                    // Each row is stamped with the ConfiguratorType and PKVersion it was asked
                    // for, because only BrandID and BrandName are selected. BrandPKVersion and
                    // PublishVersion are not read here and keep the BrandVersion defaults.
                    oBrand.BrandID = Convert.ToInt32(oDataReader["BrandID"]);
                    oBrand.BrandName = oDataReader["BrandName"].ToString();
                    oBrand.ConfiguratorType = ConfiguratorType;
                    oBrand.PKVersion = PKVersion;
                    lBrands.Add(oBrand);
                }
                // The reader is closed and set to null on the success path so the finally block
                // does not close it a second time.
                oDataReader.Close();
                oDataReader.Dispose();
                oDataReader = null;
            }
            catch
            {
                // Any failure in connecting, querying or converting a row gives null rather than a
                // partial list. The exception is dropped without being logged, so callers have to
                // check for null.
                lBrands = null;
            }

            finally
            {
                if (oDataReader != null)
                {
                    oDataReader.Close();
                    oDataReader.Dispose();
                }
                if (conn != null)
                {
                    // if the connection is open, close it
                    if (conn.State == ConnectionState.Open)
                    {
                        conn.Close();
                    }

                    // dispose of the connection object
                    conn.Dispose();
                }
            }

            return (lBrands);
        }

        /// <summary>
        /// This function updates the most recently installed brand versions in the local database
        /// </summary>
        /// <param name="lBrands">Brand Versions</param>
        /// <returns></returns>
        public bool UpdateLocalBrandVersions(BrandVersionList lBrands)
        {
            // if there are no brand versions to process, just return true, the table remains unchanged/empty
            if (lBrands == null || lBrands.Count == 0)
            {
                // A null or empty list returns before the delete, so the stored rows for that
                // configurator type and PK version stay as they were.
                return true;
            }

            string sSQL;
            System.Data.Common.DbConnection conn = null;
            System.Data.Common.DbCommand Command;
            System.Data.Common.DbDataAdapter dataAdapter;
            System.Data.DataSet ds;
            System.Data.DataRow dr;

            try
            {
                // Using DBFactory to get Database connection type.
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                // The delete and the insert run as separate statements with no transaction. If the
                // insert fails after the delete has gone through, this pair is left with no rows
                // and the method returns false.
                conn.Open();

                // Remove all previously installed brands from the local database
                DeleteFromBrandVersions(conn, lBrands.ConfiguratorType, lBrands.PKVersion);

                // This select returns no rows because the delete has just run. It only loads the
                // table schema, including keys, so new rows can be added and the command builder
                // can produce the INSERT.
                sSQL = "SELECT * FROM BrandVersions WHERE ConfiguratorType = " + lBrands.ConfiguratorType.ToString() + " AND PKVersion = " + lBrands.PKVersion.ToString();
                Command = DBFactory.GetCommand(m_eDataProviderType, sSQL, conn);
                Command.CommandType = CommandType.Text;
                dataAdapter = DBFactory.GetDataAdapter(m_eDataProviderType, Command);
                dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                // The returned builder is not kept. Creating it binds it to the adapter, and that
                // is what lets Update generate the insert command.
                DBFactory.GetCommandBuilder(m_eDataProviderType, dataAdapter);
                ds = new DataSet();

                dataAdapter.Fill(ds, "BrandVersions");

                // Update the local database Brand versions with the most recently installed brand versions

                foreach (BrandVersion oBrand in lBrands)
                {
                    // Add the new brand version record
                    dr = ds.Tables[0].NewRow();
                    // ConfiguratorType and PKVersion come from the list, not from each
                    // BrandVersion. Every row is therefore filed under the list's pair, whatever
                    // each item holds.
                    dr["ConfiguratorType"] = lBrands.ConfiguratorType;
                    dr["PKVersion"] = lBrands.PKVersion;
                    dr["BrandID"] = oBrand.BrandID;
                    dr["BrandPKVersion"] = oBrand.BrandPKVersion;
                    dr["BrandName"] = oBrand.BrandName;
                    dr["PublishVersion"] = oBrand.PublishVersion;
                    ds.Tables[0].Rows.Add(dr);
                }
                // Update the database 
                dataAdapter.Update(ds, "BrandVersions");

            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to update local database's BrandVersions table with latest product knowledge version: " + ex.Message, "AutoloaderLib.UpdateLocalBrandVersions");
                return false;
            }
            finally
            {
                // if the connection is open, close it
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }

            return true;

        }

        /// <summary>
        /// Replaces the whole SynchronizedPKBrandVersionInfo table with the entries given. The
        /// delete has no WHERE clause, so rows for every configurator type and PK version are
        /// removed first.
        /// </summary>
        public bool UpdateLocalSynchronizedPKBrandVersionInfo(SynchronizedPKBrandVersionInfoList TransPKInfo)
        {
            System.Data.Common.DbConnection conn = null;
            System.Data.Common.DbCommand Command, delCommand;
            string query;
            try
            {
                // Using DBFactory to get Database connection type.
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                // Remove all previously synchronized transformation info from the local database
                delCommand = DBFactory.GetCommand(
                    m_eDataProviderType,
                    "DELETE FROM SynchronizedPKBrandVersionInfo",
                    conn);

                delCommand.CommandType = CommandType.Text;
                // The delete runs before any insert, with no transaction. If an insert fails
                // partway, the table keeps only the entries written up to that point.
                delCommand.ExecuteNonQuery();

                // A null TransPKInfo throws here after the table has already been emptied. The
                // exception is caught, so the table stays empty and the method returns false.
                foreach (SynchronizedPKBrandVersionInfoEntry entry in TransPKInfo)
                {
                    // Add the new transformation info row
                    query = "INSERT INTO SynchronizedPKBrandVersionInfo VALUES (" +
                        entry.ConfiguratorType.ToString() + "," +
                        entry.PKVersion.ToString() + "," +
                        entry.BrandID.ToString() + "," +
                        (entry.IsTransformationRelease ? "1" : "0") + ",'" +
                        entry.DateReleased.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "')";
                    Command = DBFactory.GetCommand(m_eDataProviderType, query, conn);
                    Command.CommandType = CommandType.Text;
                    Command.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to update local database's SynchronizedPKBrandVersionInfo table with latest info: " + ex.Message, "AutoloaderLib.UpdateLocalSynchronizedPKBrandVersionInfo");
                return false;
            }
            finally
            {
                // if the connection is open, close it
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }

            return true;
        }

        /// <summary>
        /// Removes every BrandVersions row for one configurator type and PK version. It runs on a
        /// connection the caller has already opened and leaves it open.
        /// </summary>
        private void DeleteFromBrandVersions(System.Data.Common.DbConnection conn, int iConfiguratorType, int PKVersion)
        {
            System.Data.Common.DbCommand Command = DBFactory.GetCommand(m_eDataProviderType, "DELETE FROM BrandVersions WHERE ConfiguratorType = " +
            iConfiguratorType.ToString() + " and PKVersion = " + PKVersion.ToString(), conn);
            Command.ExecuteNonQuery();
        }

        /// <summary>
        /// The configurator type for the delete comes from ConfiguratorID, while each inserted row
        /// takes its own ConfiguratorType and PKVersion from the dependency. Rows whose values
        /// differ from the deleted pair are not cleared by a later call with the same PKVersion.
        /// </summary>
        public bool UpdatePKDependencies(PKDependencyList PKDependencies, int PKVersion)
        {
            System.Data.Common.DbConnection conn = null;
            bool bReturn = true;

            try
            {
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                int iConfiguratorType = GetConfiguratorType(ConfiguratorID);
                // The delete runs even when the list is null or empty. Passing no dependencies
                // therefore clears the stored ones for this PK version.
                DeletePKDependencies(conn, iConfiguratorType, PKVersion);

                if(PKDependencies != null && PKDependencies.Count > 0)
                {
                    // "WHERE 1 = 0" never matches a row, so Fill loads only the schema. The
                    // adapter then inserts just the new rows.
                    System.Data.Common.DbCommand Command = DBFactory.GetCommand(m_eDataProviderType, "Select * FROM PKDependencies WHERE 1 = 0", conn);
                    Command.CommandType = CommandType.Text;
                    System.Data.Common.DbDataAdapter dataAdapter = DBFactory.GetDataAdapter(m_eDataProviderType, Command);
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    DBFactory.GetCommandBuilder(m_eDataProviderType, dataAdapter);

                    DataSet ds = new DataSet();
                    dataAdapter.Fill(ds, "PKDependencies");

                    // Add the new dependency records
                    foreach (PKDependency dependency in PKDependencies)
                    {
                        System.Data.DataRow dataRow = ds.Tables[0].NewRow();
                        dataRow["ConfiguratorType"] = dependency.ConfiguratorType;
                        dataRow["PKVersion"] = dependency.PKVersion;
                        dataRow["BrandID"] = dependency.BrandID;
                        dataRow["PKDependency"] = dependency.PKDependentOn;
                        ds.Tables[0].Rows.Add(dataRow);
                    }

                    // This count equals the number of dependencies added, since the table starts
                    // empty.
                    if (ds.Tables[0].Rows.Count > 0) // skip update to DB if nothing has been added to the dataset
                        dataAdapter.Update(ds, "PKDependencies");
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to update local database's PKDependencies table with latest data: " + ex.Message, "AutoloaderLib.UpdatePKDependencies");
                bReturn = false;
            }
            finally
            {
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Every row is stamped with the configurator type from ConfiguratorID and the PKVersion
        /// argument. This matches the pair that was deleted, unlike UpdatePKDependencies.
        /// </summary>
        public bool UpdateBrandLevelDependencies(BrandLevelDependencyList brandDependencies, int PKVersion)
        {
            System.Data.Common.DbConnection conn = null;
            bool bReturn = true;

            try
            {
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                int iConfiguratorType = GetConfiguratorType(ConfiguratorID);
                // Runs before the null check, so an empty or null list clears the stored
                // brand-level dependencies for this PK version.
                DeleteBrandDependencies(conn, iConfiguratorType, PKVersion);

                if (brandDependencies != null && brandDependencies.Count > 0)
                {
                    System.Data.Common.DbCommand Command = DBFactory.GetCommand(m_eDataProviderType,
                        "Select * FROM PKBrandLevelDependencies WHERE 1 = 0", conn);
                    Command.CommandType = CommandType.Text;
                    System.Data.Common.DbDataAdapter dataAdapter = DBFactory.GetDataAdapter(m_eDataProviderType, Command);
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    DBFactory.GetCommandBuilder(m_eDataProviderType, dataAdapter);

                    DataSet ds = new DataSet();
                    dataAdapter.Fill(ds, "PKBrandLevelDependencies");

                    // Add the new dependency records
                    foreach (BrandLevelDependency dependency in brandDependencies)
                    {
                        System.Data.DataRow dataRow = ds.Tables[0].NewRow();
                        dataRow["ConfiguratorType"] = iConfiguratorType;
                        dataRow["PKVersion"] = PKVersion;
                        dataRow["ReferencingBrandID"] = dependency.ReferencingBrandID;
                        dataRow["ReferencedBrandID"] = dependency.ReferencedBrandID;
                        ds.Tables[0].Rows.Add(dataRow);
                    }

                    if (ds.Tables[0].Rows.Count > 0) // skip update to DB if nothing has been added to the dataset
                        dataAdapter.Update(ds, "PKBrandLevelDependencies");
                }
            }
            catch (Exception ex)
            {
                // The source label names UpdateBrandDependencies rather than this method's name.
                // Search logs by that label.
                oLogUtil.PostMessage("Failed to update local database's PKBrandLevelDependencies table with latest data: " + ex.Message, "AutoloaderLib.UpdateBrandDependencies");
                bReturn = false;
            }
            finally
            {
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }

            return bReturn;
        }

        private void DeletePKDependencies(System.Data.Common.DbConnection DbConn, int ConfiguratorType, int PKVersion)
        {
            // Deletes PK dependencies for a specific configurator type and PK version.
            System.Data.Common.DbCommand Deletecommand = DBFactory.GetCommand(m_eDataProviderType,"DELETE FROM PKDependencies WHERE ConfiguratorType = " +
                ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString() + "", DbConn);
            Deletecommand.ExecuteNonQuery();
        }

        private void DeleteBrandDependencies(System.Data.Common.DbConnection DbConn, int ConfiguratorType, int PKVersion)
        {
            // Deletes brand level dependencies for a specific configurator type and PK version.
            System.Data.Common.DbCommand Deletecommand = DBFactory.GetCommand(m_eDataProviderType, "DELETE FROM PKBrandLevelDependencies WHERE ConfiguratorType = " +
                ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString() + "", DbConn);
            Deletecommand.ExecuteNonQuery();
        }

        /// <summary>
        /// This function processes the pk delete file and removes the pk versions indicated within.
        /// </summary>
        /// <param name="file">Pk Delete file - expecting a carriage return delimited file</param>
        /// <returns></returns>
        private bool ProcessPKDeleteFile(string file)
        {
            bool procSuccess = false;

            try
            {
                List<int> PKVersionsToDelete = ConvertPKDeleteFileToInts(file);
                foreach (int pkVersion in PKVersionsToDelete)
                {
                    // Versions not installed locally are skipped without a message, so listing the
                    // same version twice or listing an unknown one is harmless.
                    if (PKVersionExists(ConfiguratorID, pkVersion))
                    {
                        DeletePK(ConfiguratorID, pkVersion, GetWorkingPath(ConfiguratorID, pkVersion));
                        PostMessageToLogFile("PK version " + pkVersion.ToString() + " has been deleted.", "ProcessPKDeleteFile");
                    }
                }

                procSuccess = true;
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Error deleting PK versions : " + ex.Message + Environment.NewLine + ex.StackTrace, ex.Source);
            }

            return procSuccess;
        }

        /// <summary>
        /// Reads one integer per non-blank line after trimming. Example: lines "12", "", " 15 "
        /// give [12, 15]. A line that is not an integer throws FormatException, and the caller
        /// catches it.
        /// </summary>
        private List<int> ConvertPKDeleteFileToInts(string file)
        {
            List<int> result = new List<int>();

            StreamReader sReader = new StreamReader(file);
            while (!sReader.EndOfStream)
            {
                string line = sReader.ReadLine().Trim();
                if (line.Length > 0)
                    result.Add(int.Parse(line));
            }
            // Close is skipped if int.Parse throws, so the file handle stays open until the reader
            // is finalized.
            sReader.Close();

            return (result);
        }

        /// <summary>
        /// This function compares the local manifest to the specified server manifest.
        /// </summary>
        /// <param name="localManifest">Local Manifest file</param>
        /// <param name="remoteManifest">Remote Manifest file</param>
        /// <returns></returns>
        public string CompareManifests(string localManifest, string remoteManifest, string RootDirectory)
        {
            return CompareManifests(localManifest, remoteManifest, RootDirectory, false);
        }

        /// <summary>
        /// This function compares the local manifest to the specified server manifest.
        /// </summary>
        /// <param name="localManifest">Local Manifest file</param>
        /// <param name="remoteManifest">Remote Manifest file</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <param name="skipAutoloaderUpdater">Do not include autoloader in download manifest</param>
        /// <returns></returns>
        public string CompareManifests(string localManifest, string remoteManifest, string RootDirectory, bool skipAuoloaderUpdater)
        {
            // This overload always uses the single-manifest paths and CreateAutolaoderManifest,
            // not the SCCM or cache-aware flow below.
            ArrayList arrFileList;

            //Get Autoloader files from DLL - Get updated files and delete files
            GetAutoloaderFiles();

            //Get our list of files to update based on the Local and Remote manifest files
            arrFileList = CompareIndividualManifest(localManifest, remoteManifest, RootDirectory);

            //Cast from ArrayList to FileStruct List to compare filenames
            int i;
            FileStruct fFile;
            ArrayList arrFileList2 = new ArrayList();
            for (i = 0; i < arrFileList.Count; i++)
            {
                // Empty base paths fall back to CENTERPOINT_BASE_PATH, unlike CompareAllManifests,
                // which uses each application's BasePath.
                fFile = (FileStruct)arrFileList[i]; ;
                //Make Basepath default to "Centerpoint\" if not already set.
                if (fFile.BasePath == null || fFile.BasePath.Length == 0)
                {
                    fFile.BasePath = CENTERPOINT_BASE_PATH;
                }
                arrFileList2.Add(fFile);
            }

            //Create our new manifest from the File List
            string newManifest = CreateAutolaoderManifest(remoteManifest, arrFileList2, skipAuoloaderUpdater);
            return newManifest;
        }

        /// <summary>
        /// This function compares the local manifest to the Application Manifests and generates 
        /// the Autoloader Manifest which tells Autoloader what to download from the remote server
        /// </summary>
        /// <param name="localManifest">Local Manifest File</param>
        /// <param name="xmlApplications">Server Manifests File</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <param name="skipAuoloaderUpdater">Do not include autoloader in download manifest</param>
        /// <returns></returns>
        public string CompareAllManifests(string localManifest, string xmlApplications, string RootDirectory, bool skipAuoloaderUpdater)
        {
            // The skipAuoloaderUpdater argument is passed on, and PK files are never skipped.
            return CompareAllManifests(localManifest, xmlApplications, RootDirectory, skipAuoloaderUpdater, false);
        }

        /// <summary>
        /// This function compares the local manifest to the Application Manifests and generates 
        /// the Autoloader Manifest which tells Autoloader what to download from the remote server
        /// </summary>
        /// <param name="localManifest">Local Manifest File</param>
        /// <param name="xmlApplications">Server Manifests File</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <param name="skipAuoloaderUpdater">Do not include autoloader in download manifest</param>
        /// <param name="skipPKUpdater">Do not include PK files in download manifest</param>
        /// <returns></returns>
        public string CompareAllManifests(string localManifest, string xmlApplications, string RootDirectory, bool skipAuoloaderUpdater, bool skipPKUpdate)
        {
            string newManifest = "";
            string autoloaderManifest = "";
            ApplicationList appList = new ApplicationList();

            appList.LoadSerialization(xmlApplications);

            //Get Autoloader files from DLL - Get updated files and delete files
            GetAutoloaderFiles();

            ArrayList autoloaderFileList = new ArrayList();
            for (int i = 0; i < appList.Count; i++)
            {
                clsApplication remoteManifest = appList[i];
                // An application is compared only if its install file exists under RootDirectory.
                // Applications that are not installed add no files.
                FileInfo foundFile = new FileInfo(RootDirectory + "\\" + remoteManifest.InstallName);
                if (foundFile.Exists)
                {
                    //Compare manifests and get our list of files to update
                    ArrayList arrFileList = CompareIndividualManifest(localManifest, remoteManifest.ManifestFile, RootDirectory);
                    //Cast from ArrayList to FileStruct List to compare filenames
                    int i2;
                    FileStruct fFile;
                    for (i2 = 0; i2 < arrFileList.Count; i2++)
                    {
                        fFile = (FileStruct)arrFileList[i2]; ;
                        //Make Basepath default to app base path if not already set.
                        if (fFile.BasePath == null || fFile.BasePath.Length == 0)
                        {
                            fFile.BasePath = remoteManifest.BasePath;
                        }
                        // This overload does not remove duplicate file names, so a file listed by
                        // two applications appears twice in the file list.
                        autoloaderFileList.Add(fFile);
                    }

                    string applicationName = "";
                    GetApplicationName(ref applicationName, remoteManifest.ID);

                    // The autoloader manifest is taken from the application whose manifest name
                    // and looked-up name both equal CENTERPOINT_APP. If none matches, an empty
                    // string is passed on.
                    if (remoteManifest.Name.ToUpper() == CENTERPOINT_APP && applicationName.ToUpper() == CENTERPOINT_APP)
                    {
                        autoloaderManifest = remoteManifest.ManifestFile;
                    }
                }
            }

            newManifest = CreateAutolaoderManifest(autoloaderManifest, autoloaderFileList, skipAuoloaderUpdater, skipPKUpdate);
            return newManifest;
        }

        /// <summary>
        /// This function compares the current manifest on the Local Machine with the Generated Server Manifest and return a 
        /// list of files to update or download
        /// </summary>
        /// <param name="localmanifest">LocalManifest File</param>
        /// <param name="remoteManifest">Server Manifests File</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <returns></returns>
        public ArrayList CompareIndividualManifest(string localManifest, string remoteManifest, string RootDirectory)
        {
            clsApplication manifest = new clsApplication();
            manifest.ManifestFile = remoteManifest;
            string ErrorMessages = string.Empty;
            AutoloaderSectionsThatCanFail FailedSections = AutoloaderSectionsThatCanFail.None;
            // The error text and failed-section flags collected here are discarded. Only the file
            // list reaches the caller.
            return CompareIndividualManifest(localManifest, manifest, RootDirectory, ref ErrorMessages, ref FailedSections);
        }

        /// <summary>
        /// This function compares the local manifest to the Application Manifests and generates 
        /// the Autoloader Manifest which tells Autoloader what to download from the remote server
        /// </summary>
        /// <param name="xmlApplications">Server Manifests File</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <returns></returns>
        public string CompareAllManifests(string xmlApplications, string RootDirectory)
        {
            bool downloadsAvailable;
            AutoloaderSectionsThatCanFail FailedSections = AutoloaderSectionsThatCanFail.None;
            string ErrorMessages = string.Empty;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors = null;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords = null;
            return CompareAllManifests(xmlApplications, RootDirectory, SkipAutoloader, false, null, out downloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);
        }

        /// <summary>
        /// This function compares the local manifest to the Application Manifests and generates 
        /// the Autoloader Manifest which tells Autoloader what to download from the remote server
        /// </summary>
        /// <param name="xmlApplications">Server Manifests File</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <param name="skipAutoloaderUpdater">Do not include autoloader in download manifest</param>
        /// <param name="skipPKUpdate">Do not include PK files in download manifest</param>
        /// <returns></returns>
        public string CompareAllManifests(string xmlApplications, string RootDirectory, bool skipAutoloaderUpdater, bool skipPKUpdate)
        {
            bool downloadsAvailable;
            AutoloaderSectionsThatCanFail FailedSections = AutoloaderSectionsThatCanFail.None;
            string ErrorMessages = string.Empty;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors = null;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords = null;
            return CompareAllManifests(xmlApplications, RootDirectory, skipAutoloaderUpdater, skipPKUpdate, null, out downloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);
        }

        public string CompareAllManifests(string xmlApplications, string RootDirectory, bool skipAutoloaderUpdater, bool skipPKUpdate, out bool DownloadsAvailable)
        {
            AutoloaderSectionsThatCanFail FailedSections = AutoloaderSectionsThatCanFail.None;
            string ErrorMessages = string.Empty;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors = null;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords = null;
            return CompareAllManifests(xmlApplications, RootDirectory, skipAutoloaderUpdater, skipPKUpdate, null, out DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);
        }

        public string CompareAllManifests(string xmlApplications, string RootDirectory, bool skipAutoloaderUpdater, bool skipPKUpdate, AutoloaderLib oAutoloaderLib, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            bool downloadsAvailable;
            return CompareAllManifests(xmlApplications, RootDirectory, skipAutoloaderUpdater, skipPKUpdate, oAutoloaderLib, out downloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);
        }

        public string CompareAllManifests(string xmlApplications, string RootDirectory, bool skipAutoloaderUpdater, bool skipPKUpdate, out bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections)
        {
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors = null;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords = null;
            return CompareAllManifests(xmlApplications, RootDirectory, skipAutoloaderUpdater, skipPKUpdate, null, out DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);
        }

        /// <summary>
        /// This function compares the local manifest to the Application Manifests and generates 
        /// the Autoloader Manifest which tells Autoloader what to download from the remote server
        /// </summary>
        /// <param name="xmlApplications">Server Manifests File</param>
        /// <param name="RootDirectory">Root Directory on Local Machine</param>
        /// <param name="skipAutoloaderUpdater">Do not include autoloader in download manifest</param>
        /// <param name="skipPKUpdate">Do not include PK files in download manifest</param>
        /// <returns></returns>
        public string CompareAllManifests(string xmlApplications, string RootDirectory, bool skipAutoloaderUpdater, bool skipPKUpdate, AutoloaderLib oAutoloaderLib, out bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors, ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            DownloadsAvailable = false;

            string newManifest = "";
            string autoloaderManifest = "";
            string localManifestFile = "";
            string localManifestFilePath = "";
            if (m_WriteManifestDebugXmlFiles)
            {
                // this is needed for debugging where to save the partial matched files text file
                localManifestFilePath = typeof(AutoloaderLib).Assembly.Location;
                // The folder is the directory holding this assembly. Debug XML files are written
                // there, for example Debug<AppName>LocalManifest.xml with spaces removed from the
                // name.
                localManifestFilePath = localManifestFilePath.Substring(0, localManifestFilePath.LastIndexOf("\\"));
            }
            ApplicationList appList = new ApplicationList();

            appList.LoadSerialization(xmlApplications);

            //Get Autoloader files from DLL - Get updated files and delete files
            GetAutoloaderFiles();

            // get the install localizations i.e., EN-US
            m_alLocalizations = GetInstalledLocalizations();

            // determine whether SCCM is being used
            if (UseSCCM)
            {
                // UserID must parse as a Guid or this throws. It is reformatted to Guid's default
                // string form before being sent to the server.
                Guid userId = new Guid(UserID);
                string sXmlSettings = m_oDataAccessModule.GetUserSettings(UpdateServer, SessionID, userId.ToString());
                UserSettings = ZALDETIA.AutoloaderLib.SharedClasses.UserSettings.LoadSerialization(sXmlSettings);
                if (UserSettings.UseSCCM != null)
                    UseSCCM = UserSettings.UseSCCM.Value;
            }

            if (UseSCCM)
            {
                oLogUtil.PostMessage("SCCM is being used for application file updates", "AutoloaderLib.CompareAllManifests");
                List<string> sccmExceptions = new List<string>();
                if (SccmExceptionFiles != null && SccmExceptionFiles.Count > 0)
                    sccmExceptions.AddRange(SccmExceptionFiles);
                if (SccmExceptionFilePatterns != null && SccmExceptionFilePatterns.Count > 0)
                    sccmExceptions.AddRange(SccmExceptionFilePatterns);
                string exceptions = string.Empty;
                foreach (string s in sccmExceptions)
                    exceptions = string.IsNullOrEmpty(exceptions) ? s : exceptions + ", " + s;
                if (!string.IsNullOrEmpty(exceptions))
                    oLogUtil.PostMessage("The following files are exceptions to SCCM: " + exceptions, "AutoloaderLib.CompareAllManifests");
            }

            Hashtable hashFileNames = new Hashtable();
            bool bAutoloaderUpdateFound = false;

            ArrayList autoloaderFileList = new ArrayList();
            for (int i = 0; i < appList.Count; i++)
            {
                clsApplication remoteManifest = appList[i];
                FileInfo foundFile = new FileInfo(RootDirectory + "\\" + remoteManifest.InstallName);
                if (foundFile.Exists)
                {
                    // grab the local for each application as an archive may have been brought in and some files deleted
                    localManifestFile = GenerateLocalManifest(RootDirectory, remoteManifest.ManifestFile);
                    if (m_WriteManifestDebugXmlFiles)
                    {
                        //write the local manifests to file
                        try
                        {
                            using (System.IO.StreamWriter localDebugFile = new System.IO.StreamWriter(localManifestFilePath + @"\Debug" + remoteManifest.Name.Trim().Replace(" ", "") + "LocalManifest.xml", false))
                            {
                                localDebugFile.Write(localManifestFile);
                            }
                            //write the remote manifests to file
                            using (System.IO.StreamWriter serverApplicationManifestDebugFile = new System.IO.StreamWriter(localManifestFilePath + @"\Debug" + remoteManifest.Name.Trim().Replace(" ", "") + "ServerManifest.xml", false))
                            {
                                serverApplicationManifestDebugFile.Write(remoteManifest.ManifestFile);
                            }
                        }
                        catch
                        {

                        }
                    }
                    //Compare manifests and get the list of files to download
                    ArrayList arrFileList = CompareIndividualManifest(localManifestFile, remoteManifest, RootDirectory, ref DownloadsAvailable, skipAutoloaderUpdater || UseSCCM, ref bAutoloaderUpdateFound,
                        ref ErrorMessages, ref FailedSections, m_oCacheRole == CacheRoles.UpdateFromCacheOnly && !this.UseSCCM, ref cacheValidationErrors);
                    // Once an autoloader self-update is needed, the loop stops. The rest of the
                    // applications are not compared, and the result becomes the autoloader-update
                    // manifest alone.
                    if (bAutoloaderUpdateFound)
                        break;

                    //Cast from ArrayList to FileStruct List to compare filenames
                    for (int i2 = 0; i2 < arrFileList.Count; i2++)
                    {
                        FileStruct fFile = (FileStruct)arrFileList[i2]; ;
                        // The first application to list a file name, compared ignoring case, wins.
                        // Later duplicates, including their base paths, are dropped.
                        if (!hashFileNames.ContainsKey(fFile.FileName.ToLower()))
                        {
                            //Make sure Basepath is not empty
                            if (fFile.BasePath == null || fFile.BasePath.Length == 0)
                            {
                                fFile.BasePath = remoteManifest.BasePath;
                            }
                            autoloaderFileList.Add(fFile);
                            hashFileNames.Add(fFile.FileName.ToLower(), null);
                        }
                    }

                }

                // This runs even for applications that are not installed, so the autoloader
                // manifest and the backup flag can come from a CenterPoint entry with no install
                // file.
                string applicationName = "";
                GetApplicationName(ref applicationName, remoteManifest.ID);

                if (remoteManifest.Name.ToUpper() == CENTERPOINT_APP && applicationName.ToUpper() == CENTERPOINT_APP)
                {
                    autoloaderManifest = remoteManifest.ManifestFile;
                    // With more than one CenterPoint match, the last one in the list sets both the
                    // manifest and the backup flag.
                    m_bIsBackupCreateEnabled = GetValueFromManifestFile(remoteManifest.ManifestFile);
                }
            }

            // When the loop broke early, autoloaderFileList and autoloaderManifest are partial and
            // are not used.
            if(bAutoloaderUpdateFound)
                newManifest = CreateManifestForAutoloaderUpdates();
            else
            {
                //Create our new manifest from the File List
                newManifest = CreateAutoloaderManifest(autoloaderManifest, autoloaderFileList, skipAutoloaderUpdater || UseSCCM, skipPKUpdate, oAutoloaderLib, ref DownloadsAvailable, 
                    ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);

                if (m_WriteManifestDebugXmlFiles)
                {
                    //write the autoloader manifests to file
                    StreamWriter sw = null;
                    try
                    {
                        sw = new StreamWriter(localManifestFilePath + @"\DebugAutoloaderManifest.xml", false);
                        sw.Write(newManifest);
                    }
                    catch //if the file is write restricted, dont crash
                    {

                    }
                    finally
                    {
                        if (sw != null)
                        {
                            sw.Close();
                            sw.Dispose();
                        }
                    }
                }
            }
            return newManifest;
        }

        /// <summary>
        /// Returns true only when a CreateClientBackup child of the root has the text "true",
        /// compared ignoring case. If the element is missing, the result is false. Invalid XML
        /// throws.
        /// </summary>
        public bool GetValueFromManifestFile( string xmlManifest)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlManifest);
            XmlNode root = doc.DocumentElement;

            if (root.SelectSingleNode("CreateClientBackup") == null)
                return false;

            return root.SelectSingleNode("CreateClientBackup").InnerText.ToLower() == "true";
        }


        /// <summary>
        /// Maps each file name, lowercased, to its version attribute from the local manifest XML.
        /// The first entry wins on duplicates, entries with no name are skipped, and a missing
        /// version maps to "". An empty or null manifest gives an empty table.
        /// </summary>
        private Hashtable LocalManifestFilesToVersions(string localManifest)
        {
            Hashtable result = new Hashtable();

            if (!String.IsNullOrEmpty(localManifest))
            {
                XmlTextReader reader = null;
                string fileName = "";
                string version = "";

                try
                {
                    // The string is parsed as XML content, not opened as a path, because the
                    // XmlNodeType.Document constructor reads the fragment text.
                    reader = new XmlTextReader(localManifest, XmlNodeType.Document, null);
                    while (reader.Read())
                    {
                        // parse out the latest version of the file
                        if (reader.NodeType == XmlNodeType.Element)
                        {
                            if (reader.Name == "file")
                            {
                                fileName = "";
                                version = "";
                                if (reader.MoveToAttribute("name"))
                                    fileName = reader.Value;
                                if (fileName != null && fileName.Length != 0)
                                {
                                    if (reader.MoveToAttribute("version"))
                                        version = reader.Value;
                                    if (!result.ContainsKey(fileName.ToLower()))
                                        result.Add(fileName.ToLower(), version);
                                }
                            }
                        }
                    }
                }
                finally
                {
                    if (reader != null)
                        reader.Close();
                }
            }

            return (result);
        }

        #endregion
        #region Private Methods

        /// <summary>
        /// The same variable is passed for both downloadsAvailable and autoloaderUpdatesNeeded, so
        /// either flag being set is seen through both. Self-update is not skipped here.
        /// </summary>
        public ArrayList CompareIndividualManifest(string localManifest, clsApplication RemoteManifest, string RootDirectory, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections)
        {
            bool downloadsAvailable = false;
            return CompareIndividualManifest(localManifest, RemoteManifest, RootDirectory, ref downloadsAvailable, false, ref downloadsAvailable, ref ErrorMessages, ref FailedSections, m_oCacheRole == CacheRoles.UpdateFromCacheOnly);
        }

        /// <summary>
        /// This function compares the current manifest on the Local Machine with the Generated Server Manifest and return a 
        /// list of files to update or download
        /// </summary>
        /// <param name="localManifest">LocalManifest File</param>
        /// <param name="remoteManifest">Server Manifest</param>
        /// <param name="rootDirectory">Root Directory on Local Machine</param>
        /// <returns></returns>
        private ArrayList CompareIndividualManifest(string localManifest, clsApplication remoteManifest, string rootDirectory, 
            ref bool downloadsAvailable, bool skipAutoloaderUpdater, ref bool autoloaderUpdatesNeeded, ref string errorMessages, ref AutoloaderSectionsThatCanFail failedSections, bool updateFromCacheOnly)
        {
            // The cache validation errors gathered by the inner call are dropped, and callers of
            // this overload never see them.
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList out_cacheValidationErrors = null;
            return CompareIndividualManifest(localManifest, remoteManifest, rootDirectory, ref downloadsAvailable, skipAutoloaderUpdater, ref autoloaderUpdatesNeeded, ref errorMessages, ref failedSections, updateFromCacheOnly, ref out_cacheValidationErrors);
        }
        #endregion
        #endregion
    }
}
