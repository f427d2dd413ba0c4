using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlServerCe;
using System.Xml;
using System.Xml.XPath;
using System.IO;
using ADODB;
using ADOX;
using System.Diagnostics;
using System.Text;
using System.Runtime.InteropServices;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Pulls information from Centerpoint
	/// </summary>
	public partial class AutoloaderLib
	{
        /// <summary>
        /// this method will apply db to a PK base directory
        ///   1. creates a symbolic link from the pkBaseDir to the previous PK version contents OR copies the prior
        ///      PK version contents locally to the input PK version (if patching)
        ///   2. if patching, apply the patches and remove the patch directory
        /// </summary>
        /// <param name="PKVersion">this pk is the version we're moving to</param>
        /// <param name="WorkingPath">typically of the form pkxxxx, where xxxx is the pk version #</param>
        /// <param name="sBrandName">name of Paradigm Plus brand being processed within a single PK; empty in all other cases</param>
        /// <param name="iBrandID">brand ID of Paradigm Plus brand being processed within a single PK; set to zero in all other cases</param>
        /// <param name="PreviousBrandVersion"></param>
        /// <param name="brandPKVersion">pk version of the brand required by the Configurator</param>
        /// <returns>true on success; false on failure</returns>   
        public bool PerformParadigmPlusLocalDatabaseProcessing(int PKVersion, string WorkingPath, string sBrandName, int iBrandID, int PreviousBrandVersion, int brandPKVersion, DateTime ReleaseDate)
        {
            bool bSuccess = true;
            string sBrandClause = string.Empty;
            string sBrandInfo = string.Empty;

            // The brand becomes a subfolder. For example, root C:\PK, working path pk1234, PK 1234
            // and brand Acme give C:\PK\pk1234\pk1234\Acme.
            if (!string.IsNullOrEmpty(sBrandName) && !sBrandName.StartsWith("\\"))
            {
                sBrandClause = "\\" + sBrandName;
                sBrandInfo = " using brand " + sBrandName;
            }

            string sLocalDatabaseName = string.Empty;
            bool bSymbolicLinkCreated = false;
            string sNewPKDirectory = string.Empty;


            try
            {

                sNewPKDirectory = this.RootDirectory + "\\" + WorkingPath + "\\pk" + PKVersion.ToString() + sBrandClause;
                // A Patches folder is the only sign of a patch. It forces the copy path below, and
                // it is deleted only after every patch applies. After a failed run it is still
                // there, so the next run copies the source database over the half-patched one and
                // patches again.
                bool bPatchingPK = Directory.Exists(sNewPKDirectory + "\\Patches");

                // if not patching PK and ParadigmPlus.mdb or ParadigmPlus.db3 exists in the versioned path then we assume that there
                // is no need to copy nor patch the local database, this will be true for a support only PK, or a PK that did
                // not have any database changes
                if (bPatchingPK == false)
                {
                    // With both files present .mdb wins, as it does for the source below.
                    if (File.Exists(sNewPKDirectory + "\\ParadigmPlus.mdb"))
                    {
                        sLocalDatabaseName = "ParadigmPlus.mdb";
                    }
                    else if (File.Exists(sNewPKDirectory + "\\ParadigmPlus.db3"))
                    {
                        sLocalDatabaseName = "ParadigmPlus.db3";
                    }

                    if (string.IsNullOrEmpty(sLocalDatabaseName) == false)
                    {
                        oLogUtil.PostMessage("No patching or database copying required for PK " + PKVersion.ToString() + sBrandInfo, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", false);
                        // The finally block still runs after this return, so the existing database
                        // and PKInfo.dat get the release date as their creation and write times.
                        return true;
                    }
                }

                // A previous brand version of zero makes this look up the nearest lower PK in the
                // catalogue.
                int iSourcePKVersion = GetActualSourcePKVersion(PreviousBrandVersion, PKVersion, iBrandID);
                string sPreviousPKDirectory = this.RootDirectory + "\\" + WorkingPath + "\\pk" + iSourcePKVersion.ToString() + sBrandClause;

                // if this is an upgrade or if we ignore symbolic links we need to copy the prior PK version locally to the new version intentionally
                // or if this is a patch we need to copy the prior PK version locally to the new version as a prerequisite for patching
                bool bUpgradePK = ((Environment.OSVersion.Version.Major < 6) ||
                                  string.IsNullOrEmpty(sBrandName) ||
                                   (brandPKVersion == PKVersion) ||
                                   (bPatchingPK == true));


                // A copy is made instead of a link when the OS major version is below 6 (symbolic
                // links need Windows Vista or later), when no brand is given, when the brand's
                // required PK is this PK, or when patching. A link is tried only in the remaining
                // case.
                string sProcessStep;
                if (bPatchingPK)
                {
                    sProcessStep = "Patching PK " + PKVersion.ToString() + sBrandInfo + " from PK " + iSourcePKVersion.ToString();
                }
                else if (!bUpgradePK)
                {
                    sProcessStep = "Begin create symbolic link of PK " + PKVersion.ToString() + sBrandInfo + " from PK " + iSourcePKVersion.ToString();
                }
                else
                {
                    sProcessStep = "Copy local database for PK " + PKVersion.ToString() + sBrandInfo + " from PK " + iSourcePKVersion.ToString();
                }
                oLogUtil.PostMessage(sProcessStep, "AutoloaderLib.ApplyDBPatches", false);

                // determine if source location has a local paradigm plus access or sql ce db
                bool bPD3Version = false;
                // The format is taken from the source directory and replaces any name found above;
                // .mdb wins if both files exist. bPD3Version is true only for the .db3 file and is
                // passed on to DBPatch.
                if (File.Exists(sPreviousPKDirectory + "\\ParadigmPlus.mdb"))
                {
                    sLocalDatabaseName = "ParadigmPlus.mdb";
                    bPD3Version = false;
                }
                else if (File.Exists(sPreviousPKDirectory + "\\ParadigmPlus.db3"))
                {
                    sLocalDatabaseName = "ParadigmPlus.db3";
                    bPD3Version = true;
                }
                else
                {

                    // Returning true lets the download go on without a local database.
                    // sLocalDatabaseName is still empty here on both paths, so the finally block
                    // stamps nothing.
                    oLogUtil.PostMessage("Cannot locate source local database for pk " + iSourcePKVersion.ToString() + sBrandInfo + " in " + sPreviousPKDirectory, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", true);
                    oLogUtil.PostMessage("Continuing with PK download. This PK may need to be redownloaded in the future.", "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", false);
                    return true;
                }

                // create Symbolic Link
                if (bUpgradePK == false)
                {
                    bSymbolicLinkCreated = CreateSymbolicLink(sNewPKDirectory, sPreviousPKDirectory, 1);

                    // if Symbolic Link failed then copy
                    bUpgradePK = (bSymbolicLinkCreated == false);
                    // On failure bUpgradePK is now true, so the database is copied instead.
                    if (bSymbolicLinkCreated == false)
                    {
                        // Read straight after the failed call, before the logging below can make
                        // other calls that replace the last error.
                        int rc = Marshal.GetLastWin32Error();
                        oLogUtil.PostMessage("The symbolic link could not be created from " + sNewPKDirectory + " to " + sPreviousPKDirectory, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", false);
                        oLogUtil.PostMessage("Create Symbolic Link returned with error code: " + rc.ToString(), "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", false);
                        oLogUtil.PostMessage("Copy local database for PK " + PKVersion.ToString() + sBrandInfo + " from PK " + iSourcePKVersion.ToString(), "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", false);
                    }
                }

                if (bUpgradePK)
                {
                    // When patching, the directory already exists because it holds Patches.
                    if (bPatchingPK == false && Directory.Exists(sNewPKDirectory) == false)
                        Directory.CreateDirectory(sNewPKDirectory);

                    // Overwrite is on so that a file left by an earlier unfinished run is
                    // replaced, including a half-patched one.
                    File.Copy(sPreviousPKDirectory + "\\" + sLocalDatabaseName, sNewPKDirectory + "\\" + sLocalDatabaseName, true);


                    // copy the PKInfo.dat file if it exists
                    if (File.Exists(sPreviousPKDirectory + "\\" + "PKInfo.dat"))
                    {
                        File.Copy(sPreviousPKDirectory + "\\" + "PKInfo.dat", sNewPKDirectory + "\\" + "PKInfo.dat", true);
                    }

                }


                if (bPatchingPK == true)
                {
                    string[] sPatchFiles = Directory.GetFiles(sNewPKDirectory + "\\Patches", "*.zip");

                    DBPatch oDBPatcher = new DBPatch(sNewPKDirectory + "\\" + sLocalDatabaseName, sPatchFiles, bPD3Version);

                    if (oDBPatcher.ApplyPatches())
                    {
                        // Removing Patches marks the PK as patched. On failure the folder stays,
                        // so the next run patches again.
                        Directory.Delete(sNewPKDirectory + "\\Patches", true);
                    }
                    else
                    {
                        bSuccess = false;
                        oLogUtil.PostMessage("Patching " + sLocalDatabaseName + " for pk " + PKVersion.ToString() + sBrandInfo + " failed", "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", true);
                    }
                }
                else if (bUpgradePK == true)
                {
                    // this is a copy, if Inject.dat exists in the source directory then copy it to the destination directory
                    if (File.Exists(sPreviousPKDirectory + "\\Inject.dat"))
                    {
                        // Inject.dat is carried over only on a plain copy. A link already exposes
                        // the source directory's copy, and a patched PK keeps what its own
                        // directory holds.
                        File.Copy(sPreviousPKDirectory + "\\Inject.dat", sNewPKDirectory + "\\Inject.dat", true);
                    }

                }

                string sFinishedMessage = "Finished ";
                if (bPatchingPK == true)
                {
                    sFinishedMessage += "patching process";
                }
                else if (bUpgradePK)
                {
                    sFinishedMessage += "copy process";
                }
                else if (!bUpgradePK)
                {
                    sFinishedMessage += "create symbolic link";
                }
                oLogUtil.PostMessage(sFinishedMessage, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", false);
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Local database update failed: " + ex.Message + ex.Source + ex.StackTrace, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", true);
                if (ex.InnerException != null)
                {
                    oLogUtil.PostMessage("Local database update inner exception: " + ex.InnerException.Message + ex.InnerException.Source + ex.InnerException.StackTrace, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", true);
                }

                bSuccess = false;
            }
            finally
            {
                // Time stamps are set only on success, with a known release date and database
                // name, and when no link was made. Through a directory link these paths resolve to
                // the previous PK's files, so stamping them would change that PK's files. This
                // block also runs after the early return for a PK that needs no work, so that
                // existing database gets stamped as well.
                if (bSuccess )
                {
                    if (ReleaseDate != DateTime.MinValue && string.IsNullOrEmpty(sLocalDatabaseName)==false && bSymbolicLinkCreated==false)
                    {
                        // A stamping failure is only logged and leaves the result true.
                        try
                        {
                            string sTargetLocation = sNewPKDirectory + "\\" + sLocalDatabaseName;
                            if (File.Exists(sTargetLocation))
                            {
                                File.SetCreationTime(sTargetLocation, ReleaseDate);
                                File.SetLastWriteTime(sTargetLocation, ReleaseDate);
                            }

                            sTargetLocation = sNewPKDirectory + "\\PKInfo.dat";
                            if (File.Exists(sTargetLocation))
                            {
                                File.SetCreationTime(sTargetLocation, ReleaseDate);
                                File.SetLastWriteTime(sTargetLocation, ReleaseDate);
                            }
                        }
                        catch (Exception ex)
                        {
                            oLogUtil.PostMessage("Local database time stamp failed: " + ex.Message + ex.Source + ex.StackTrace, "AutoloaderLib.PerformParadigmPlusLocalDatabaseProcessing", true);
                        }
                    }
                }
            }


            return bSuccess;
        }


        /// <summary>
        /// Gets the PK version to build upon.
        /// </summary>
        /// <param name="KnownSourcePKVersion">The known source pk version.</param>
        /// <param name="CurrentPKVersion">The this PK version.</param>
        /// <param name="iBrandID">The brand ID. This is set to 0 for a non Paradigm Plus update</param>
        /// <returns>The PK version number of the immediately prior PK version</returns>
        private int GetActualSourcePKVersion(int KnownSourcePKVersion, int CurrentPKVersion, int iBrandID)
        {
            //first, determine if the PK Version prior to the designated PK is a part of this update... if so,
            //always recreate the local database by creating a symbolic link or copying the previous PK
            //release (default behavior), otherwise either create a symbolic link or copy the required
            //PK version data from the local path that already exists
            int iPreviousPKVersion = KnownSourcePKVersion;
            // Zero means the source is unknown. The newest PKVersion below the current one for
            // this configurator is used instead: rows 1200 and 1240 with current 1250 give 1240.
            // With no lower row the result stays 0, and the caller then finds no source database.
            if (KnownSourcePKVersion == 0)
            {
                using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
                {
                    conn.Open();
                    // SQL Server Compact takes TOP only in the parenthesised form, which Access
                    // rejects, so the OleDb provider gets "top 1" and the others "top (1)".
                    using (DbCommand cmd = DBFactory.GetCommand(this.m_eDataProviderType, string.Format("select top {0} PKVersion from Versions where ConfiguratorID = {1} and PKVersion < {2} order by PKVersion desc", this.m_eDataProviderType == DataProviderType.OleDb ? "1" : "(1)", DBFactory.GetGuidSyntax(this.m_eDataProviderType, this.ConfiguratorID), CurrentPKVersion), conn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataReader oDR = cmd.ExecuteReader())
                        {
                            if (oDR.Read())
                                iPreviousPKVersion = oDR.GetInt32(0);
                        }
                    }

                }



            }

            return iPreviousPKVersion;
        }

		/// <summary>
		/// Asks the autoloader server to provide a list of all related versions of an incremental update
		/// </summary>
		/// <param name="VersionsToProcess">List of version ids being processed.  This should be set by the GetLatestVersion method</param>
		/// <param name="VersionIDList">List of version ids provided by the autoloader server</param>
		/// <returns>true on success, false on failure</returns>
		public bool GetAllRelatedVersions(List<System.Guid> VersionsToProcess, ref List<System.Guid> VersionIDList)
		{
			// The data access module is created on first use.
			if(m_oDataAccessModule == null) {
				InitDataAccessModule();
			}

			// An invalid session returns false without a log entry here.
			if(IsSessionIdValid() == false)
			{
				return false;
			}

			if(m_oDataAccessModule.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, VersionsToProcess, UpdateServer, this.SessionID) == AutoloaderReturnCode.Success)
			{
				return true;
			}
			else
			{
				oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetAllRelatedVersions", true);
				return false;
			}

		}

        /// <summary>
        /// Asks the server to specifically return the serialized pk packages to download
        /// </summary>
        /// <param name="PKVersions">array of pk versions to process</param>
        /// <param name="SerializedVersionIDList">fully populated serialized list of packages to download from server</param>
        /// <param name="RetrieveVersionIDs">set to true to get package version IDs populated; false to bypass obtaining version IDs</param>
        /// <returns>true on success; false on failure</returns>
        public bool GetAllRelatedVersions3Serialized(int[] PKVersions, out string SerializedVersionIDList, bool RetrieveVersionIDs)
        {
            // Set before any early return, so callers never get null back, even on failure.
            SerializedVersionIDList = string.Empty;

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (IsSessionIdValid() == false)
            {
                return false;
            }

            if (m_oDataAccessModule.GetAllRelatedVersions3(ref SerializedVersionIDList, ConfiguratorID, PKVersions, UpdateServer, this.SessionID, RetrieveVersionIDs, null) == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetAllRelatedVersions3Serialized", true);
                return false;
            }
        }

        /// <summary>
        /// Asks the server to specifically return the pk packages to download
        /// </summary>
        /// <param name="PKVersions">array of pk versions to process</param>
        /// <param name="VersionIDList">fully populated list of packages to download from server </param>
        /// <param name="RetrieveVersionIDs">set to true to get package version IDs populated; false to bypass obtaining version IDs</param>
        /// <returns>true on success; false on failure</returns>
        public bool GetAllRelatedVersions3(int[] PKVersions, out PKBrandDependenciesList VersionIDList, bool RetrieveVersionIDs)
        {
            // Stays null on failure. The list is built only from a successful reply.
            VersionIDList = null;

            string serializedVersionIDList;
            if (this.GetAllRelatedVersions3Serialized(PKVersions, out serializedVersionIDList, RetrieveVersionIDs))
            {
                VersionIDList = new PKBrandDependenciesList();
                VersionIDList.LoadSerialization(serializedVersionIDList);
                return true;
            }

            return false;
        }

        /// <summary>
        /// insert a filtering rule for a brand into the client database Centralized FIltering Rule Table
        /// </summary>
        /// <param name="filteringRule">the structure containing the BrandID and the Version of the rule to insert</param>
        /// <returns>true on success; false on failure</returns>
        public bool InsertCenteralizedProductFilteringRule(ZipFileStruct filteringRule)
        {
            bool success = false;
            try
            {
                using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
                {
                    conn.Open();
                    // Rows are only ever added, never updated. Several rows per brand are
                    // expected, because the reader takes the MAX VersionNumber per brand.
                    using (DbCommand cmd = DBFactory.GetCommand(this.m_eDataProviderType, "INSERT INTO CentralizedProductFilterRuleVersions (BrandID, VersionNumber) VALUES (@BrandID, @VersionNumber)", conn))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.Add(DBFactory.GetParameter(this.m_eDataProviderType, "@BrandID", filteringRule.BrandID));
                        cmd.Parameters.Add(DBFactory.GetParameter(this.m_eDataProviderType, "@VersionNumber", filteringRule.Version));
                        cmd.ExecuteNonQuery();
                        success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to insert row for centeralized product filtering rule brandID " + filteringRule.BrandID.ToString() + ": " + ex.Message, "AutoloaderLib.InsertCenteralizedProductFilteringRule", true);
            }

            return success;
        }

        /// <summary>
        /// Returns the current version number of the centralized product-level filtering rules for the specified brand ID
        /// </summary>
        /// <param name="brandID">brand ID of interest</param>
        /// <returns>Version number of the current centralized product filtering rule for the requested brand ID. If no version
        /// number exists, returns zero</returns>
        private int GetCentralizedFilteringRuleVersionForBrand(int brandID)
        {
            // Versions are read once per instance and then reused. Rows inserted later, including
            // through InsertCenteralizedProductFilteringRule, are not seen while versionsLoaded
            // stays true. If the read fails, the empty or partly filled dictionary is cached and
            // missing brands report 0.
            if (!this.versionsLoaded)
            {
                this.centralizedFilteringRuleVerions = this.GetCentralizedFilteringRuleVersions();
                this.versionsLoaded = true;
            }

            if (this.centralizedFilteringRuleVerions.ContainsKey(brandID))
            {
                return this.centralizedFilteringRuleVerions[brandID];
            }

            return 0;
        }

        /// <summary>
        /// Returns backend name associated with a brand ID, intended to be used only for client databases
        /// </summary>
        /// <param name="brandID">brand ID of interest</param>
        /// <returns>Backend name associated with this brand ID</returns>
        public string GetBackendNameFromBrandID(int brandID)
        {
            string backendName = string.Empty;
            try
            {
                using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
                {
                    conn.Open();
                    string sqlString = "SELECT TOP(1) BrandName FROM  BrandVersions WHERE BrandID = " + brandID.ToString();
                    // Here the syntax is chosen from the connection string text rather than from
                    // the provider type, and an Access file gets "TOP 1". No ORDER BY is given, so
                    // with several rows for the brand the engine decides which name comes back.
                    if (conn.ConnectionString.Contains(".mdb")) // AT-7077 if it's not SQLCE use a different SQL statement just for this table to be safe
                    {
                        sqlString = "SELECT TOP 1  BrandName FROM BrandVersions WHERE BrandID = " + brandID.ToString();
                    }
                    using (DbCommand cmdSelect = DBFactory.GetCommand(this.m_eDataProviderType, sqlString, conn))
                    {
                        cmdSelect.CommandType = CommandType.Text;

                        using (DbDataReader oDRSelect = cmdSelect.ExecuteReader())
                        {
                            if (oDRSelect.Read())
                            {
                                backendName = oDRSelect.GetString(0);
                            }
                            else
                            {
                                // This throw is caught just below, so a missing brand returns an
                                // empty string and a log entry instead of an exception.
                                throw new Exception("Backend name not found in local database for " + brandID.ToString());
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                this.oLogUtil.PostMessage(string.Format("Failed to load the backendName for the brandID {0}: {1}", brandID, ex.Message), "AutoloaderLib.GetBackendNameFromBrandID", false);
            }

            return backendName;
        }

        /// <summary>
        /// Get a list of the current versions of all centralized filtering rules
        /// </summary>
        /// <returns>dictionary of pairs of brand ID and version number; dictionary will be empty if no version information exists</returns>
        private Dictionary<int, int> GetCentralizedFilteringRuleVersions()
        {
            Dictionary<int, int> verionInfo = new Dictionary<int, int>();

            try
            {
                using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String))
                {
                    conn.Open();
                    // GROUP BY yields one row per brand, so Add below never meets a duplicate key.
                    // For example, rows (5,3), (5,4) and (7,1) give {5: 4, 7: 1}.
                    string sqlString = "SELECT DISTINCT CPFRV.brandid, MAX(CPFRV.VersionNumber) AS maxversion FROM CentralizedProductFilterRuleVersions CPFRV GROUP BY CPFRV.brandid ORDER BY CPFRV.brandid ";

                    using (DbCommand cmdSelect = DBFactory.GetCommand(this.m_eDataProviderType, sqlString, conn))
                    {
                        cmdSelect.CommandType = CommandType.Text;

                        using (DbDataReader oDRSelect = cmdSelect.ExecuteReader())
                        {
                            while (oDRSelect.Read())
                            {
                                verionInfo.Add(oDRSelect.GetInt32(0), oDRSelect.GetInt32(1));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Entries read before the failure stay in the returned dictionary.
                oLogUtil.PostMessage("Failed to load version numbers for centeralized product filtering rules: " + ex.Message, "AutoloaderLib.GetCentralizedFilteringRuleVersions", true);
            }

            return verionInfo;
        }

        /// <summary>
        /// Provides the list of required/optional forms, brands, and export files, along with version information, contained in this PK
        /// </summary>
        /// <param name="PKInfo">list of import/export information contained in this PK's database</param>
        /// <param name="PKVersion">PK version</param>
        /// <returns>true on success; false on failure</returns>
        public bool UpdateConfiguratorPKDLLVersions(PKDLLInfoList PKInfo, int PKVersion)
        {
            return true;
           
        }

        /// <summary>
        /// delete information from the PKVersions table for this configurator at a specific PK version
        /// </summary>
        /// <param name="conn">database connection; should be already open when entering this method</param>
        /// <param name="iConfiguratorType">configurator type</param>
        /// <param name="PKVersion">PK version</param>
        private void DeleteFromPKVersions(DbConnection conn, int iConfiguratorType, int PKVersion)
        {
        }

        /// <summary>
        /// Updates the local database about the list of other DLLs required by this configurator pk version
        /// </summary>
        /// <param name="sVersionsXML">this is the XML to store that describes the required DLLs</param>
        /// <param name="PKVersion">the PK version that is currently being installed</param>
        /// <returns>true on success; false on failure</returns>
        public bool UpdateConfiguratorPKDLLList(string sVersionsXML, int PKVersion)
        {
            DbConnection conn = null;

            try
            {
                conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
                conn.Open();

                int iConfiguratorType = GetConfiguratorType(this.ConfiguratorID);

                // There is one row per ConfiguratorType and PKVersion. An existing row gets its
                // XML replaced; otherwise a new row is added.
                string sqlString = "select * from PKDLLList where ConfiguratorType = " + iConfiguratorType.ToString() + " and PKVersion = " + PKVersion.ToString();
                using (DbCommand cmdPKDLLList = DBFactory.GetCommand(this.m_eDataProviderType, sqlString, conn))
                {
                    cmdPKDLLList.CommandType = CommandType.Text;
                    using (DbDataAdapter oDAPKDLLList = DBFactory.GetDataAdapter(this.m_eDataProviderType, cmdPKDLLList))
                    {
                        // AddWithKey loads the primary key, which the command builder needs to
                        // generate the UPDATE statement.
                        oDAPKDLLList.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        // The builder is never referenced, but it must stay alive until Update
                        // below, which uses the commands it supplies to the adapter.
                        using (DBFactory.GetCommandBuilder(this.m_eDataProviderType, oDAPKDLLList))
                        {
                            DataSet dsPKDLLList = new DataSet();
                            oDAPKDLLList.Fill(dsPKDLLList, "PKDLLList");
                            DataRow newRowPKDLLList;

                            if (dsPKDLLList.Tables[0].Rows.Count > 0)
                            {
                                newRowPKDLLList = dsPKDLLList.Tables[0].Rows[0];
                            }
                            else
                            {
                                newRowPKDLLList = dsPKDLLList.Tables[0].NewRow();

                                // The database does not generate IDs here. MAX(ID)+1 is read on
                                // the same open connection.
                                newRowPKDLLList["ID"] = GetMaxIDForPKDLLList(conn);
                                newRowPKDLLList["ConfiguratorType"] = iConfiguratorType;
                                newRowPKDLLList["PKVersion"] = PKVersion;

                            }


                            newRowPKDLLList["DLLListXML"] = sVersionsXML;


                            // NewRow does not add the row to the table, so a count of zero still
                            // means the row is new.
                            if (dsPKDLLList.Tables[0].Rows.Count == 0)
                            {
                                dsPKDLLList.Tables[0].Rows.Add(newRowPKDLLList);
                            }


                            oDAPKDLLList.Update(dsPKDLLList, "PKDLLList");
                        }
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to update local database's Configurators table with latest product knowledge version: " + ex.Message, "AutoloaderLib.UpdateConfiguratorPKDLLList", true);
                return false;
            }
            finally
            {
                if (conn != null)
                {
                    conn.Dispose();
                }
            }
        }

		private string GetXMLForVersion(System.Guid versionID, int version, string workingPath, int pkVersion, int LocalDataAccessType)
		{
			StringBuilder sb = new StringBuilder();
			XmlWriterSettings oWriterSettings = new XmlWriterSettings();
			oWriterSettings.Indent = true;
			oWriterSettings.OmitXmlDeclaration = true;
			XmlWriter newWriter = XmlWriter.Create(sb, oWriterSettings);

			newWriter.WriteStartElement("configuratorxml");
			newWriter.WriteStartElement("AssemblyName");
			newWriter.WriteString("");
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("ClassName");
			newWriter.WriteString("");
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("ConfiguratorName");
			newWriter.WriteString("");
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("ConfiguratorType");
			newWriter.WriteString("");
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("versionid");
			newWriter.WriteString(versionID.ToString());
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("configuratorid");
			newWriter.WriteString(ConfiguratorID.ToString());
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("version");
			newWriter.WriteString(version.ToString());
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("workingpath");
			newWriter.WriteString(workingPath);
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("pkversion");
			newWriter.WriteString(pkVersion.ToString());
			newWriter.WriteEndElement();
			newWriter.WriteStartElement("localdataaccesstype");
			// The value -100 writes an empty localdataaccesstype element instead of a number.
			if(LocalDataAccessType == -100) 
			{
				newWriter.WriteString("");
			}
			else
			{
				newWriter.WriteString(LocalDataAccessType.ToString());
			}

			newWriter.WriteEndElement();			
			newWriter.WriteEndElement();

			newWriter.Flush();
			// sb holds the whole document only after the writer is flushed and closed.
			newWriter.Close();


			return(sb.ToString());
		}

        /// <summary>
        /// Returns the next available ID number within the PKDLLList table
        /// </summary>
        /// <param name="conn">an open DB connection</param>
        /// <returns>the maximum value in the PKDLLList table plus 1; if the table's empty, returns 1</returns>
        private int GetMaxIDForPKDLLList(DbConnection conn)
        {
            int iPKDLLListID = 0;

            using (DbCommand cmd = DBFactory.GetCommand(this.m_eDataProviderType, "select MAX(ID) from PKDLLList", conn))
            {
                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    // MAX over an empty table returns one NULL row, so both empty cases give 1.
                    // Otherwise a maximum of 41 gives 42.
                    if (reader.Read())
                    {
                        if (!reader.IsDBNull(0))
                        {
                            iPKDLLListID = Convert.ToInt32(reader[0]) + 1;
                        }
                        else
                        {
                            iPKDLLListID = 1;
                        }
                    }
                    else
                    {
                        iPKDLLListID = 1;
                    }
                }
            }

            return iPKDLLListID;
        }

        /// <summary>
        /// Determines which local Centerpoint database exists in the root directory and sets the data provider type accordingly;
        /// optionally creates a new local database from the blank template when none exists
        /// </summary>
        /// <param name="createLocalDBIfMissing">set to true to create a new local database when none exists</param>
        public void UpdateDataProviderType(bool createLocalDBIfMissing)
        {
            // SQL Server Compact is preferred, then Access, then SQLite, when several local databases exist.
            if (File.Exists(this.RootDirectory + CENTERPOINT_DB_SQLCE))
            {
                this.m_eDataProviderType = DataProviderType.SQLCE;
                this.DatabaseLocation = RootDirectory + CENTERPOINT_DB_SQLCE;
            }
            else if (File.Exists(this.RootDirectory + CENTERPOINT_DB_ACCESS))
            {
                this.m_eDataProviderType = DataProviderType.OleDb;
                this.DatabaseLocation = RootDirectory + CENTERPOINT_DB_ACCESS;
            }
            else if (File.Exists(this.RootDirectory + CENTERPOINT_DB_SQLITE))
            {
                this.m_eDataProviderType = DataProviderType.SQLite;
                this.DatabaseLocation = RootDirectory + CENTERPOINT_DB_SQLITE;
            }
            else if (createLocalDBIfMissing && this.m_bAllowConversionOfCenterpointDatabase)
            {
                // A new database is made only when the caller asks for it and conversion is
                // allowed. If the blank template is missing, nothing is created and the connection
                // string below uses the current settings.
                PostMessageToLogFile("Local database is missing", "UpdateDataProviderType");

                if (File.Exists(this.RootDirectory + @"\\BlankCenterpoint.sdf"))
                {
                    PostMessageToLogFile("Attempting to create new local database", "UpdateDataProviderType");
                    string dbPassword = BLANKCENTERPOINT_DB_PASSWORD;

                    // make sure no stale files are lingering
                    if (File.Exists(this.RootDirectory + @"\\Centerpoint-temp.sdf"))
                        File.Delete(this.RootDirectory + @"\\Centerpoint-temp.sdf");

                    // The database is built under temporary names and moved into place only after
                    // its schema entries are added. A failure before the move leaves nothing under
                    // the final names.
                    File.Copy(this.RootDirectory + @"\\BlankCenterpoint.sdf", this.RootDirectory + @"\\Centerpoint-temp.sdf", true);
                    LocalDatabaseHelper.SaveCenterpointLocalDBPasswordToFile(RootDirectory + @"\\Centerpoint-temp.dat", dbPassword);

                    bool isSupportConfigurator;
                    VersionsSetList versionSetList = GetCenterpointDatabaseSchemaUpdateInformation(out isSupportConfigurator, RootDirectory + @"\\Centerpoint-temp.sdf", RootDirectory + @"\DBSchemaUpdater.xml", null);

                    // Missing schema information, or a configurator that is not a support
                    // configurator, throws below, and the exception leaves this method uncaught.
                    if (versionSetList != null && isSupportConfigurator)
                    {
                        foreach (VersionsSet versionSet in versionSetList)
                        {
                            // the only version sets we're sure exist are 1 - 7 at this point, and then we'll pick up the rest later on.
                            if (versionSet.SetNumber <= 7)
                            {
                                AddCenterpointDatabaseVersionEntry(RootDirectory + @"\\Centerpoint-temp.sdf", versionSet);
                            }
                        }

                        // Switch out files
                        if (File.Exists(this.RootDirectory + @"\\Centerpoint.dat"))
                        {
                            File.Delete(this.RootDirectory + @"\\Centerpoint.dat");
                        }
                        // The password file is moved first, so the .sdf never sits under its final
                        // name without Centerpoint.dat.
                        File.Move(this.RootDirectory + @"\\Centerpoint-temp.dat", this.RootDirectory + @"\\Centerpoint.dat");
                        File.Move(this.RootDirectory + @"\\Centerpoint-temp.sdf", this.RootDirectory + @"\\Centerpoint.sdf");

                        string fileIntegrityChecksum;
                        UpdateCenterpointDB(RootDirectory + @"\\Centerpoint.sdf", RootDirectory, out fileIntegrityChecksum);

                        this.m_eDataProviderType = DataProviderType.SQLCE;
                        this.DatabaseLocation = RootDirectory + CENTERPOINT_DB_SQLCE;
                        PostMessageToLogFile("Created new local database", "UpdateDataProviderType");
                    }
                    else
                    {
                        throw new Exception("Cannot obtain schema information from the new database.");
                    }

                }
            }

            // Rebuilt on every call, including when no database was found.
            this.Connection_String = DBFactory.GetConnectionString(this.m_eDataProviderType, this.DatabaseLocation, DBFactory.GetPassword(this.m_eDataProviderType, this.DatabaseLocation));
        }

        /// <summary>
        /// Backs up the Access catalogue into a password-protected zip. It then prepares an empty
        /// SQL Server Compact file, encrypted with dbPassword, under the temporary name for
        /// ConvertCenterpointDatabase to fill.
        /// </summary>
        public void CreateInitialLocalCenterpointDatabaseSDF(string dbPassword)
        {
            // Any older backup is removed first so that the zip is written fresh.
            if (File.Exists(this.RootDirectory + CENTERPOINT_DB_ACCESS_BACKUP))
                File.Delete(this.RootDirectory + CENTERPOINT_DB_ACCESS_BACKUP);

            Zip(this.RootDirectory + CENTERPOINT_DB_ACCESS, RootDirectory + CENTERPOINT_DB_ACCESS_BACKUP, CENTERPOINT_DB_ACCESS_BACKUP_PASSWORD);

            // Copy the blank Centerpoint database
            File.Copy(this.RootDirectory + CENTERPOINT_DB_SQLCE_BLANK, this.RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, true);
            // Clears attributes such as read-only that the copy may carry over from the template,
            // so that compaction can overwrite the file.
            File.SetAttributes(this.RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, FileAttributes.Normal);

            string failureMessage = string.Empty;
            // Re-encrypt to a custom password, and compact in the process.  Overwrite.
            DBFactory.CompactDatabase(DataProviderType.SQLCE, RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, BLANKCENTERPOINT_DB_PASSWORD, dbPassword, out failureMessage);
        }

        /// <summary>
        /// Expects the temporary file made by CreateInitialLocalCenterpointDatabaseSDF with the
        /// same password. An exception from CopyData or the move leaves the Access database in
        /// place.
        /// </summary>
        public void ConvertCenterpointDatabase(AutoloaderStatusThreadHelper ALThreadHelper, string dbPassword)
        {
            LocalCenterpointDBCopy copyUtility = new LocalCenterpointDBCopy(this.RootDirectory + CENTERPOINT_DB_ACCESS, this.RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, this.oLogUtil, ALThreadHelper, dbPassword);
        
            copyUtility.CopyData();

            // Renamed only after all data is copied. File.Move fails if the final file already
            // exists.
            File.Move(this.RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, this.RootDirectory + CENTERPOINT_DB_SQLCE);

            if (this.DeleteObsoleteFiles)
            {
                // attempt to delete the access database, which is now obsolete, but don't refuse to work if this fails
                try
                {
                    File.Delete(this.RootDirectory + CENTERPOINT_DB_ACCESS);
                }
                catch { }
            }
        }

		/// <summary>
		/// Points this configurator's row in Configurators at versionID as its current version.
		/// </summary>
		public bool UpdateConfiguratorPKVersion(System.Guid versionID)
		{
            DbConnection conn = null;

			try 
			{
                conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
                conn.Open();

                using (DbCommand cmd = DBFactory.GetCommand(this.m_eDataProviderType, "select * from Configurators where ConfiguratorID = '" + ConfiguratorID.ToString() + "'", conn))
                {
                    cmd.CommandType = CommandType.Text;

                    using (DbDataAdapter da = DBFactory.GetDataAdapter(this.m_eDataProviderType, cmd))
                    {
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                        using (DBFactory.GetCommandBuilder(this.m_eDataProviderType, da))
                        {
                            DataSet ds = new DataSet();
                            da.Fill(ds, "Configurators");

                            // With no row for this configurator nothing is written, and true is
                            // still returned.
                            if(ds.Tables[0].Rows.Count > 0) 
                            {
                                ds.Tables[0].Rows[0]["CurrentVersion"] = versionID;
                            }


                            da.Update(ds, "Configurators");
                        }
                    }
                }
				
				return true;
			}
			catch(Exception ex) 
			{
				oLogUtil.PostMessage("Failed to update local database's Configurators table with latest product knowledge version: " + ex.Message, "AutoloaderLib.UpdateConfiguratorPKVersion", true);
				return false;
			}
            finally
            {
                if (conn != null)
                {
                    conn.Dispose();
                }
            }
		}

		/// <summary>
		/// Inserts or refreshes the Versions row keyed by versionID. Returns false and logs on
		/// failure.
		/// </summary>
		public bool UpdateLocalDatabaseNewPKVersion(System.Guid versionID, int version, string workingPath, int pkVersion, int LocalDataAccessType, int PKType, int IncrementalPKType, int CompiledDLLType, DateTime ReleaseDate)
		{
            DbConnection conn = null;

			try 
			{
                conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
                conn.Open();

                using (DbCommand cmdUpdate = DBFactory.GetCommand(this.m_eDataProviderType, "select * from Versions where VersionID = " + DBFactory.GetGuidSyntax(this.m_eDataProviderType, versionID), conn))
                {

                    cmdUpdate.CommandType = CommandType.Text;

                    using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eDataProviderType, cmdUpdate))
                    {
                        oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                        using (DBFactory.GetCommandBuilder(this.m_eDataProviderType, oDA))
                        {
                            DataSet ds = new DataSet();
                            oDA.Fill(ds, "Versions");

                            DataRow newRow;
                            if (ds.Tables[0].Rows.Count == 1)
                            {
                                newRow = ds.Tables[0].Rows[0];
                            }
                            else
                            {
                                newRow = ds.Tables[0].NewRow();
                            }

                            newRow["VersionID"] = versionID;
                            newRow["ConfiguratorID"] = this.ConfiguratorID;
                            newRow["Version"] = version;
                            newRow["WorkingPath"] = workingPath;
                            newRow["PKVersion"] = pkVersion;
                            // Setting a column the table lacks throws. These blocks let the row
                            // save on catalogues without these columns. A throw on the first
                            // assignment skips the other three.
                            try
                            {
                                newRow["LocalDataAccessType"] = LocalDataAccessType;
                                newRow["PKType"] = PKType;
                                newRow["IncrementalPKType"] = IncrementalPKType;
                                newRow["CompiledPKDLLType"] = CompiledDLLType;
                            }
                            catch
                            { }
                            try
                            {
                                newRow["LastAccessed"] = DateTime.Today;
                            }
                            catch { }

                            try
                            {
                                // DateTime.MinValue stands for no date and is stored as NULL.
                                newRow["ReleaseDate"] = ReleaseDate == DateTime.MinValue ? DBNull.Value : (object)ReleaseDate;
                            }
                            catch { }

                            if (ds.Tables[0].Rows.Count == 0)
                            {
                                ds.Tables[0].Rows.Add(newRow);
                            }

                            oDA.Update(ds, "Versions");
                        }
                    }
                }
				
				return true;

			}
			catch(Exception ex) 
			{
				oLogUtil.PostMessage("Failed to update local database's Versions table with latest product knowledge version: " + ex.Message, "AutoloaderLib.UpdateLocalDatabaseNewPKVersion", true);
				return false;
			}
            finally
            {
                if (conn != null)
                {
                    conn.Dispose();
                }
            }
		}

        public BrandVersionList GetLocalBrandVersions(int ConfiguratorType, int PKVersion)
        {
            BrandVersionList bvList = new BrandVersionList();
            DbConnection conn = null;

            try
            {
                conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
                conn.Open();

                string sqlString = "SELECT BrandID, BrandName FROM BrandVersions WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString();
                using (DbCommand cmdSelect = DBFactory.GetCommand(this.m_eDataProviderType, sqlString, conn))
                {
                    cmdSelect.CommandType = CommandType.Text;
                    using (DbDataReader reader = cmdSelect.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            BrandVersion newBV = new BrandVersion();
                            newBV.BrandID = Convert.ToInt32(reader["BrandID"]);
                            newBV.BrandName = reader["BrandName"].ToString();
                            newBV.ConfiguratorType = ConfiguratorType;
                            newBV.PKVersion = PKVersion;

                            bvList.Add(newBV);
                        }
                    }
                }


                return bvList;
            }
            catch
            {
                // A failure returns null, while no matching rows return an empty list. Only
                // BrandID and BrandName are read from the table.
                bvList = null;
                return null;
            }
            finally
            {
                if (conn != null)
                {
                    if (conn.State == ConnectionState.Open)
                        conn.Close();
                    conn.Dispose();
                }
            }
        }

        public bool UpdateLocalBrandVersions(BrandVersionList lBrands)
        {
            // A null or empty list returns true without deleting the existing rows.
            if (lBrands == null || lBrands.Count == 0)
                return true;

            DbConnection conn = null;
            try
            {
                conn = DBFactory.GetConnection(this.m_eDataProviderType, this.Connection_String);
                conn.Open();

                // we may now be using multiple selects so remove old rows first.  To fully reproduce the brand versions table, we'll simply
                // delete all old rows first and then insert in all new rows (no relation to any current rows).
                DeleteFromBrandVersions(conn, lBrands.ConfiguratorType, lBrands.PKVersion);

                // After the delete this select returns no rows. It runs only to give NewRow the
                // table schema.
                string sqlString = "SELECT * FROM BrandVersions WHERE ConfiguratorType = " + lBrands.ConfiguratorType.ToString() + " AND PKVersion = " + lBrands.PKVersion.ToString();
                using(DbCommand cmd = DBFactory.GetCommand (this.m_eDataProviderType, sqlString , conn))
                {
                    cmd.CommandType = CommandType.Text;

                    using(DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eDataProviderType, cmd))
                    {
                        oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                        using (DBFactory.GetCommandBuilder(this.m_eDataProviderType, oDA))
                        {
                            DataSet ds = new DataSet();
                            oDA.Fill(ds, "BrandVersions");

                            foreach (BrandVersion bv in lBrands)
                            {
                                // we deleted all old rows now, so always insert a new row
                                DataRow newRow = ds.Tables[0].NewRow();

                                // Every row takes ConfiguratorType and PKVersion from the list,
                                // not from the item.
                                newRow["ConfiguratorType"] = lBrands.ConfiguratorType;
                                newRow["PKVersion"] = lBrands.PKVersion;
                                newRow["BrandID"] = bv.BrandID;
                                newRow["BrandPKVersion"] = bv.BrandPKVersion;
                                newRow["BrandName"] = bv.BrandName;
                                newRow["PublishVersion"] = bv.PublishVersion;
                                newRow["CanPurge"] = bv.CanPurge;

                                ds.Tables[0].Rows.Add(newRow);
                            }

                            oDA.Update(ds, "BrandVersions");
                        }
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to update local database's BrandVersions table with latest product knowledge version: " + ex.Message, "AutoloaderLib.UpdateLocalBrandVersions", true);
                return false;
            }
            finally
            {
                if (conn != null)
                {
                    if (conn.State == ConnectionState.Open)
                        conn.Close();
                }
            }
        }
    }
}
