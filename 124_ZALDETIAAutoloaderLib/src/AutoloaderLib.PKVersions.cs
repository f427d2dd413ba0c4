using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.IO;
using System.Xml;
using System.Text;
using System.Diagnostics;
using System.Web;
using System.Collections.Generic;
using ZALDETIA.AutoloaderLib.Versioning;
using System.Linq;
using ZALDETIA.AutoloaderLib.Shared;
using ADODB;
using System.ServiceModel;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region

		/// <summary>
		/// Create the reporting.dat file based on whats currently in the database
		/// </summary>
		/// <param name="directory"></param>
		public void CreateReportingDatFile(string directory)
		{           
			// The password is fetched from the server only when there is no cached value; a server
			// failure returns quietly without writing reporting.dat.
			if(string.IsNullOrEmpty(m_sReportingDBPwd))
			{
				if (m_oDataAccessModule == null)
				{
					InitDataAccessModule();
				}
				if (m_oDataAccessModule.GetReportingDBPassword(out m_sReportingDBPwd, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
				{
					//not bad enough to mess up the whole update.
					return;
				}
			}

			// Save this password for the local app to use before we write the database so if it fails somehow we can't lock the user out
			LocalDatabaseHelper.SaveReportLocalDBPasswordToFile(Path.Combine(directory, "reporting.dat"), m_sReportingDBPwd);
			
			// Get info to copy onto the reporting.dat to preserve date info
			FileInfo reportingDB = new FileInfo(Path.Combine(directory, "Reporting.db3"));
			FileInfo reportingDat = new FileInfo(Path.Combine(directory, "reporting.dat"));
			// reportingDat.Exists is read from the FileInfo's state at creation time, right after
			// the save; both files must exist before their times are copied.
			if(reportingDat.Exists && reportingDB.Exists)
			{
				// Giving the password file the database's creation and write times keeps the two
				// files' timestamps the same.
				reportingDat.CreationTime = reportingDB.CreationTime;
				reportingDat.LastWriteTime = reportingDB.LastWriteTime;
			}
		}

        /// <summary>
        /// If a table is changed, this should be called to insert the new version into the local DB.
        /// </summary>
        /// <param name="dbName">The database to update (InputGuide, ReferenceData, or Restrictions)</param>
        /// <param name="dbPath">The database path</param>
        /// <param name="tableName">The table that is changed</param>
        /// <param name="newVersion">The new version number</param>
        /// <param name="db">The database to update</param>
        public void UpdateLocalDBTableVersion(string dbName, string dbPath, string tableName, int newVersion, DBStruct db)
        {
            try
            {
	            // Connect to DB
                DataProviderType eDataProviderType = DBFactory.GetDataProviderType(RootDirectory + dbPath);
	            // The connection string builder is given dbPath for both of its first two
	            // arguments, while the provider type above is detected from RootDirectory plus
	            // dbPath.
	            string connectionString = BuildSQLToAccessDBConnection(dbPath, dbPath, db.PasswordAccessKey);
                using (IDbConnection oLocalDBConnection = DBFactory.GetConnection(eDataProviderType, connectionString))
                {
                    oLocalDBConnection.Open();
	
                    // get table row for table name
                    string strSQL = "SELECT ID, " + tableName + "_Version" + " FROM DBVersions WHERE ID = 1";
                    using (DbCommand oTableVersionSelectCommand = DBFactory.GetCommand(eDataProviderType, strSQL, oLocalDBConnection))
                    {
                        oTableVersionSelectCommand.CommandType = CommandType.Text;
                        using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(eDataProviderType, oTableVersionSelectCommand))
                        {
                            // The command builder is created only so that the adapter can produce
                            // the UPDATE statement that Update needs.
                            using (var objCommandBuilder = DBFactory.GetCommandBuilder(eDataProviderType, oAdapter))
                            {
                                DataSet dataSetData = new DataSet();
                                oAdapter.Fill(dataSetData);

                                //parse the table, should only be 1 row, ID=1. 
                                if (dataSetData.Tables[0].Rows.Count == 1)
                                {
                                    dataSetData.Tables[0].Rows[0][1] = newVersion;
                                }

                                // Update is called even when nothing changed; it then writes no
                                // rows.
                                oAdapter.Update(dataSetData);
                            }
                        }
                    }
                }
            }
            catch (System.Exception Ex)
            {
                // Errors are logged and swallowed, so the caller cannot tell whether the version
                // was written.
                oLogUtil.PostMessage("Failed to read DBVersions table from " + dbName + ": " + Ex.Message, "AutoloaderLib.UpdateLocalDBTableVersion", false);
            }
        }

        /// <summary>
        /// Get the current local configurator version 
        /// </summary>
        /// <returns></returns>
        private int GetCurrentConfiguratorVer()
        {
            return GetCurrentConfiguratorVer(ConfiguratorID);
        }

        /// <summary>
        /// Get the current local configurator type
        /// </summary>
        /// <param name="configuratorID"></param>
        /// <returns></returns>
        public int GetConfiguratorType(Guid configuratorID)
        {
            // Returns 0 when the configurator has no row; 0 then gets used as the configurator
            // type by callers such as GetAutoPKTargets.
            int iConfigType = 0;
            using (DbConnection oLocalDBConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                oLocalDBConnection.Open();
                string strSQL = "select ConfiguratorType from Configurators where ConfiguratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID);

                using (DbCommand oSelectCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oLocalDBConnection))
                {
                    oSelectCommand.CommandType = CommandType.Text;
                    using (DbDataReader oReader = oSelectCommand.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            iConfigType = oReader.GetInt32(0);
                        }
                        else
                        {
                            oLogUtil.PostMessage("Failed to get local configurator type", "AutoloaderLib.GetConfiguratorType", false);
                            iConfigType = 0;
                        }
                    }
                }
            }
            return iConfigType;
        }

        /// <summary>
        /// Get the current local configurator version (this is *not* the finished version of the local configurator!)
        /// </summary>
        /// <returns></returns>
        private int GetCurrentConfiguratorVer(Guid configuratorID)
        {
            // Grab the information from the database.
            using (DbConnection oLocalDBConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                oLocalDBConnection.Open();

                // MAX over no rows gives one row holding NULL, so the NULL branch is the usual
                // not-found case; both not-found branches return 0.
                string strSQL = "select max(Version) from Versions where ConfiguratorID = '" + configuratorID.ToString() + "'";
                using (DbCommand oSelectCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oLocalDBConnection))
                {
                    oSelectCommand.CommandType = CommandType.Text;
                    using (DbDataReader oReader = oSelectCommand.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            if (!oReader.IsDBNull(0))
                            {
                                return oReader.GetInt32(0);
                            }
                            else
                            {
                                oLogUtil.PostMessage("Failed to get local configurator version", "AutoloaderLib.GetCurrentConfiguratorVer", true);
                                return 0;
                            }
                        }
                        else
                        {
                            oLogUtil.PostMessage("Failed to get local configurator version", "AutoloaderLib.GetCurrentConfiguratorVer", true);
                            return 0;
                        }

                    }
                }
            }
        }

        /// <summary>
        /// Get the current local database version 
        /// </summary>
        /// <returns></returns>
        private int GetCurrentPKVer()
        {
            return GetCurrentPKVer(ConfiguratorID);
        }

        /// <summary>
        /// Get the current local database version 
        /// </summary>
        /// <returns></returns>
        private int GetCurrentPKVer(Guid configuratorID)
        {
            using (DbConnection oLocalDBConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                oLocalDBConnection.Open();
                // As with the configurator version, no rows produce a NULL maximum, and 0 is
                // returned for it.
                string strSQL = "select max(PKVersion) from Versions where ConfiguratorID = '" + configuratorID.ToString() + "'";
                using (DbCommand oSelectCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oLocalDBConnection))
                {
                    oSelectCommand.CommandType = CommandType.Text;
                    using (DbDataReader oReader = oSelectCommand.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            if (!oReader.IsDBNull(0))
                            {
                                return oReader.GetInt32(0);
                            }
                            else
                            {
                                oLogUtil.PostMessage("Failed to get local configurator version", "AutoloaderLib.GetCurrentPKVer", true);
                                return 0;
                            }
                        }
                        else
                        {
                            oLogUtil.PostMessage("Failed to get local product knowledge version", "AutoloaderLib.GetCurrentPKVer", true);
                            return 0;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns Guid.Empty when the PK version is not found locally; if duplicate rows exist,
        /// the first row read is used.
        /// </summary>
        public Guid IsCurrentPKVerExist(Guid configuratorID, int pkNumber)
        {
            Guid pkVersionID = Guid.Empty;
            using (DbConnection oLocalDBConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                oLocalDBConnection.Open();
                string strSQL = "SELECT * FROM Versions WHERE ConfiguratorID = '" + configuratorID.ToString() + "' AND PKVersion = " + pkNumber.ToString();
                using (DbCommand oSelectCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oLocalDBConnection))
                {
                    oSelectCommand.CommandType = CommandType.Text;
                    using (DbDataReader oReader = oSelectCommand.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            pkVersionID = (Guid)oReader["VersionID"];
                        }
                        else
                        {
                            oLogUtil.PostMessage("Failed to find local product knowledge version #" + pkNumber.ToString(), "AutoloaderLib.GetCurrentPKVer", true);
                        }
                    }
                }
            }
            return pkVersionID;
        }


        /// <summary>
        /// Get the most recent ConfiguratorInformation from the update server 
        /// </summary>
        /// <param name="configuratorVersion">The configurator version to return</param>
        /// <param name="workingPath">The working path of the configurator</param>
        /// <returns></returns>
        public bool GetMostRecentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, Guid configuratorID, Guid UserID)
        {
            // Make sure we have a connection to the server
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            // An invalid session fails without logging, unlike a failed server call.
            if (!IsSessionIdValid())
            {
                return false;
            }

            // Get the data from the server
            if (m_oDataAccessModule.GetCurrentConfiguratorPKInformation(ref configuratorVersion, ref workingPath, ref pkVersion, ref UserHasAccessToAllBrands, ref UserBrands, configuratorID, UserID, true, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest configurator version from server " + UpdateServer, "AutoloaderLib.GetMostRecentConfiguratorVer", true); 
                return false; 
            }

        }

        /// <summary>
        /// Get the most recent transformation PK version info from the update server 
        /// </summary>
        /// <param name="ReturnList">The transformation PK version info to return</param>
        /// <returns></returns>
        public bool GetCurrentTransformationPKInformation(out SynchronizedPKBrandVersionInfoList ReturnList)
        {
            // ReturnList is always replaced with a new list, so on failure the caller gets an
            // empty list, not null.
            ReturnList = new SynchronizedPKBrandVersionInfoList();

            // Make sure we have a connection to the server
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }

            string serializedSynchronizedPKBrandVersionInfoList = "";                
            
            // Get the data from the server
            if (m_oDataAccessModule.GetCurrentTransformationPKInformation(ref serializedSynchronizedPKBrandVersionInfoList, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                ReturnList.LoadSerialization(serializedSynchronizedPKBrandVersionInfoList);
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest transformation PK info from server " + UpdateServer, "AutoloaderLib.GetMostRecentConfiguratorVer", true);
                return false;
            }            
        }

        /// <summary>
        /// Fetch the reporting database version and datetime and pk vendors from the LATEST version
        /// </summary>
        /// <param name="reportingSuccess">Whether or not the reporting DB data was grabbed and returned successfully</param>
        /// <param name="reportingVersion">the reporting DB version to return</param>
        /// <param name="reportingReleaseDate">the reporting DB release date to return</param>
        /// <param name="vendorSuccess">Whether or not the pk vendor list data was grabbed and returned successfully</param>
        /// <param name="vendorInformation">New Autoloader PK vendor information as a result of brand info in the latest pk version</param>
        private void GetMostRecentReportingDBVersionAndPKVendors(
            out bool reportingSuccess, out int reportingVersion, out DateTime reportingReleaseDate,
            out bool vendorSuccess,
            List<PKVendorAutoloaderInformation> vendorInformation)
        {
            reportingSuccess = false;
            reportingVersion = 0;
            reportingReleaseDate = DateTime.MinValue;
            vendorSuccess = false;

            // Make sure we have a connection to the server
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return;
            }

            // When the service version is not in the mapping, version 1 is assumed, which picks
            // the legacy call below when versioning is enabled.
            int defaultServerVersion = 1;

            int serverVersion;

            if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out serverVersion))
            {
                serverVersion = defaultServerVersion;
            }

            // If the version match up for calling one or both functions, do so.
            // Otherwise, load the associated data from the "additionalInformation" function
            if (ApplicationVersioning.Enabled && serverVersion < 5)
            {
                // Get the data from the server
                AutoloaderReturnCode reportingDBSuccess = AutoloaderReturnCode.InvalidSessionID;
                AutoloaderReturnCode pkVendorSuccess = AutoloaderReturnCode.InvalidSessionID;
                string[] pkVendorList = null;


                m_oDataAccessModule.GetReportingDBVersionAndPKVendors(ref reportingDBSuccess, ref reportingVersion, ref pkVendorSuccess, ref pkVendorList,
                                                                        UpdateServer, SessionID);

                reportingSuccess = reportingDBSuccess == AutoloaderReturnCode.Success;
                vendorSuccess = pkVendorSuccess == AutoloaderReturnCode.Success;

                // If we find any pkVendors, attempt to add them in.
                // This is for the old add/remove brands system
                if (pkVendorList != null)
                {
                    foreach (string value in pkVendorList)
                    {
                        // Legacy vendor names become active vendors (status 1) that use the client
                        // database, since the old call sends names only.
                        PKVendor newEntry = new PKVendor();
                        newEntry.BackendName = value;
                        newEntry.VendorStatus = 1;
                        newEntry.RemoteDatabaseName = "UsesClientDatabase";
                        vendorInformation.Add(new PKVendorAutoloaderInformation(newEntry));
                    }
                }
            }
            else
            {
                // Grab the additional info as XML
                string additionalInfoStr;

                // Get the XML from the server
                m_oDataAccessModule.GetAdditionalInformationNeededForManifestProcessing(string.Empty, out additionalInfoStr,
                                            UpdateServer, SessionID);

                // Deserialize the incoming XML data
                XmlDocument oDataMap = new XmlDocument();
                oDataMap.LoadXml(additionalInfoStr);

                AdditionalInformationNeededForManifestProcessing newInfo =
                    new AdditionalInformationNeededForManifestProcessing(oDataMap.DocumentElement);

                reportingSuccess = newInfo.SuccessfullyRetrievedReportingDBVersion;
                reportingVersion = newInfo.ReportingDBVersion;
                reportingReleaseDate = newInfo.ReportingDBReleaseDate;

                vendorSuccess = newInfo.SuccessfullyRetrievedPKVendorInformation;
                
                foreach(ZALDETIA.AutoloaderLib.Shared.PKVendor newVendor in newInfo.PKVendors)
                {
                    vendorInformation.Add(new PKVendorAutoloaderInformation(newVendor));
                }
            }

            // The out values keep their defaults (0 and MinValue) when retrieval failed, and the
            // failure is logged either way.
            if (!reportingSuccess)
            {
                oLogUtil.PostMessage("Failed to get latest reporting database version from server " + UpdateServer, "AutoloaderLib.GetMostRecentReportingDBVersionAndPKVendors", true);
            }

            if (!vendorSuccess)
            {
                oLogUtil.PostMessage("Failed to get the latest PK vendor list from server " + UpdateServer, "AutoloaderLib.GetMostRecentReportingDBVersionAndPKVendors", true);
            }
        }

        /// <summary>
        /// Get all the info about the brands in a given PK from the server.
        /// </summary>
        /// <param name="BrandVersions">Brand version list to load the server's brand versions into.</param>
        /// <param name="gConfiguratorID"></param>
        /// <param name="iPKVersion"></param>
        /// <param name="gUserID"></param>
        /// <returns></returns>

        public bool GetBrandVersions(ref BrandVersionList BrandVersions, Guid gConfiguratorID, int iPKVersion, Guid gUserID)
        {
            // Make sure we have a connection to the server
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            // Unlike the other server calls, this one does not check the session before calling.
            string strBrandVersions = string.Empty;

            // Get the data from the server
            if (m_oDataAccessModule.GetBrandVersions(ref strBrandVersions, gConfiguratorID, iPKVersion, gUserID, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                // An empty answer still counts as success and leaves BrandVersions as it was.
                if (!string.IsNullOrEmpty(strBrandVersions))
                {
                    BrandVersions.LoadSerialization(strBrandVersions);
                }
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get brand version information from server " + UpdateServer, "AutoloaderLib.GetBrandVersions", true);
                return false;
            }
        }

        public bool GetMostRecentPKVer(ref int pkVersion, Guid UserID)
        {
            return GetMostRecentPKVer(ref pkVersion, ConfiguratorID, UserID);
        }

        private bool GetMostRecentPKVer(ref int pkVersion, Guid configuratorID, Guid UserID)
        {
            // Make sure we have a connection to the server
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            if (!IsSessionIdValid())
            {
                return false;
            }
         
            if (m_oDataAccessModule.GetCurrentPKVersion(ref pkVersion, configuratorID, UserID, true, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetMostRecentPKVer", true);
                return false;
            }
        }

        /// <summary>
        /// Assume versions that needed to be purged have been purged. We need to update <see cref="BrandVersions.CanPurge"/>
        /// so we don't retry to purge the same versions everytime
        /// </summary>
        /// <param name="configuratorID">Configuator ID to get the brands versions for</param>
        /// <param name="neededVersions">Container for all versions that are needed</param>
        /// <returns>true or false indicating if the statuses were updated successfully</returns>
        public bool MarkPKBrandVersionsForPurging(int configuratorID, PKBrandDependenciesList neededVersions, int currentVersion)
        {
            bool bReturn = true;
            try
            {
                using (DbConnection oLocalDBConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    oLocalDBConnection.Open();

                    // The adapter starts with an empty command; GetAllPKBrandVersions sets its
                    // select command, and the update command is added below before Update is
                    // called.
                    using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eDataProviderType, string.Empty, oLocalDBConnection))
                    {
                        using (DataSet dataSetData = GetAllPKBrandVersions(configuratorID, oAdapter, oLocalDBConnection))
                        {
                            foreach (DataRow oBrandVersionRow in dataSetData.Tables[0].Rows)
                            {
                                // Brand version and PKVersion are the same the full brand needs to be kept.
                                if (oBrandVersionRow.Field<int>("BrandPKVersion").Equals(currentVersion))
                                    oBrandVersionRow["CanPurge"] = 0;
                                else
                                {
                                    PKBrandDependencies neededVersion = neededVersions.Find(version => version.PKVersion == Convert.ToInt32(oBrandVersionRow["BrandPKVersion"]));

                                    // A PK version that is missing from neededVersions, or listed
                                    // without this brand, makes the row purgeable.
                                    if (neededVersion == null || !neededVersion.Brands.Contains((Int32)oBrandVersionRow["BrandID"]))
                                    {
                                        oBrandVersionRow["CanPurge"] = 1;
                                    }
                                    else
                                    {
                                        oBrandVersionRow["CanPurge"] = 0;
                                    }
                                }
                            }

                            // The parameters are positional, so they must be added in the same
                            // order as the ? placeholders: CanPurge, ConfiguratorType, PKVersion,
                            // BrandID.
                            string strSQL = "UPDATE BrandVersions SET CanPurge = ? WHERE ConfiguratorType = ? AND PKVersion = ? AND BrandID = ?";
                            using (DbCommand oUpdateCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oLocalDBConnection))
                            {
                                oAdapter.UpdateCommand = oUpdateCommand;
                                //CanPurge
                                DbParameter param = DBFactory.GetParameter(m_eDataProviderType);
                                param.SourceColumn = "CanPurge";
                                oAdapter.UpdateCommand.Parameters.Add(param);
                                //Configurator Type
                                param = DBFactory.GetParameter(m_eDataProviderType);
                                // The configurator type is a fixed value, not a source column,
                                // because every row loaded here was selected for this one type.
                                param.Value = configuratorID;
                                oAdapter.UpdateCommand.Parameters.Add(param);
                                //PKVersion
                                param = DBFactory.GetParameter(m_eDataProviderType);
                                param.SourceColumn = "PKVersion";
                                oAdapter.UpdateCommand.Parameters.Add(param);
                                //BrandID
                                param = DBFactory.GetParameter(m_eDataProviderType);
                                param.SourceColumn = "BrandID";
                                oAdapter.UpdateCommand.Parameters.Add(param);

                                // Only rows whose CanPurge value actually changed are written
                                // back, since the adapter sends updates just for modified rows.
                                oAdapter.Update(dataSetData, "BrandVersions");
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a failed update, is logged and reported as false; rows
                // already written stay written.
                PostMessageToLogFile(ex.ToString(), "GetAllPKBrandVersions", true);
                bReturn = false;
            }

            return bReturn;
        }

        /// <summary>
        /// Gets an array of Brands by PKVersion based on the latest version of the given configurator
        /// </summary>
        /// <param name="configuratorType">Configurator Type to get the brand info for</param>
        /// <param name="dataAdapter">Dataadapter to use if given. If it isnt given, a new instance will be created</param>
        /// <param name="oConnection">DataReader Connection to use if given. If it isnt given, a new instance will be created</param>
        /// <returns>Returns a dataset containing the columns of BrandID, PKVersion, BrandPKVersion, CanPurge, DateVersionApplied</returns>
        private DataSet GetAllPKBrandVersions(int configuratorType, DbDataAdapter dataAdapter, DbConnection oConnection)
        {
            DataSet oReturn = new DataSet();

            try
            {
                // Only an empty adapter is created for a null argument; it has no connection of
                // its own and uses the command set below.
                if (dataAdapter == null)
                    dataAdapter = new System.Data.SqlClient.SqlDataAdapter();

                if (oConnection.State != System.Data.ConnectionState.Open)
                    oConnection.Open();

                string strSQL = "SELECT * FROM BrandVersions WHERE ConfiguratorType = " + configuratorType.ToString();
                using (System.Data.Common.DbCommand oSelectCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oConnection))
                {
                    oSelectCommand.CommandType = CommandType.Text;

                    // AddWithKey loads the primary key so that the adapter can tell rows apart
                    // when the changes are saved later.
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    dataAdapter.SelectCommand = oSelectCommand;
                    dataAdapter.Fill(oReturn, "BrandVersions");
                }
            }
            catch (Exception ex)
            {
                // On failure an empty DataSet is returned, and callers reading Tables[0] would
                // then throw inside their own try block.
                PostMessageToLogFile(ex.ToString(), "GetAllPKBrandVersions", true);
            }

            return oReturn;
        }

        /// <summary>
        /// Gets a list of brands that the user should keep a clean copy of for future maintenance.
        /// Regardless of what the user might think the "latest pk" and their catalog is, there might have edits that references older PK and execs.
        /// This is based on performance mainly.
        /// </summary>
        /// <param name="oConnection">Open connection to the local database; it is opened if it isn't</param>
        /// <param name="configuratorType">Configurator Type to get it for</param>
        /// <param name="PKVersion">PK version whose brands are checked</param>
        /// <param name="numberToGet">Number of versions to keep per brand</param>
        /// <returns>Returns a container for list of PKs and their individual brands</returns>
        private PKBrandDependenciesList GetTopPKBrandVersions(DbConnection oConnection, int configuratorType, int PKVersion, int numberToGet)
        {
            PKBrandDependenciesList neededVersions = new PKBrandDependenciesList();

            try
            {

                if (oConnection.State != System.Data.ConnectionState.Open)
                    oConnection.Open();

                // This reader lists every brand present in the given PK version, across all
                // configurator types, since it has no type filter.
                string strSQL = "SELECT BrandID FROM BrandVersions WHERE PKVersion = " + PKVersion.ToString();
                using (DbCommand oSelectCommand = DBFactory.GetCommand(m_eDataProviderType, strSQL, oConnection))
                {
                    oSelectCommand.CommandType = CommandType.Text;

                    // The inner query runs on the same connection while this reader is still open,
                    // which depends on the provider allowing a second active command.
                    using (DbDataReader brandVersionReader = oSelectCommand.ExecuteReader())
                    {
                        while (brandVersionReader.Read())
                        {
                            // SQL Server takes TOP n directly, while the other providers get TOP
                            // (n); only rows where the brand was fully released (PKVersion =
                            // BrandPKVersion) are counted, newest first.
                            strSQL = "Select TOP " + ((m_eDataProviderType == DataProviderType.SQLServer) ? numberToGet.ToString() : "(" + numberToGet.ToString() + ")") + " PKVersion, BrandPKVersion, BrandID FROM [BrandVersions] WHERE ConfiguratorType = " + configuratorType.ToString() + " AND BrandID = " + brandVersionReader["BrandID"].ToString() + " AND PKVersion = BrandPKVersion ORDER BY PKVersion DESC";
                            PKBrandDependenciesList dependencyList;
                            // A zero or negative count skips the query, so no versions are kept
                            // for top-count reasons.
                            if (numberToGet > 0 && RunPKBrandDependenciesQuery(oConnection, strSQL, out dependencyList))
                            {
                                foreach (var dependency in dependencyList)
                                {
                                    neededVersions.AddBrands(dependency.PKVersion, dependency.Brands);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                PostMessageToLogFile(ex.ToString(), "GetTopPKBrandVersions", true);
                throw;
            }

            return neededVersions;
        }

        /// <summary>
        /// If configurator supports auto management of PK, get list of target pk Versions that needs to be deleted on client machine.
        /// </summary>
        /// <param name="configuratorID">Configurator ID</param>
        /// <param name="DaysToKeepPK">Number of days elapsed before a PK can be deleted</param>
        /// <returns></returns>
        public PKBrandDependenciesList GetAutoPKTargets(Guid configuratorID, int DaysToKeepPK)
        {
            PostMessageToLogFile("Starting AutoPKManagement...", "GetAutoPKTargets", false);
            
            int configuratorType = GetConfiguratorType(configuratorID);

            DateTime dtCurrectDate = DateTime.Today;
            // Multiplying by -1 moves the cutoff into the past, e.g. with today at day 100 and
            // DaysToKeepPK 30 the cutoff is day 70; a zero or negative setting puts the cutoff at
            // today or later, so nothing counts as recently accessed.
            DateTime dtTargetDate = dtCurrectDate.AddDays(DaysToKeepPK * -1);

            PKBrandDependenciesList allVersions = new PKBrandDependenciesList();
            PKBrandDependenciesList toKeepDependencies = new PKBrandDependenciesList();
            PKBrandDependenciesList currentVersionDependencies = new PKBrandDependenciesList();
            PKBrandDependenciesList recentlyAccessedVersions = new PKBrandDependenciesList();
            PKBrandDependenciesList overallDependencies = new PKBrandDependenciesList();
            PKBrandDependenciesList topVersions = new PKBrandDependenciesList();

            // Get versions that can be branded using all filter rules.
            string strSQL_AllBrandVersions = "SELECT BV.PKVersion, BrandPKVersion, BV.BrandID From [BrandVersions] AS BV INNER JOIN Versions AS V ON BV.BrandPKVersion = V.PKVersion WHERE ConfiguratorType = " + configuratorType.ToString() + " AND BV.PKVersion = BV.BrandPKVersion";

            // Get version that cannot branded using all filter rules (CanPurge)
            string strSQL_CannotPurgeVersions = strSQL_AllBrandVersions + " AND (BV.CanPurge = " + DBFactory.GetBoolSyntax(m_eDataProviderType, false) + " OR BV.CanPurge is NULL)";

            // Get version (except PKType == 2) that can be branded (using all filter rules), but that was accessed recently. (which needs to be retained)
            string strSQL_LastAccessedDateVersions = strSQL_AllBrandVersions + " AND BV.CanPurge = " + DBFactory.GetBoolSyntax(m_eDataProviderType, true) + " AND V.LastAccessed > " + DBFactory.GetDateSyntax(m_eDataProviderType, dtTargetDate.ToString("MM/dd/yyyy hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture));

            string strSQL_AccessedTransformationPKVersions = "";

            // The two branches select the same rows; the SQL Server branch wraps the first join in
            // parentheses, which this provider needs when chaining two inner joins.
            if (m_eDataProviderType != DataProviderType.SQLServer)
            {
                strSQL_AccessedTransformationPKVersions = "SELECT BV.PKVersion, BrandPKVersion, BV.BrandID"
                            + " From [BrandVersions] AS BV INNER JOIN Versions AS V ON BV.BrandPKVersion = V.PKVersion"
                            + " INNER JOIN SynchronizedPKBrandVersionInfo AS SV ON V.PKVersion = SV.PKVersion AND IsTransformationRelease = 1"
                            + " WHERE BV.ConfiguratorType = " + configuratorType.ToString()
                            + " AND BV.PKVersion = BV.BrandPKVersion"
                            + " AND BV.CanPurge = " + DBFactory.GetBoolSyntax(m_eDataProviderType, true)
                            + " AND V.LastAccessed <= " + DBFactory.GetDateSyntax(m_eDataProviderType, dtTargetDate.ToString("MM/dd/yyyy hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
            }
            else
            {
                strSQL_AccessedTransformationPKVersions =
                    " SELECT BV.PKVersion, BrandPKVersion, BV.BrandID" +
                    "    From ([BrandVersions] as BV" +
                    "   INNER JOIN [Versions] as V ON BV.BrandPKVersion = V.PKVersion )" +
                    "  INNER JOIN [SynchronizedPKBrandVersionInfo] as SV ON ( V.PKVersion = SV.PKVersion AND IsTransformationRelease = 1 )" +
                    " WHERE BV.ConfiguratorType = " + configuratorType.ToString() +
                    " AND BV.PKVersion = BV.BrandPKVersion" +
                    " AND BV.CanPurge = " + DBFactory.GetBoolSyntax(m_eDataProviderType, true) +
                    " AND V.LastAccessed <= " + DBFactory.GetDateSyntax(m_eDataProviderType, dtTargetDate.ToString("MM/dd/yyyy hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
            }

            using (DbConnection oLocalDBConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                oLocalDBConnection.Open();

                // If the full brand-version query fails, allVersions keeps whatever the helper set
                // and none of the retention rules run; only an empty successful result yields null
                // rather than an empty list.
                if (RunPKBrandDependenciesQuery(oLocalDBConnection, strSQL_AllBrandVersions + " ORDER BY BV.BrandPKVersion ASC", out allVersions))
                {
                    // Make sure we kept the current Version.
                    var currentVersion = allVersions.OrderByDescending(oDep => oDep.PKVersion).FirstOrDefault();
                    // A null return, not an empty list, means there are no brand versions at all
                    // for this configurator type, so callers must check for null before iterating.
                    if (currentVersion == null)
                    {
                        // No versions to purge. Return empty data.
                        return null;
                    }
                    else
                    {
                        currentVersionDependencies.Add(currentVersion);
                        PostMessageToLogFile("Following PKVersion and Brands should be retained because they are the latest PK:" + Environment.NewLine
                            + DisplayPKBrandDependencyDetails(currentVersionDependencies), "GetAutoPKTargets", false);
                    }

                    // Get Accessed Dates
                    RunPKBrandDependenciesQuery(oLocalDBConnection, strSQL_LastAccessedDateVersions, out recentlyAccessedVersions);
                    if (recentlyAccessedVersions.Count > 0)
                    {
                        PostMessageToLogFile("Following PKVersions and Brands should be retained because they have been recently accessed."
                             + Environment.NewLine + DisplayPKBrandDependencyDetails(recentlyAccessedVersions), "GetAutoPKTargets", false);
                        currentVersionDependencies.AddPKBrandDependenciesList(recentlyAccessedVersions);
                    }

                    // Get pk_access.txt file last accessed dates
                    if (allVersions.Count > 0)
                    {
                        PKBrandDependenciesList recentlyAccessedFileSystemVersions = new PKBrandDependenciesList();
                        foreach (var version in allVersions)
                        {
                            // A database LastAccessed date can be stale, so the pk_access.txt file
                            // in the working folder is also checked, and any version whose file is
                            // newer than the cutoff is kept.
                            DateTime accessedDate = GetFileSystemAccessedDate(version.PKVersion, GetWorkingPath(configuratorID, version.PKVersion));
                            // DateTime.MinValue means no access date could be read; such versions
                            // are not kept on file evidence alone.
                            if (accessedDate != DateTime.MinValue && accessedDate > dtTargetDate)
                            {
                                recentlyAccessedFileSystemVersions.Add(version);
                            }
                        }

                        if (recentlyAccessedFileSystemVersions.Count() > 0)
                        {
                            PostMessageToLogFile("The following PKs cannot be removed since the pk_access.txt file says it has been accessed recently: "
                                 + Environment.NewLine + DisplayPKBrandDependencyDetails(recentlyAccessedFileSystemVersions), "GetAutoPKTargets", false);
                            currentVersionDependencies.AddPKBrandDependenciesList(recentlyAccessedFileSystemVersions);
                        }
                    }

                    // Find out if any other version that needs to be maintained is dependent on this version.
                    foreach (var version in currentVersionDependencies)
                    {
                        // Passing null for the brand with the filter off returns every brand's
                        // dependency of this PK version.
                        recentlyAccessedVersions = GetBrandPKThatDependsOnThisPK(configuratorType, version.PKVersion, oLocalDBConnection, null, false);
                        if (recentlyAccessedVersions.Count() > 0)
                        {
                            PostMessageToLogFile(string.Format("Following PKVersions and Brands should be retained because they are dependencies of PK:{0}", version.PKVersion)
                                + Environment.NewLine + DisplayPKBrandDependencyDetails(recentlyAccessedVersions), "GetAutoPKTargets", false);
                            overallDependencies.AddPKBrandDependenciesList(recentlyAccessedVersions);
                        }
                    }

                    // Merge information about all versions that need to be maintained.
                    if (overallDependencies.Count() > 0)
                    {
                        currentVersionDependencies.AddPKBrandDependenciesList(overallDependencies);
                    }

                    if (allVersions.Count > 0)
                    {
                        // Get top PKs.
                        topVersions = GetTopPKBrandVersions(oLocalDBConnection, configuratorType, currentVersion.PKVersion, AutoPKManagementClientVersionsToKeep);
                        if (topVersions.Count() > 0)
                        {
                            PostMessageToLogFile("AutoPKManagementClientVersionsToKeep setting is set to " + AutoPKManagementClientVersionsToKeep.ToString()
                                + ", the following brand versions cannot be purged:" + Environment.NewLine + DisplayPKBrandDependencyDetails(topVersions), "GetAutoPKTargets", false);
                        }
                    }

                    // Get Unpurgeable versions based on smartbranding rules OR the version is the latest PK
                    if (RunPKBrandDependenciesQuery(oLocalDBConnection, strSQL_CannotPurgeVersions, out recentlyAccessedVersions) && recentlyAccessedVersions.Count > 0)
                    {
                        PostMessageToLogFile("The following PKs cannot be removed because CanPurge = 0 in their BrandVersion records, either because of PK dependencies or catalog version filtering rules: "
                             + Environment.NewLine + DisplayPKBrandDependencyDetails(recentlyAccessedVersions), "GetAutoPKTargets", false);
                        topVersions.AddPKBrandDependenciesList(recentlyAccessedVersions);
                    }


                    // Get versions not to be deleted (transformation release PK's).
                    if (RunPKBrandDependenciesQuery(oLocalDBConnection, strSQL_AccessedTransformationPKVersions, out recentlyAccessedVersions) && recentlyAccessedVersions.Count() > 0)
                    {
                        PostMessageToLogFile("The following overall PKs cannot be removed because they are transformation PKs: " + Environment.NewLine + DisplayPKBrandDependencyDetails(recentlyAccessedVersions), "GetAutoPKTargets", false);
                        topVersions.AddPKBrandDependenciesList(recentlyAccessedVersions);
                    }

                    // A fresh list is used so that the dependency results from the earlier pass
                    // are not merged into topVersions twice.
                    overallDependencies = new PKBrandDependenciesList();

                    // Now that we have found all versions that can (see above) be purged, see if it has a dependency that should be prevented from purging.
                    foreach (var version in topVersions)
                    {
                        foreach (int brandID in version.Brands)
                        {
                            recentlyAccessedVersions = GetBrandPKThatDependsOnThisPK(configuratorType, version.PKVersion, oLocalDBConnection, brandID, true);
                            if (recentlyAccessedVersions.Count() > 0)
                            {
                                PostMessageToLogFile(string.Format("The following overall PKs cannot be removed based on dependency checks of PKVersion: {0} and Brand: {1}: ", version.PKVersion, brandID) + Environment.NewLine + DisplayPKBrandDependencyDetails(recentlyAccessedVersions), "GetAutoPKTargets", false);
                                overallDependencies.AddPKBrandDependenciesList(recentlyAccessedVersions);
                            }
                        }
                    }

                    if (overallDependencies.Count() > 0)
                    {
                        topVersions.AddPKBrandDependenciesList(overallDependencies);
                    }

                    // Now make a list of versions to keep, that we can compare with all versions to find which ones to delete.
                    toKeepDependencies.AddPKBrandDependenciesList(currentVersionDependencies);
                    toKeepDependencies.AddPKBrandDependenciesList(topVersions);
                    #region Process Summary Log
                    PostMessageToLogFile("List of PK and Brands which should be retained:" + Environment.NewLine
                        + DisplayPKBrandDependencyDetails(toKeepDependencies), "GetAutoPKTargets", false);
                    #endregion Process Summary Log
                    // Remove versions from master list (allVersions) that need to be kept.
                    RemoveVersionsFromList(allVersions, toKeepDependencies, true);
                }

                return allVersions;
            }
        }

        /// <summary>
        /// Gets formatted string for pk and brands specified
        /// </summary>
        /// <param name="brandVersion">List of versions</param>
        /// <returns>string that is grouped by brands</returns>
        private string DisplayPKBrandDependencyDetails(PKBrandDependenciesList brandVersion)
        {
            StringBuilder sb = new StringBuilder();
            // The output has one line per PK version, listing all of its brands joined by commas
            // across entries.
            foreach (var group in brandVersion.GroupBy(obj => obj.PKVersion))
            {
                sb.AppendLine("PKVersion: " + group.Key);
                sb.Append(" Brands: ");
                StringBuilder sBrands = new StringBuilder();
                foreach (var version in group)
                {
                    if (sBrands.Length > 0)
                        sBrands.Append(",");
                    // Aggregate without a seed throws on an empty sequence, so every dependency
                    // passed in must hold at least one brand.
                    sBrands.Append(version.Brands.Select(obj => obj.ToString()).Aggregate((s1, s2) => s1 + "," + s2));

                }
                sb.Append(sBrands.ToString());

                sb.AppendLine();
            }

            return sb.ToString();
        }

        /// <summary>
        /// Get the list of PK versions that depends on the specified pkVersion for the given
        /// configuratorType from the local PKDependencies table.
        /// </summary>
        /// <param name="configuratorType">Configuratory Type to get the dependencies for.</param>
        /// <param name="pkVersion">PK version to get the dependencies for.</param>
        /// <param name="oleConnection">ADO.NET DbConnection object created with DBFactory.</param>
        /// <param name="brandID">BrandID to get the dependencies for.</param>
        /// <param name="includeBrandSpecificFilter">if true, restrict query by BrandID.</param>
        /// <returns>Container of PKVersion's that depend on it.</returns>
        private PKBrandDependenciesList GetBrandPKThatDependsOnThisPK(int configuratorType, int pkVersion, DbConnection oleConnection, int? brandID, bool includeBrandSpecificFilter)
        {
            PKBrandDependenciesList dependencies = new PKBrandDependenciesList();

            // The tab after SELECT is only whitespace inside the query text.
            string strPKDependenciesQuery = "SELECT\tPKDependency, BrandID FROM PKDependencies WHERE ConfiguratorType = " + configuratorType.ToString() + " AND PKVersion = " + pkVersion.ToString();
            // brandID must have a value when the filter is on, otherwise .Value throws.
            if (includeBrandSpecificFilter)
                strPKDependenciesQuery += " AND BrandID = " + brandID.Value.ToString();

            if (oleConnection.State != System.Data.ConnectionState.Open)
                oleConnection.Open();

            using (DbCommand oPKDependenciesCommand = DBFactory.GetCommand(m_eDataProviderType, strPKDependenciesQuery, oleConnection))
            {
                using (DbDataReader oPKDependenciesReader = oPKDependenciesCommand.ExecuteReader())
                {
                    while (oPKDependenciesReader.Read())
                    {
                        int dependencyBrandID;
                        int dependencyPKVersion;
                        // Check if dependcy exists AND brand exists AND its a valid integer.
                        if (oPKDependenciesReader["PKDependency"] != DBNull.Value
                            && oPKDependenciesReader["BrandID"] != DBNull.Value
                            && int.TryParse(oPKDependenciesReader["BrandID"].ToString(), out dependencyBrandID)
                            && int.TryParse(oPKDependenciesReader["PKDependency"].ToString(), out dependencyPKVersion))
                        {
                            // Rows are grouped by dependency PK version and each brand is added
                            // once, so a repeated row causes no duplicate entries.
                            var dependency = dependencies.GetPKBrandDependencies(dependencyPKVersion);
                            if (dependency == null)
                            {
                                dependency = new PKBrandDependencies(dependencyPKVersion);
                                dependencies.Add(dependency);
                            }
                            if (!dependency.Brands.Contains(dependencyBrandID))
                            {
                                dependency.Brands.Add(dependencyBrandID);
                            }
                        }
                    }
                }
            }
            return dependencies;
        }

        #endregion
    }   //end class AutoloaderLib
}   //end namespace ZALDETIA.AutoloaderLib
