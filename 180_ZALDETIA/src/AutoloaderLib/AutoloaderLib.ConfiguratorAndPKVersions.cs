/*
 * Fetches files, version numbers and access data from the update server through the data access
 * module, and reads or updates version data in the local database. Server-facing methods share one
 * pattern. They create m_oDataAccessModule on first use, stop with a failure result when the
 * session ID is not valid, call the module with UpdateServer and SessionID, and log when the
 * returned code is not Success. Local queries open a connection from DBFactory using
 * m_eDataProviderType and Connection_String. GetAutoPKTargets combines local Versions data, PK
 * dependency lookups and pk_access.txt files to choose removable PK versions. DeletePK then
 * removes a chosen version from the database, from the working directory and from stale directory
 * junctions.
 */
using System;
using System.IO;
using System.Data;
using System.Data.OleDb;
using System.Data.Common;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Runtime.InteropServices;
using System.Text;
using BinaryDiff;
using ZALDETIA.Autoloader;
using ZALDETIA.AutoloaderLib.transformation;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        // P/Invoke constants
        //
        protected const int OPEN_EXISTING = 0x3;
        /// <summary>
        /// Flags for the CreateFile call in GetTargetDir. Backup semantics lets a directory be
        /// opened as a handle, and open-reparse-point opens the junction itself instead of
        /// following it to its target.
        /// </summary>
        protected const int FILE_FLAG_BACKUP_SEMANTICS = 0x2000000;
        protected const int FILE_FLAG_OPEN_REPARSE_POINT = 0x200000;

        #region File Methods
        /// <summary>
        /// Forwards with no secondary name and with the data cache turned off. See the full
        /// overload for how the lookup key and the retry work.
        /// </summary>
        [Obsolete("This function appears to not be used anymore")]
        public bool GetChunkedNCompressed(
            ref byte[] fileChunkNCompress,
            string fileName,
            int index,
            ref int FileZipType,
            out DownloadSources DownloadSource)
        {
            return (GetChunkedNCompressed(
                ref fileChunkNCompress,
                fileName,
                index,
                "",
                ref FileZipType,
                false,
                out DownloadSource));
        }

        /// <summary>
        /// Same as the overload above, but passes filename2 through; the data cache stays off.
        /// </summary>
        [Obsolete("This function appears to not be used anymore")]
        public bool GetChunkedNCompressed(
            ref byte[] fileChunkNCompress,
            string fileName,
            int index,
            string filename2,
            ref int FileZipType,
            out DownloadSources DownloadSource)
        {
            return (GetChunkedNCompressed(
                ref fileChunkNCompress,
                fileName,
                index,
                filename2,
                ref FileZipType,
                false,
                out DownloadSource));
        }

        [Obsolete("This function appears to not be used anymore")]
        public bool GetChunkedNCompressed(
            ref byte[] fileChunkNCompress,
            string fileName,
            int index,
            string filename2,
            ref int FileZipType,
            bool UseDataCache,
            out DownloadSources DownloadSource)
        {
            // These locals only satisfy the ref parameters of the next overload, and whatever it
            // writes into them is dropped. The global data cache is not used on this path.
            AutoloaderReturnCode autoloaderRC = AutoloaderReturnCode.Success;
            Boolean fileInCache = false;
            return (GetChunkedNCompressed(
                ref fileChunkNCompress,
                fileName,
                index,
                filename2,
                ref FileZipType,
                UseDataCache,
                ref fileInCache,
                out DownloadSource,
                ref autoloaderRC,
                false));
        }

        [Obsolete("This function appears to not be used anymore")]
        public bool GetChunkedNCompressed(
            ref byte[] fileChunkNCompress,
            string fileName,
            int index,
            string filename2,
            ref int FileZipType,
            bool UseDataCache,
            ref bool FileInCache,
            out DownloadSources DownloadSource,
            ref AutoloaderReturnCode autoloaderRC, 
            bool useGlobalDataCache)
        {
            // Download from the web server is allowed in every cache role except
            // UpdateFromCacheOnly. A client in that role gets only what the data access module can
            // supply without the web server.
            return this.GetChunkedNCompressed(
                ref fileChunkNCompress,
                fileName,
                index,
                filename2,
                ref FileZipType,
                UseDataCache,
                ref FileInCache,
                out DownloadSource,
                ref autoloaderRC, 
                useGlobalDataCache, 
                !(this.CacheRole == CacheRoles.UpdateFromCacheOnly));
        }

        /// <summary>
        /// This method gets a file that was compressed on the server.
        /// It will use the index location to retrieve a file.  The calling function must honor the index offset.
        /// Example:  GetChunkedNCompressed(ref byte[] buffer, string fileName, (120*chunk), String filename2 = "", String UseDataCache = False, [ref] FileInCache = False)
        /// buffer is an array of bytes containing the data that is retrieved.
        /// filename is the name of the file being retrieved.
        /// 120*chunk will return bytes 120 through 240 where 180 is the chunk size
        /// filename2 is used for retrieving SQL Scripts to determine if the local cache should be checked when the file is retrieved.
        ///     UseDataCache is a boolean. If set to false, the data cache will not be checked for the data.  If the data is not found on the server, we will look in the local cache to attempt to find the file.
        ///     if true, the data will be checked locally first, then on the server.
        /// FileInCache is a boolean parameter.  Passing a boolean true will perform a check of only the local data cache. 
        /// </summary> 
        public bool GetChunkedNCompressed(
            ref byte[] fileChunkNCompress, //   (OUT)
            string fileName,  //   (IN  REQUIRED)
            int index, //   (IN  REQUIRED)
            string filename2,  //(IN OPTIONAL)
            ref int FileZipType, // Currently Depricated, pass empty ref int.
            bool UseDataCache,  // (IN OPTIONAL)
            ref bool FileInCache, // Return bool false if file was retrieved but not from cache, the cache was built from the file.  Return false when retrieved from server.
            out DownloadSources DownloadSource, // returned downloadSource value indiciating where the file was retrieved from.
            ref AutoloaderReturnCode autoloaderRC,
            bool useGlobalDataCache,
            bool allowDownloadFromWebServer)  
        {
            // Set before any early return, so a caller sees None whenever the method stops before
            // the end. The real source is assigned only in the last steps.
            DownloadSource = DownloadSources.None;

            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            // An invalid session ends the call with false and leaves fileChunkNCompress as the
            // caller passed it.
            if (!IsSessionIdValid()) return false;

            string key_delimiter = "|";
            string lookup_key = fileName;
            // The server lookup key joins both names with a pipe. For fileName "a.sql" and
            // filename2 "b" the key is "a.sql|b"; with a null or empty filename2 it is just the
            // file name.
            if (filename2 != null && filename2 != "") lookup_key += key_delimiter + filename2;
            int downloadSourceInt = 0;

            //==================================================================

			fileChunkNCompress = m_oDataAccessModule.GetFileChunkNCompress(lookup_key, index, ref FileZipType, UpdateServer, SessionID, UseDataCache, ref FileInCache, out downloadSourceInt, out autoloaderRC, useGlobalDataCache, allowDownloadFromWebServer);

            // A string database error or a query timeout ends the call at once, without the
            // uncached retry below. fileChunkNCompress keeps whatever the module returned, and
            // DownloadSource stays None.
            if (autoloaderRC == AutoloaderReturnCode.CompleteUpdateStringDBError
                || autoloaderRC == AutoloaderReturnCode.CompleteUpdateQueryTimeout)
            {
                return false;
            }

            // If the method above was unable to retrieve the data, we will make a 
            // second attempt ignore any cached data
			if (fileChunkNCompress == null || fileChunkNCompress.Length == 0)
			{
                // A null or empty result triggers exactly one retry. The retry turns off both the
                // local and the global data cache and resets FileInCache, so a missing or stale
                // cache entry cannot by itself stop the file from being fetched.
                oLogUtil.PostMessage("Reattempting download for file " + fileName + ".", "AutoloaderLib.GetChunkedNCompressed");
				FileInCache = false;
				fileChunkNCompress = m_oDataAccessModule.GetFileChunkNCompress(lookup_key, index, ref FileZipType, UpdateServer, SessionID, false, ref FileInCache, out downloadSourceInt, out autoloaderRC, false, allowDownloadFromWebServer);

                // After the retry only a query timeout ends early. Every other code falls through,
                // and the result is judged by the null check below.
                if (autoloaderRC == AutoloaderReturnCode.CompleteUpdateQueryTimeout)
                {
                    return false;
                }
			}

            // The module reports the source as an int, which is cast straight to the
            // DownloadSources enum.
            DownloadSource = (DownloadSources)downloadSourceInt;

            // Success means only that the array is not null, so an empty array left by the retry
            // still returns true. Callers that need data must check the length themselves.
            if (fileChunkNCompress != null) return true;
            return false;
        }

        /// <summary>
        /// Older entry point. It builds the same pipe-joined lookup key but makes a single call
        /// with no retry, reports no download source, and hands the module's return code back
        /// through Arc.
        /// </summary>
        [Obsolete]
        public bool GetChunkedNCompressed(
            ref byte[] fileChunkNCompress,
            string fileName,
            int index,
            string filename2,
            ref int FileZipType,
            bool UseDataCache,
            ref bool FileInCache,
            ref AutoloaderReturnCode Arc)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;

            string key_delimiter = "|";
            string lookup_key = fileName;
            if (filename2 != null && filename2 != "") lookup_key += key_delimiter + filename2;

            fileChunkNCompress = m_oDataAccessModule.GetFileChunkNCompress(
                lookup_key,
                index,
                ref FileZipType,
                UpdateServer,
                SessionID,
                UseDataCache,
                ref FileInCache,
                out Arc);

            if (fileChunkNCompress != null)
                return true;
            else
                return false;
        }
        /// <summary>
        /// This method loads the file by chunks into the file stream passed in. 
        /// </summary>
        public bool GetFileChunked(ref FileStream fileStream, string fileName)
        {
            // Asks the server for the total size first, then requests consecutive byte ranges and
            // writes them to fileStream in order. Any missing or short chunk stops the copy with
            // false and leaves the stream open, holding the bytes written so far.
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;

            int nTotalSize = 0;
            AutoloaderReturnCode returnStatus;
            // chunk_size starts at the class-wide CHUNK_SIZE and is only ever reduced, for the
            // final chunk.
            int chunk_size = CHUNK_SIZE;


            // Get the file size and save to return parm
            returnStatus = m_oDataAccessModule.GetFileSize(
                out nTotalSize,
                fileName,
                UpdateServer,
                SessionID);

            // If the size cannot be read, nothing is written and the stream is left exactly as
            // passed in.
            if (returnStatus != AutoloaderReturnCode.Success)
            {
                return false;
            }

            // j is the byte offset of the next chunk and advances by chunk_size at the bottom of
            // the loop. A total size of zero skips the loop, so the stream is only flushed and
            // closed.
            for (int j = 0; j < nTotalSize; )
            {
                // Only the final chunk is shortened to the bytes that remain. With a chunk size of
                // 100 and a 250-byte file, reads start at 0, 100 and 200, and the last one asks
                // for 50. j then becomes 250 and the loop ends.
                if (((j + chunk_size) > nTotalSize) && (j < nTotalSize))
                {
                    chunk_size = nTotalSize - j;
                }

                byte[] buffer = m_oDataAccessModule.GetFileChunk(
                    fileName,
                    j,
                    chunk_size,
                    UpdateServer,
                    SessionID);
                if (buffer != null)
                {
                    // A chunk of any length other than the one requested is treated as a failure
                    // rather than written, so the output never gets a gap or an overlap.
                    if (buffer.Length != chunk_size)
                    {
                        oLogUtil.PostMessage("Failed getting chunk " + j + " for file " + fileName, "AutoloaderLib.GetFileChunked");
                        return false;
                    }
                    else
                    {
                        fileStream.Write(buffer, 0, chunk_size);
                    }
                }
                else
                {
                    oLogUtil.PostMessage("Failed getting chunk " + j + " for file " + fileName, "AutoloaderLib.GetFileChunked");
                    return false;
                }

                j += chunk_size;

            }//end for

            // The stream passed by ref is closed here on success, so the caller cannot write to it
            // afterwards.
            fileStream.Flush();
            fileStream.Close();
            return true;
        }


        #endregion

        #region DB Methods

        /// <summary>
        /// Reads the version of the local database at DatabaseLocation through the shared
        /// GetCurrentDBVersion helper.
        /// </summary>
        [Obsolete]
        public int GetCurrentCenterpointDBVersion()
        {
            return this.GetCurrentDBVersion(this.DatabaseLocation);
        }

        /// <summary>
        /// Returns the local reporting database version. It uses the SQLite reader when
        /// RootDirectory holds the SQLite form, and otherwise the generic reader on RootDirectory
        /// plus REPORTING_DB.
        /// </summary>
        public int GetCurrentReportingDBVersion()
        {
            if (ReportingDatabaseIsSQLite(this.RootDirectory))
                return GetCurrentReportingSQLiteDBVersion();
            else
                return GetCurrentDBVersion(this.RootDirectory + REPORTING_DB);
        }

        private int GetCurrentReportingSQLiteDBVersion()
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            // The password is fetched from the server on every call and kept in m_sReportingDBPwd,
            // where CreateReportingDatFile can reuse it. If the server call fails, the version is
            // reported as -1.
            if (this.m_oDataAccessModule.GetReportingDBPassword(out this.m_sReportingDBPwd, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
            {
                string sModuleLocation = REPORTING_SQLITE_DB;
                string sConnection = LocalDatabaseHelper.BuildSQLiteConnectionString(this.RootDirectory + sModuleLocation, this.m_sReportingDBPwd);

                return GetSQLiteCurrentDBVersion(sModuleLocation, sConnection);
            }
            else
                return -1;
        }

        /// <summary>
        /// Compacts and repairs the database at DatabaseLocation. An exception from the compaction
        /// is caught, turned into the error text and logged rather than passed on.
        /// </summary>
        public void PerformDBCompact()
        {
            string error = "";

            try
            {
                DBFactory.CompactDatabase(DataProviderType, DatabaseLocation, out error);
            }
            catch (Exception ex)
            {
                error = "Failed to compact and repair Centerpoint database before update: " + ex.Message + System.Environment.NewLine + ex.StackTrace + System.Environment.NewLine + (ex.InnerException != null ? ex.InnerException.Message : "");
            }
            // This log line is written whether or not compaction failed. After an exception, error
            // holds the message, the stack trace and any inner message.
            PostMessageToLogFile(DatabaseLocation + ": " + error, "AutoloaderLib.PerformDBCompact");
        }

        public void CreateCenterpointDatFile(string directory, string passwordFileName, string password)
        {
            // directory and passwordFileName are joined with a backslash, so a directory that
            // already ends in one gives a doubled separator.
            LocalDatabaseHelper.SaveCenterpointLocalDBPasswordToFile(directory + "\\" + passwordFileName, password);
        }

        public void CreateReportingDatFile(string directory)
        {
            // A password cached by an earlier server call is reused. Only when it is empty is the
            // server asked, and a failed request returns without writing reporting.dat.
            if (String.IsNullOrEmpty(this.m_sReportingDBPwd))
            {
                if (m_oDataAccessModule == null)
                    InitDataAccessModule();

                if (this.m_oDataAccessModule.GetReportingDBPassword(out this.m_sReportingDBPwd, UpdateServer, SessionID) != AutoloaderReturnCode.Success)
                    return;
            }

            LocalDatabaseHelper.SaveReportLocalDBPasswordToFile(Path.Combine(directory, "reporting.dat"), this.m_sReportingDBPwd);
        }

        /// <summary>
        /// Writes newVersion into the DBVersions row with ID 1, in the column named tableName plus
        /// "_Version"; for tableName "Parts" the column is Parts_Version. Any failure, including a
        /// missing column, is logged and swallowed, so the caller gets no signal.
        /// </summary>
        public void UpdateLocalDBTableVersion(String dbName, String dbPath, String tableName, Int32 newVersion, DBStruct db)
        {
            try
            {
                DataProviderType dataProviderType = DBFactory.GetDataProviderType(this.RootDirectory + dbPath);
                // dbPath is passed for both path arguments of the connection helper, and the
                // password comes from the DBStruct.
                string connection_string = BuildSQLToAccessDBConnection(dbPath, dbPath, db.PasswordAccessKey);
                String versionsField = tableName + "_Version";

                using (IDbConnection dbConnection = DBFactory.GetConnection(dataProviderType, connection_string))
                {
                    dbConnection.Open();
                    // ID is selected with the version column so the adapter and command builder
                    // have a key for the update. This also puts the version at column index 1.
                    String sql = "SELECT ID, " + versionsField + " FROM DBVersions WHERE ID = 1";

                    using (DbCommand dbCommand = DBFactory.GetCommand(dataProviderType, sql, dbConnection))
                    {
                        dbCommand.CommandType = CommandType.Text;

                        using (DbDataAdapter adapter = DBFactory.GetDataAdapter(dataProviderType, dbCommand))
                        {
                            // The command builder supplies the UPDATE statement the adapter uses
                            // in Update below, so it stays in scope until that call finishes.
                            using (DbCommandBuilder builder = DBFactory.GetCommandBuilder(dataProviderType, adapter))
                            {
                                DataSet ds = new DataSet();
                                adapter.Fill(ds);

                                // The version is written only when exactly one row exists.
                                // Otherwise Update sends no changes.
                                if (ds.Tables[0].Rows.Count == 1)
                                {
                                    ds.Tables[0].Rows[0][1] = newVersion;
                                }
                                adapter.Update(ds);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage("Failed to read DBVersions table from " + dbName + ": " + ex.Message, "AutoloaderLib.UpdateLocalDBTableVersion");
            }
        }

        #endregion

        #region Configurator Methods
        /// <summary>
        /// Get the current version of the configurator
        /// </summary>
        /// <returns>CurrentConfiguratorVer</returns>
        public int GetCurrentConfiguratorVer()
        {
            return GetCurrentConfiguratorVer(ConfiguratorID);
        }

        /// <summary>
        /// Get the configurator ID by ConfiguratorType
        /// </summary>
        /// <returns>ConfiguratorID Guid</returns>
        public int GetConfiguratorType(Guid configuratorID)
        {
            // Returns the ConfiguratorType of the given configurator from the local Configurators
            // table, or 0 when no row matches. Only the first matching row is read.
            int configuratorType = 0;

            DbConnection SQLConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);

            SQLConnection.Open();
            // The GUID literal is formatted by DBFactory for the active m_eDataProviderType.
            string sql = "select ConfiguratorType from Configurators where ConfiguratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID);
            DbCommand SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sql, SQLConnection);
            SQLCmd.CommandType = CommandType.Text;
            DbDataReader RecordSet = SQLCmd.ExecuteReader();

            if (RecordSet.Read())
            {
                configuratorType = RecordSet.GetInt32(0);
            }
            else
            {
                oLogUtil.PostMessage("Failed to get local configurator type", "AutoloaderLib.GetConfiguratorType");
                configuratorType = 0;
            }
            RecordSet.Close();
            SQLConnection.Close();
            return configuratorType;
        }

        /// <summary>
        /// Get the current version of a specific configurator in the Versions table
        /// </summary>
        /// <returns>CurrentConfiguratorVer</returns>
        public int GetCurrentConfiguratorVer(Guid configuratorID)
        {
            // Returns the highest Version stored locally for the configurator, or 0 when it has
            // none.
            DbConnection SQLConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
            SQLConnection.Open();
            // max() yields one row even when no version matches, holding NULL. That is why the
            // IsDBNull branch below is the usual path for a configurator with no versions.
            string sql = "select max(Version) from Versions where ConfiguratorID = '" + configuratorID.ToString() + "'";
            DbCommand SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sql, SQLConnection);
            SQLCmd.CommandType = CommandType.Text;
            DbDataReader RecordSet = SQLCmd.ExecuteReader();

            int CurrentConfiguratorVer;
            if (RecordSet.Read())
            {
                if (!RecordSet.IsDBNull(0))
                {
                    CurrentConfiguratorVer = RecordSet.GetInt32(0);
                }
                else
                {
                    oLogUtil.PostMessage("Failed to get local configurator version", "AutoloaderLib.GetCurrentConfiguratorVer");
                    CurrentConfiguratorVer = 0;
                }
            }
            else
            {
                oLogUtil.PostMessage("Failed to get local configurator version", "AutoloaderLib.GetCurrentConfiguratorVer");
                CurrentConfiguratorVer = 0;
            }
            RecordSet.Close();
            SQLConnection.Close();
            return CurrentConfiguratorVer;
        }


        /// <summary>
        /// Get the current PK version
        /// </summary>
        /// <returns>CurrentConfiguratorVer</returns>
        public int GetCurrentPKVer()
        {
            return GetCurrentPKVer(ConfiguratorID);
        }

        /// <summary>
        ///  Get the current PK version for a configurator
        /// </summary>
        /// <returns>CurrentConfiguratorVer</returns>
        public int GetCurrentPKVer(Guid configuratorID)
        {
            // Same pattern as GetCurrentConfiguratorVer, but over PKVersion. It returns the
            // highest PK version stored locally for the configurator, or 0 when there is none.
            DbConnection SQLConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
            SQLConnection.Open();
            string sql = "select max(PKVersion) from Versions where ConfiguratorID = '" + configuratorID.ToString() + "'"; // Get local version of configurator
            DbCommand SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sql, SQLConnection);
            SQLCmd.CommandType = CommandType.Text;
            DbDataReader RecordSet = SQLCmd.ExecuteReader();

            int CurrentConfiguratorVer;
            if (RecordSet.Read())
            {
                if (!RecordSet.IsDBNull(0))
                {
                    CurrentConfiguratorVer = RecordSet.GetInt32(0);
                }
                else
                {
                    oLogUtil.PostMessage("Failed to get local configurator version", "AutoloaderLib.GetCurrentPKVer");
                    CurrentConfiguratorVer = 0;
                }
            }
            else
            {
                oLogUtil.PostMessage("Failed to get local product knowledge version", "AutoloaderLib.GetCurrentPKVer");
                CurrentConfiguratorVer = 0;
            }
            RecordSet.Close();
            SQLConnection.Close();
            return CurrentConfiguratorVer;
        }

        /// <summary>
        /// Checks if Current PK Version already exits
        /// </summary>
        /// <param name="Configurator, PKNumber"></param>
        /// <returns>VersionId</returns>
        public Guid IsCurrentPKVerExist(Guid configuratorID, Int32 pkNumber)
        {
            // Returns the VersionID of the Versions row that matches both the configurator and the
            // PK number, or Guid.Empty when none exists. If several rows match, only the first is
            // used.
            DbConnection SQLConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
            SQLConnection.Open();
            Guid VersionId = Guid.Empty;
            // Get local version of configurator
            string sql = "SELECT * FROM Versions WHERE " +
                         "ConfiguratorID = '" + configuratorID.ToString() + "' AND " +
                         "PKVersion = " + pkNumber.ToString();

            DbCommand SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sql, SQLConnection);
            SQLCmd.CommandType = CommandType.Text;
            DbDataReader RecordSet = SQLCmd.ExecuteReader();
            if (RecordSet.Read())
            {
                // The column value is cast directly to Guid, so the provider must return VersionID
                // as a Guid value.
                VersionId = (Guid)(RecordSet["VersionID"]);
            }
            else
            {
                oLogUtil.PostMessage("Failed to find local product knowledge version #" + pkNumber.ToString(), "AutoloaderLib.GetCurrentPKVer");
            }
            RecordSet.Close();
            SQLConnection.Close();
            return VersionId;
        }

        /// <summary>
        /// Triggers a configurator, db, pk version check with the server.  The call could pull back down new working directories for the config.
        /// </summary>
        /// <returns></returns>
        private bool GetMostRecentConfiguratorPKInformation(
            ref int configuratorVersion,
            ref string workingPath,
            ref int pkVersion,
            ref bool UserHasAccessToAllBrands,
            ref Int32[] UserBrands,
            Guid configuratorID,
            Guid UserID)
        {
            // Get the latest version from server
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;

            // The server fills all five values through out parameters. The method returns true
            // only on Success; otherwise the values are whatever the module assigned.
            AutoloaderReturnCode returnCode = m_oDataAccessModule.GetCurrentConfiguratorPKInformation(
                out configuratorVersion,
                out workingPath,
                out pkVersion,
                out UserHasAccessToAllBrands,
                out UserBrands,
                configuratorID,
                UserID,
                true,
                UpdateServer,
                SessionID);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest configurator version from server " + UpdateServer, "AutoloaderLib.GetMostRecentConfiguratorVer");
            }

            return false;
        }

        public bool GetCurrentTransformationPKInformation(out SynchronizedPKBrandVersionInfoList ReturnList)
        {
            // The list is created before any check, so callers always receive a non-null list. It
            // stays empty when the server call is skipped or fails.
            ReturnList = new SynchronizedPKBrandVersionInfoList();
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;

            string serializedList = "";

            AutoloaderReturnCode returnCode = m_oDataAccessModule.GetCurrentTransformationPKInformation(
                out serializedList,
                UpdateServer,
                SessionID);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                // The server sends the list as one serialized string, which is loaded only on
                // Success.
                ReturnList.LoadSerialization(serializedList);
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest transformation PK info from server " + UpdateServer, "AutoloaderLib.GetMostRecentConfiguratorVer");
            }

            return false;
        }

        public bool GetMostRecentConfiguratorVer(
            ref int configuratorVersion,
            ref string workingPath,
            Guid UserID)
        {
            // Uses this instance's ConfiguratorID as the configurator to check.
            return GetMostRecentConfiguratorVer(ref configuratorVersion, ref workingPath, ConfiguratorID, UserID);
        }


        /// <summary>
        /// Triggers a configurator version check with the server
        /// </summary>
        /// <returns></returns>
        public bool GetMostRecentConfiguratorVer(
            ref int configuratorVersion,
            ref string workingPath,
            Guid configuratorID,
             Guid UserID)
        {

            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;


            // Asks the server for the newest configurator version and its working path for this
            // user. Both ref values are overwritten by the module's out parameters whenever the
            // call returns, whatever the result code.
            AutoloaderReturnCode returnCode = this.m_oDataAccessModule.GetCurrentConfiguratorVersion(
                out configuratorVersion,
                out workingPath,
                configuratorID,
                UserID,
                UpdateServer,
                SessionID);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest configurator version from server " + UpdateServer, "AutoloaderLib.GetMostRecentConfiguratorVer");
            }

            return false;
        }

        #endregion

        #region Get Local DB/PK Version Methods

        /// <summary>
        /// Triggers a centerpoint db version check with the server
        /// </summary>
        /// <returns></returns>
        [Obsolete]
        public bool GetMostRecentCenterpointDBVersion(ref int dbVersion)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;

            // dbVersion is written by the module's out parameter; true is returned only on
            // Success.
            AutoloaderReturnCode returnCode = m_oDataAccessModule.GetCurrentCenterpointDBVersion(out dbVersion, UpdateServer, SessionID);
            if (returnCode == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest centerpoint database version from server " + UpdateServer, "AutoloaderLib.GetMostRecentCenterpointDBVersion");
            }

            return false;
        }

        public void GetMostRecentReportingDBVersionAndPKVendors(out bool reportingSuccess, out int reportingVersion, out bool vendorSuccess, out string[] vendorBackendNames)
        {
            // All outputs get failure defaults first, so an invalid session returns false, 0 and
            // null without calling the server.
            reportingSuccess = false;
            reportingVersion = 0;
            vendorSuccess = false;
            vendorBackendNames = null;

            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return;

            AutoloaderReturnCode reportingReturnCode = AutoloaderReturnCode.UserError;
            AutoloaderReturnCode vendorReturnCode = AutoloaderReturnCode.UserError;

            // One server call answers two separate questions, each with its own return code. The
            // reporting version can succeed while the vendor list fails, and each failure is
            // logged on its own.
            m_oDataAccessModule.GetReportingDBVersionAndPKVendors(
                out reportingReturnCode,
                out reportingVersion,
                out vendorReturnCode,
                out vendorBackendNames,
                UpdateServer,
                SessionID);

            if (reportingReturnCode == AutoloaderReturnCode.Success)
            {
                reportingSuccess = true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest reporting database version from server " + UpdateServer, "AutoloaderLib.GetMostRecentReportingDBVersionAndPKVendors");
                reportingSuccess = false;
            }
            if (vendorReturnCode == AutoloaderReturnCode.Success)
            {
                vendorSuccess = true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get the latest PK vendor list from server " + UpdateServer, "AutoloaderLib.GetMostRecentReportingDBVersionAndPKVendors");
                vendorSuccess = false;
            }
        }

        /// <summary>
        /// Loads the brand versions for the configurator, PK version and user from the server into
        /// BrandVersions. A Success with an empty XML string returns true and leaves BrandVersions
        /// as it was.
        /// </summary>
        public bool GetBrandVersions(ref BrandVersionList BrandVersions, Guid gConfiguratorID, int iPKVersion, Guid gUserID)
        {

            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            string sXML = string.Empty;

            AutoloaderReturnCode returnCode = this.m_oDataAccessModule.GetBrandVersions(
                out sXML,
                gConfiguratorID,
                iPKVersion,
                gUserID,
                UpdateServer,
                SessionID);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                if (!string.IsNullOrEmpty(sXML))
                {
                    BrandVersions.LoadSerialization(sXML);
                }
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get brand version information from server " + UpdateServer, "AutoloaderLib.GetBrandVersions");
            }

            return false;
        }

        public bool GetMostRecentPKVer(
            ref int pkVersion,
            Guid UserID)
        {
            return GetMostRecentPKVer(ref pkVersion, ConfiguratorID, UserID);
        }

        public bool GetMostRecentPKVer(
                ref int pkVersion,
                Guid configuratorID,
                Guid UserID)
        {

            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid()) return false;

            // pkVersion is overwritten by the module's out parameter, and true is returned only on
            // Success.
            AutoloaderReturnCode returnCode = m_oDataAccessModule.GetCurrentPKVersion(
                out pkVersion,
                configuratorID,
                UserID,
                true,
                UpdateServer,
                SessionID);

            if (returnCode == AutoloaderReturnCode.Success)
            {
                return true;
            }
            else
            {
                oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetMostRecentPKVer");
            }

            return false;
        }

        public int GetCurrentPKVersion(int configuratorType)
        {
            // Finds the PK version of the configurator, of the given type, whose CurrentVersion
            // points at a Versions row. It returns 0 when no such pair exists, and only the first
            // row is read.
            int pkVersion = 0;
            DbConnection SQLConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
            SQLConnection.Open();
            string sql = "Select Versions.PKVersion FROM Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID where Configurators.CurrentVersion = Versions.VersionID AND Configurators.ConfiguratorType = " + configuratorType.ToString();
            DbCommand SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sql, SQLConnection);
            DbDataReader RecordSet = SQLCmd.ExecuteReader();

            if (RecordSet.Read())
            {
                pkVersion = RecordSet.GetInt32(0);
            }
            RecordSet.Close();
            SQLConnection.Close();
            return pkVersion;
        
        }

        /// <summary>
        /// Builds the list of PK versions to remove in stages. It starts from versions whose
        /// LastAccessed is on or before the threshold. It then drops any version the given PK
        /// depends on, any that predates dependency tracking, and any that pk_access.txt shows as
        /// recently used. Finally it drops any version a kept PK depends on and any transformation
        /// release. Each stage only shrinks the list.
        /// </summary>
        public List<Int32> GetAutoPKTargets(Guid configuratorID, int PKVersion, int DaysToKeepPK)
        {
            //
            // This function returns the PK versions that can be automatically removed.            
            //
            List<Int32> removeList = new List<Int32>();
            List<Int32> allPkVersions = new List<Int32>();
            DbDataReader RecordSet = null;
            DbConnection SQLConnection = null;
            // Threshold is midnight of today minus DaysToKeepPK days. With 30 days to keep, any
            // version last accessed at or before midnight 30 days ago is a candidate.
            DateTime Threshold = DateTime.Today.AddDays(-1 * DaysToKeepPK);
            Int32 configuratorType = GetConfiguratorType(configuratorID);
            // These are the versions the given PKVersion needs; the first filter below keeps all
            // of them.
            List<int> currentPKDependencies = GetPKDependencies(configuratorType, PKVersion, false);

            try
            {
                //
                // Take all the PK version older than number of days to keep. Also all new/copied
                // collections should also get a date on creation.
                //
                string sqlString = "SELECT PKVersion FROM Versions WHERE configuratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID);
                // The threshold is formatted with the invariant culture and wrapped by DBFactory
                // for the provider, so the comparison does not depend on the machine's regional
                // settings.
                sqlString += " AND LastAccessed <= " + DBFactory.GetDateSyntax(m_eDataProviderType, Threshold.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture));
                SQLConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                SQLConnection.Open();
                DbCommand SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sqlString, SQLConnection);

                RecordSet = SQLCmd.ExecuteReader();
                while (RecordSet.Read())
                {
                    removeList.Add(RecordSet.GetInt32(0));
                }
                RecordSet.Close();

                //
                // Now check all PK versions used in the working directory and remove all the PKs from current removeList
                //
                sqlString = "SELECT PKVersion FROM Versions WHERE configuratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, configuratorID);
                // allPkVersions holds every locally stored PK of the configurator. The dependency
                // check later uses it to ignore dependent PKs that are not present here.
                SQLCmd = DBFactory.GetCommand(m_eDataProviderType, sqlString, SQLConnection);
                RecordSet = SQLCmd.ExecuteReader();
                while (RecordSet.Read())
                {
                    allPkVersions.Add(RecordSet.GetInt32(0));
                }
                RecordSet.Close();

                this.PostMessageToLogFile(removeList.Count.ToString() + " PK versions haven't been accessed since " + Threshold.ToShortDateString() + ".", "GetAutoPKTargets");

                // When no version is old enough, every filter is skipped and the empty list is
                // returned.
                if (removeList.Count > 0)
                {
                    List<int> temporarySaveList = new List<int>();

                    //
                    // Do not delete the PKs that current PK depends on.
                    //
                    foreach (int CurrentPKVersion in removeList)
                    {
                        if (currentPKDependencies.Contains(CurrentPKVersion))
                        {
                            temporarySaveList.Add(CurrentPKVersion);
                            PostMessageToLogFile("PK " + CurrentPKVersion.ToString() + " cannot be removed since it is a dependency of the latest version.", "GetAutoPKTargets");
                        }
                    }
                    // RemoveItems is applied after each loop instead of removing inside it,
                    // because a List cannot be changed while foreach walks it.
                    removeList = RemoveItems(removeList, temporarySaveList);
                    temporarySaveList.Clear();

                    //
                    // Also do not delete the versions that started before the PKDependency feature became available.
                    //
                    foreach (int CurrentPKVersion in removeList)
                    {
                        // A PK is kept as predating dependency tracking when GetIncrementalPKType
                        // is greater than zero and it has no recorded dependencies.
                        if (GetIncrementalPKType(configuratorID, CurrentPKVersion) > 0 &&
                            GetPKDependencies(configuratorType, CurrentPKVersion, false).Count == 0)
                        {
                            temporarySaveList.Add(CurrentPKVersion);
                            PostMessageToLogFile("PK " + CurrentPKVersion.ToString() + " cannot be removed since it predates the PKDependencies table.", "GetAutoPKTargets");
                        }
                    }
                    removeList = RemoveItems(removeList, temporarySaveList);
                    temporarySaveList.Clear();

                    //
                    // Check if the access file in pk overwrites the last access date.
                    //
                    foreach (int CurrentPKVersion in removeList)
                    {
                        // The working path is looked up per version. DateTime.MinValue means the
                        // access file is missing or unreadable, so only a real date newer than
                        // Threshold saves the PK. For example, with Threshold ten days ago, an
                        // access date of yesterday keeps that PK even though LastAccessed is old.
                        DateTime AccessTime = GetFileSystemAccessedDate(CurrentPKVersion, GetWorkingPath(configuratorID, CurrentPKVersion));
                        if (AccessTime != DateTime.MinValue && AccessTime > Threshold)
                        {
                            temporarySaveList.Add(CurrentPKVersion);
                            PostMessageToLogFile("PK " + CurrentPKVersion.ToString() + " cannot be removed since the pk_access.txt file says it has been accessed recently.", "GetAutoPKTargets");
                        }
                    }
                    removeList = RemoveItems(removeList, temporarySaveList);

                    //
                    // Check if any of the dependent pks are supposed to stay, then don't delete this one either.
                    //
                    List<int> tempList = new List<int>(removeList);
                    // The loop walks a copy so removeList can change inside it. Membership is
                    // tested against the copy, so a candidate that this same loop keeps does not
                    // protect the PKs it depends on; only installed dependents outside the
                    // candidate list do. Example: PK 5 is a candidate, and PK 7 depends on 5, is
                    // installed and is not a candidate, so PK 5 is kept.
                    foreach (int CurrentPKVersion in tempList)
                    {
                        List<int> dependentPKs = GetPKThatDependsOnThisPK(configuratorType, CurrentPKVersion, true);
                        foreach (int depPK in dependentPKs)
                        {                            
                            if (!tempList.Contains(depPK) && allPkVersions.Contains(depPK))
                            {
                                //
                                // We found a PK that depends on the earlier pk and should not
                                // be deleted.
                                //
                                removeList.Remove(CurrentPKVersion);
                                PostMessageToLogFile("PK " + CurrentPKVersion.ToString() + " cannot be removed since it is a dependency of PK " + depPK.ToString() + " which will not be removed.", "GetAutoPKTargets");
                                // One kept dependent is enough, so the inner loop stops at the
                                // first one found.
                                break;
                            }
                        }
                    }

                    //
                    // Do not delete transformation version PK
                    //
                    DbCommand command = DBFactory.GetCommand(m_eDataProviderType, "SELECT PKVersion FROM SynchronizedPKBrandVersionInfo WHERE configuratortype = 0 AND IsTransformationRelease = 1", SQLConnection);
                    // The query reads every transformation release PK for configurator type 0,
                    // whatever configurator was passed in. All of them go into the save list, but
                    // a message is logged only for those that were still candidates.
                    DbDataReader reader = command.ExecuteReader();

                    temporarySaveList.Clear();
                    while (reader.Read())
                    {
                        int tFullVersion = Convert.ToInt32(reader["PKVersion"]);
                        temporarySaveList.Add(tFullVersion);
                        if (removeList.Contains(tFullVersion))
                        {
                            PostMessageToLogFile("PK " + tFullVersion.ToString() + " cannot be removed since it is a transformation version.", "GetAutoPKTargets");
                        }
                    }
                    reader.Close();
                    removeList = RemoveItems(removeList, temporarySaveList);
                }

            }
            finally
            {
                // The connection is closed on every path. An exception from a query or a filter
                // still reaches the caller after the close.
                SQLConnection.Close();
            }
            return removeList;
        }

        public bool DeletePK(Guid configuratorID, int pkVersion, string workingPath)
        {
            // The Versions entry is removed first and always, whatever happens to the folder.
            // false is returned only when deleting the PK folder throws.
            bool bRetVal = true;

            DeleteVersionEntry(configuratorID, pkVersion);

            //
            // Only delete the PK folder if the working path is not empty. Some of the configurators are not using pk folders at all, so
            // should only delete the version entry from database and leave the function.
            //
            if (workingPath != null && workingPath.Length > 0)
            {
                try
                {

                    // The folder path is RootDirectory, then the working path, then "PK" plus the
                    // number. For working path "Cfg" and version 12 that is
                    // RootDirectory\Cfg\PK12, which is deleted recursively.
                    if (Directory.Exists(this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString()))
                        Directory.Delete(this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString(), true);
                }
                catch
                {
                    bRetVal = false;
                }
            }

            //
            // Also cleanup any stale symbolic links.
            //
            this.PostMessageToLogFile("Cleaning up symbolic links", "Autoloader.PerformPKManagement");
            // Junction cleanup runs after the folder is gone, so links that pointed at it now have
            // a missing target. Its result does not affect the return value.
            DeletePKSymbolicLinks(pkVersion, workingPath);

            return bRetVal;
        }

        private bool DeletePKSymbolicLinks(int pkVersion, string workingPath)
        {
            //
            // This function is used to delete all symbolic links to the given PK
            // folder. The function first checks in the current working path and
            // if the given pk folder is not there then it is safe to delete all 
            // folders that are junctions.
            //
            bool bRetVal = true;
            if (workingPath != null && workingPath.Length > 0)
            {
                try
                {
                    // Cleanup happens only when the PK folder no longer exists, so a folder whose
                    // delete failed keeps its links.
                    if (!Directory.Exists(RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString()))
                    {
                        List<string> deletedDirList = new List<string>();
                        // Only folders whose names start with pk are scanned.
                        string[] dirList = Directory.GetDirectories(RootDirectory + "\\" + workingPath, "pk*");

                        //
                        // Go through all the directories in the working path and look for junction points.
                        // If found the check if target is valid, if not then delete the junction.
                        //
                        foreach (string folder in dirList)
                        {
                            //
                            // We are only looking for the first level PK folders. The subfolders will
                            // automatically be deleted when first level /junctions are deleted.
                            //
                            string[] subDirectories = Directory.GetDirectories(folder);
                            foreach (String innerFolder in subDirectories)
                            {
                                DirectoryInfo di = new DirectoryInfo(innerFolder);
                                // A reparse point is marked for deletion only when its target
                                // could be read and that target no longer exists. An unreadable
                                // target comes back as an empty string and leaves the link in
                                // place.
                                if ((di.Attributes & FileAttributes.ReparsePoint) != 0)
                                {
                                    string targetDir = GetTargetDir(di);
                                    if (!String.IsNullOrEmpty(targetDir) && !Directory.Exists(targetDir))
                                    {
                                        deletedDirList.Add(innerFolder);
                                    }
                                }
                            }
                        }

                        //
                        // Delete all the invalid folders.
                        //
                        foreach (string folder in deletedDirList)
                        {
                            // Deletion happens after the scan so the directory listings are not
                            // changed mid-walk. The first failure jumps to the catch, leaving any
                            // later links undeleted.
                            Directory.Delete(folder);
                            PostMessageToLogFile("Deleted symbolic link : " + folder, "AutoloaderLib.DeletePKSymbolicLinks");
                        }
                    }
                }
                catch (Exception ex)
                {
                    PostMessageToLogFile("Error deleting symbolic link " + ex.Message + " " + ex.Source, "AutoloaderLib.DeletePKSymbolicLinks");
                    bRetVal = false;
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// Opens the junction itself, asks the file system for its reparse data, and decodes the
        /// substitute name from the returned buffer as UTF-16. Any failure along the way yields an
        /// empty string, which DeletePKSymbolicLinks treats as an unknown target.
        /// </summary>
        private string GetTargetDir(DirectoryInfo directoryInfo)
        {
            //
            // This function retrives the target of the symbolic link. This function
            // is used to make sure the symbolic link is still targeting the valid directory.
            //
            string folderLocation = "";
            try
            {
                IntPtr hFile = CreateFile(
                        directoryInfo.FullName,
                        0,
                        0,
                        IntPtr.Zero,
                        OPEN_EXISTING,
                        FILE_FLAG_BACKUP_SEMANTICS | FILE_FLAG_OPEN_REPARSE_POINT,
                        IntPtr.Zero);
                // A handle of -1 means the path could not be opened, and the empty string is
                // returned.
                if (hFile.ToInt32() != -1)
                {
                    // The output buffer is sized to the managed REPARSE_GUID_DATA_BUFFER layout.
                    int outBufferSize = Marshal.SizeOf(typeof(REPARSE_GUID_DATA_BUFFER));
                    IntPtr pOutBuffer = Marshal.AllocHGlobal(outBufferSize);
                    try
                    {

                        Int32 bytesReturned;
                        // A nonzero result means the request succeeded and the buffer holds
                        // reparse data.
                        int result = DeviceIoControl(
                           hFile,
                           589992,
                           IntPtr.Zero,
                           0,
                           pOutBuffer,
                           outBufferSize,
                           out bytesReturned,
                           IntPtr.Zero);
                        if (result != 0)
                        {
                            // Now we can actually interpret our struct from the pointer
                            REPARSE_GUID_DATA_BUFFER buffer = (REPARSE_GUID_DATA_BUFFER)Marshal.PtrToStructure(pOutBuffer, typeof(REPARSE_GUID_DATA_BUFFER));

                            // Make sure to offset by the path buffer offset and the substitution name offset!
                            folderLocation = Encoding.Unicode.GetString(buffer.PathBuffer, buffer.SubstituteNameOffset + 4, buffer.SubstituteNameLength);

                            // When the substitute name begins with \??\, that prefix is removed so
                            // the rest can be passed to Directory.Exists.
                            if (folderLocation.StartsWith(@"\??\"))
                            {
                                folderLocation = folderLocation.Substring(@"\??\".Length);
                            }
                        }
                    }
                    catch
                    {
                    }
                    // The empty catch above lets these release steps run even when decoding
                    // throws.
                    Marshal.FreeHGlobal(pOutBuffer);
                    CloseHandle(hFile);
                }
            }
            catch
            {
            }
            return folderLocation;
        }

        private DateTime GetFileSystemAccessedDate(int pkVersion, string workingPath)
        {
            // Reads the date on the first line of PK<n>\pk_access.txt under the working path, in
            // year-month-day form with the invariant culture. A missing file, an empty file or a
            // line in any other form gives DateTime.MinValue, which GetAutoPKTargets reads as no
            // recorded access.
            DateTime lastAccessedDate = DateTime.MinValue;

            string accessFileName = this.RootDirectory + "\\" + workingPath + "\\PK" + pkVersion.ToString() + "\\pk_access.txt";
            if (File.Exists(accessFileName))
            {
                // The reader is closed before parsing, so the file is not held open while the date
                // is checked.
                StreamReader sr = new StreamReader(accessFileName);
                string ticks = sr.ReadLine();
                sr.Close();

                try
                {
                    lastAccessedDate = DateTime.ParseExact(ticks, "yyyy-MM-dd", CultureInfo.InvariantCulture);
                }
                catch
                {
                    lastAccessedDate = DateTime.MinValue;
                }
            }

            return lastAccessedDate;
        }
        #endregion
    }

}
