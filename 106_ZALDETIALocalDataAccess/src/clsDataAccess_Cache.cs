/*
 * Part of the data-access class that handles two kinds of storage: a file-system cache of quotes
 * kept under per-quote directories, and tables in the local database for recent quotes,
 * promotions, workflow settings, licenses and touch times. The cache methods take a cache lock
 * from m_oCacheOptions before touching files and release it in a finally block. The public quote
 * save and load also hold m_oLockObject, so they run one at a time with the other locked methods.
 * Each database method opens its own connection through GetDBConnection. Most save methods come in
 * pairs: one overload runs on a caller's connection and replaces the table's rows, and the other
 * takes m_oLockObject, opens a connection, calls the first and closes the connection.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess
    {
        /// <summary>
        /// Removes the cached files for one line item master from the quote's cache directory.
        /// Returns true when the write lock was obtained and no exception occurred, even if none of
        /// the files existed. Returns false when the lock is refused or a step throws. The finally
        /// block releases the master cache lock whether or not the lock was obtained.
        /// </summary>
        private bool DeleteLineItemMasterFromCache(Guid gLIMid, Guid QuoteID)
        {
            bool bSuccess = false;
            // The quotation built here only carries the current user and machine IDs and the quote
            // ID, which the cache lock and unlock calls receive.
            PersonalInfoTag oPersonalInfoTag = new PersonalInfoTag();
            oPersonalInfoTag.gUserID = this.gUserID;
            oPersonalInfoTag.gMachineID = this.gMachineID;
            clsQuotation oQuote = new clsQuotation(oPersonalInfoTag);
            oQuote.QuotationID = QuoteID;

            try
            {
                if (m_oCacheOptions.LockQuoteDirectoryForWriting(oQuote))
                {
                    // The paths are built by plain concatenation, so CacheDirectory must end with
                    // a backslash. For quote ID Q and line item L, the line file is
                    // "<CacheDirectory>Q-D\Lines\L" and the unit configuration file is
                    // "<CacheDirectory>Q-D\UnitConfigurations\L".
                    string sQuoteSubDirectory = QuoteID.ToString() + "-D" + @"\";
                    string sLineItemSubDirectory = "Lines" + @"\";
                    string sQuotePath = m_oCacheOptions.CacheDirectory + sQuoteSubDirectory;
                    string sUnitConfigPath = sQuotePath + @"UnitConfigurations\";

                    // When the quote directory is absent, no files are touched, but the method
                    // still logs the deletion and returns true.
                    if (Directory.Exists(sQuotePath))
                    {
                        if (File.Exists(sQuotePath + sLineItemSubDirectory + gLIMid.ToString()))
                        {
                            this.DeleteFile(sQuotePath + sLineItemSubDirectory + gLIMid.ToString());
                        }

                        if (Directory.Exists(sUnitConfigPath))
                        {
                            if (File.Exists(sUnitConfigPath + gLIMid.ToString()))
                            {
                                this.DeleteFile(sUnitConfigPath + gLIMid.ToString());
                            }
                        }

                        // Drawing files are removed only when LoadLineItemMaster returns an
                        // object. A null result skips the drawing cleanup without counting as a
                        // failure.
                        clsLineItemMaster liMaster = this.LoadLineItemMaster(gLIMid, QuoteID);
                        if (liMaster != null)
                        {
                            this.DeleteDrawingFiles(liMaster, (m_oCacheOptions.CacheDirectory + sQuoteSubDirectory + "LineItemDrawings"
                                 + @"\"));
                        }
                    }

                    m_oCacheOptions.Log.PostMessage("The cache data for LIM " + gLIMid.ToString() + " has been deleted.");
                    bSuccess = true;
                }
            }
            catch (System.Exception ex)
            {
                m_oCacheOptions.Log.PostMessage("There was an error deleting data from the cache for LIM " + gLIMid.ToString() + ".");
                m_oCacheOptions.Log.PostMessage(ex);
                bSuccess = false;
            }
            finally
            {
                m_oCacheOptions.UnLockQuoteDirectory(oQuote, CacheLockFileType.MasterCacheLock);
            }

            return bSuccess;
        }

        /// <summary>
        /// Writes a quote to the file-system cache. The write happens only after the cache version
        /// check (or being offline), the write lock, SaveQuoteToFileSystem and
        /// UpdateQuoteCacheVersion have each succeeded. Two cases return true without writing:
        /// caching is disabled, or the cached copy is newer. Both are logged. A false result means
        /// the lock was refused, a save step returned false, or an exception was caught and logged.
        /// </summary>
        public bool SaveQuoteToCache(clsQuotation oQuote, bool SaveNewQuote)
        {
            lock (m_oLockObject)
            {
                bool bSuccess = false;

                try
                {
                    if (m_oCacheOptions.Enabled)
                    {
                        bool bNetworkAvailable = false;
                        // IsNetworkAvailable is an optional callback with an out parameter. When
                        // no handler is attached, the network counts as unavailable. The result is
                        // stored on the cache options before any version check uses them.
                        if (this.IsNetworkAvailable != null)
                        {
                            this.IsNetworkAvailable(out bNetworkAvailable);
                        }
                        m_oCacheOptions.IsNetworkAvailable = bNetworkAvailable;

                        // When the network is unavailable, the version check is bypassed and the
                        // write goes ahead. When it is available, the write happens only if
                        // VerifyQuoteCacheVersion approves.
                        if (m_oCacheOptions.VerifyQuoteCacheVersion(oQuote, false) || !bNetworkAvailable)
                        {
                            if (!string.IsNullOrEmpty(oQuote.QuotationName))
                            {
                                // An empty or null quotation name leaves the cache options'
                                // existing name in place.
                                this.QuoteCacheOptions.QuotationName = oQuote.QuotationName;
                            }

                            if (m_oCacheOptions.LockQuoteDirectoryForWriting(oQuote))
                            {
                                if (SaveQuoteToFileSystem(oQuote, true, true))
                                {
                                    if (m_oCacheOptions.UpdateQuoteCacheVersion(oQuote))
                                    {
                                        bSuccess = true;

                                        m_oCacheOptions.Log.PostMessage("Quote " + oQuote.UserQuoteNumber + " has been successfully saved to the cache.");
                                    }
                                }
                            }
                        }
                        else
                        {
                            bSuccess = true;
                            m_oCacheOptions.Log.PostMessage("The current cache version is newer than the local version for quote " + oQuote.UserQuoteNumber + ".");
                        }
                    }
                    else
                    {
                        bSuccess = true;
                        m_oCacheOptions.Log.PostMessage("Quotes cannot be saved to cache since caching is either disabled or cache path is invalid.");
                    }
                }
                catch (System.Exception ex)
                {
                    m_oCacheOptions.Log.PostMessage("There was an error saving data to the cache for quote " + oQuote.UserQuoteNumber + ".");
                    m_oCacheOptions.Log.PostMessage(ex);
                    bSuccess = false;
                }
                finally
                {
                    // The master cache lock is released on every path, including the disabled and
                    // newer-version paths where no lock was taken. Afterwards, if
                    // SaveAndOpenQuoteFromCache is set, the quote's open lock is applied again.
                    m_oCacheOptions.UnLockQuoteDirectory(oQuote, CacheLockFileType.MasterCacheLock);

                    if (m_oCacheOptions.SaveAndOpenQuoteFromCache)
                    {
                        m_oCacheOptions.LockQuoteDirectoryFromOpen(oQuote);
                    }
                }

                return bSuccess;
            }
        }

        /// <summary>
        /// Reads a quote from its cache directory and, on success, replaces the caller's reference
        /// with the loaded instance. The reference is left unchanged when verification fails, the
        /// read lock is refused, the loader returns null or an exception is caught. With
        /// LoadQuoteInfoOnly set, the loader is asked not to load the full data and the result is
        /// marked PartialDataOnly.
        /// </summary>
        public bool LoadQuoteFromCache(ref clsQuotation oQuote, bool LoadQuoteInfoOnly)
        {
            lock (m_oLockObject)
            {
                bool bSuccess = false;

                try
                {
                    bool bNetworkAvailable = false;
                    if (this.IsNetworkAvailable != null)
                    {
                        this.IsNetworkAvailable(out bNetworkAvailable);
                    }
                    m_oCacheOptions.IsNetworkAvailable = bNetworkAvailable;

                    if (m_oCacheOptions.VerifyQuoteCacheData(oQuote))
                    {
                        if (m_oCacheOptions.LockQuoteDirectoryForReading(oQuote))
                        {
                            string sUserQuoteID = oQuote.QuotationID.ToString();

                            // Path.Combine adds the separator between the cache directory and the
                            // ID, giving "<CacheDirectory>\<id>-D\". This is the same directory
                            // the save and delete methods address by concatenation.
                            string sQuotePath = Path.Combine(m_oCacheOptions.CacheDirectory, sUserQuoteID) + @"-D\";
                            // oQuote is reassigned only when the loader returns a quote, so the
                            // caller's reference and the finally block's unlock never receive null.
                            clsQuotation oLoadedQuote = LoadQuoteFile(sQuotePath, sUserQuoteID, !LoadQuoteInfoOnly, true, true);

                            if (oLoadedQuote != null)
                            {
                                oQuote = oLoadedQuote;
                                if (LoadQuoteInfoOnly)
                                {
                                    oQuote.PartialDataOnly = true;
                                }

                                bSuccess = true;
                                m_oCacheOptions.Log.PostMessage("Quote " + oQuote.UserQuoteNumber + " has been successfully loaded from the cache.");
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    m_oCacheOptions.Log.PostMessage("There was an error loading data from the cache.");
                    m_oCacheOptions.Log.PostMessage(ex);
                    bSuccess = false;
                }
                finally
                {
                    // Releases the read lock, the type matching LockQuoteDirectoryForReading. This
                    // runs even when verification failed and no lock was taken.
                    m_oCacheOptions.UnLockQuoteDirectory(oQuote, CacheLockFileType.ReadLock);
                }

                return bSuccess;
            }
        }

        /// <summary>
        /// Thin wrappers returning the cache options' result for taking or releasing the open lock.
        /// The release uses the OpenLock type.
        /// </summary>
        public bool LockQuoteOnCacheFromOpen(clsQuotation oQuote)
        {
            if (m_oCacheOptions.LockQuoteDirectoryFromOpen(oQuote))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        public bool UnlockQuoteOnCacheFromOpen(clsQuotation oQuote)
        {
            if (m_oCacheOptions.UnLockQuoteDirectory(oQuote, CacheLockFileType.OpenLock))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Reads configurator type 0 rows flagged as transformation releases. Every matching row is
        /// returned. The connection is left open.
        /// </summary>
        public TransformationPKInfoList GetTransformationPKInfo()
        {
            TransformationPKInfoList myTransformationPkInfoList = new TransformationPKInfoList();

            DbConnection m_Connection = this.GetDBConnection();

            string sSQL = "SELECT * FROM SynchronizedPKBrandVersionInfo WHERE ConfiguratorType = 0 AND IsTransformationRelease = 1";
            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, m_Connection);
            oCmd.CommandType = CommandType.Text;
            // A DBNull in any of the four columns makes the conversion or the DateTime cast throw
            // InvalidCastException, which this method does not catch.
            IDataReader dr = oCmd.ExecuteReader();
            while (dr.Read())
            {
                TransformationPKInfo oInfo = new TransformationPKInfo();

                oInfo.PKVersion = Convert.ToInt32(dr["PKVersion"]);
                oInfo.BrandID = Convert.ToInt32(dr["BrandID"]);
                oInfo.IsTransformationRelease = Convert.ToBoolean(dr["IsTransformationRelease"]);
                oInfo.DateReleased = (DateTime)dr["DateReleased"];

                myTransformationPkInfoList.Add(oInfo);
            }
            dr.Close();

            return myTransformationPkInfoList;
        }

        /// <summary>
        /// Returns the IDs of the user's recent quotes that still have OpenForManufacturer set,
        /// newest LastUpdate first. The list is empty when there are none. This method does not
        /// take m_oLockObject.
        /// </summary>
        public List<Guid> GetUserRecentQuoteIDs(Guid UserID)
        {
            List<Guid> lstQuoteIDs = new List<Guid>();

            string m_strSQL;
            DbDataReader oReader;

            DbConnection m_Connection = this.GetDBConnection();

            //pull all quotes in the user's my recently used lists
            m_strSQL = "select QuotationID from UserRecentQuotes where (UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + ") and OpenForManufacturer = 1 order by LastUpdate desc";
            {
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                oReader = oCmd.ExecuteReader();
                while (oReader.Read())
                {
                    lstQuoteIDs.Add((Guid)oReader["QuotationID"]);
                }
                oReader.Close();
            }

            this.CloseDBConnection(m_Connection);

            return lstQuoteIDs;
        }

        /// <summary>
        /// Deletes the given user's UserRecentQuotes rows whose quote ID is not in safeQuoteIDs,
        /// and returns one ID per deleted row. Rows of other users are left alone. The whole table
        /// is filled into a DataSet and the filtering is done in memory.
        /// </summary>
        public List<Guid> DeleteRecentQuoteInformation(Guid userID, List<Guid> safeQuoteIDs)
        {
            List<Guid> uniqueQuoteIDs = new List<Guid>();

            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                DataSet ds = new DataSet();
                string m_strSQL = "SELECT * FROM UserRecentQuotes";
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd))
                {
                    // AddWithKey loads the table's primary key into the schema. The command
                    // builder needs that key to generate the DELETE statements that Update runs
                    // for rows marked deleted.
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    da.Fill(ds, "UserRecentQuotes");

                    DataTable table = ds.Tables[0];

                    // get all quotes in user recent quotes not in the safe list
                    foreach (DataRow row in table.Select("UserID = '" + userID.ToString() + "'"))
                    {
                        Guid quoteID = (Guid)row["QuotationID"];
                        if (!safeQuoteIDs.Contains(quoteID))
                        {
                            uniqueQuoteIDs.Add(quoteID);
                            // Delete only marks the row. Nothing reaches the database until
                            // da.Update sends the rows in the Deleted state.
                            row.Delete();
                        }
                    }

                    DbCommandBuilder commandBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                    da.UpdateCommand = commandBuilder.GetUpdateCommand();
                    da.Update(ds, "UserRecentQuotes");
                }

                this.CloseDBConnection(m_Connection);
            }

            return uniqueQuoteIDs;
        }

        /// <summary>
        /// Returns the IDs of every quote in Quotes that has no UserRecentQuotes row for any user.
        /// Flagging a row with OpenForManufacturer = 0 does not place its quote in this result.
        /// </summary>
        public List<Guid> GetAllQuoteIDsNotInRecentList()
        {
            List<Guid> lstQuoteIDs = new List<Guid>();

            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                string m_strSQL = "SELECT QuoteID from Quotes WHERE not exists (select * from UserRecentQuotes where UserRecentQuotes.QuotationID = QuoteID)";
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;

                DbDataReader oReader = oCmd.ExecuteReader();
                while (oReader.Read())
                {
                    lstQuoteIDs.Add((Guid)oReader["QuoteID"]);
                }
                oReader.Close();

                this.CloseDBConnection(m_Connection);

                return lstQuoteIDs;
            }
        }

        /// <summary>
        /// Does not delete the row: it clears OpenForManufacturer for that user and quote.
        /// GetUserRecentQuoteIDs then stops returning the quote, while the row itself remains.
        /// Returns true whenever ExecuteNonQuery does not throw, including when no row matched.
        /// </summary>
        public bool DeleteFromUserRecentQuotes(Guid UserID, Guid QuoteID)
        {
            bool bSuccess = true;

            string sSQL;

            DbConnection m_Connection = this.GetDBConnection();

            sSQL = "Update UserRecentQuotes set OpenForManufacturer = 0 where QuotationID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID) + " and UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);

            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, m_Connection);
            oCmd.ExecuteNonQuery();

            this.CloseDBConnection(m_Connection);

            return bSuccess;
        }

        /// <summary>
        /// Reports whether any of the client's active promotions started or ended since the last
        /// check. Promotions with Deleted = 1 or SelectedOnQuoteHeader = 1 are ignored. Both
        /// parameters are cut to midnight first, so several checks on the same day return false
        /// without querying.
        /// </summary>
        public bool PromotionsOutOfDate(Guid ClientID, DateTime LastCheckedDate, DateTime CurrentDate)
        {
            bool result = false;

            LastCheckedDate = LastCheckedDate.Date;
            CurrentDate = CurrentDate.Date;

            // CompareTo returns less than 0 (negative number) if LastCheckedDate < CurrentDate
            if (LastCheckedDate.CompareTo(CurrentDate) >= 0)
            {
                return false;
            }

            string sSQL;
            DbConnection m_Connection = this.GetDBConnection();
            sSQL = "SELECT Promotions.StartDate, Promotions.StopDate FROM Promotions INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID WHERE Promotions.Deleted = 0 AND PromotionsToClients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + " and Promotions.SelectedOnQuoteHeader <> 1";
            DbDataReader oReader = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, m_Connection).ExecuteReader();
            // we have to go through them one by one
            while (oReader.Read())
            {
                DateTime StopDate = (DateTime)oReader["StopDate"];
                // Stop dates keep their time of day. Example: last checked at day 1 and current
                // day 5. A promotion stopping anywhere from day 1 00:00 to just before day 5 00:00
                // counts as expired since the last check.
                if (StopDate >= LastCheckedDate && StopDate < CurrentDate)
                {
                    result = true;
                    break;
                }

                DateTime StartDate = (DateTime)oReader["StartDate"];
                // The start window is the mirror image. In the same example, a start on day 1
                // 00:00 exactly does not count, while a start after it up to day 5 00:00 does. The
                // loop stops at the first match.
                if (StartDate > LastCheckedDate && StartDate <= CurrentDate)
                {
                    result = true;
                    break;
                }
            }

            oReader.Close();
            this.CloseDBConnection(m_Connection);

            return result;
        }

        /// <summary>
        /// Replaces the whole WorkflowGroups table with the given list and returns true; exceptions
        /// propagate to the caller. The DELETE runs first, on its own, before the adapter work. The
        /// "where 1=0" select returns no rows but gives the adapter the column schema for NewRow.
        /// </summary>
        public bool SaveWorkflowGroups(WorkflowGroupList alGroups, DbConnection Connection)
        {
            string m_strSQL = "Delete from WorkflowGroups";
            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.ExecuteNonQuery();

            m_strSQL = "Select * from WorkflowGroups where 1=0";
            oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.CommandType = CommandType.Text;

            DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd);

            try
            {
                DataSet ds = new DataSet();
                // oBuilder is not read again. It is created over the adapter so that da.Update has
                // INSERT commands for the added rows.
                DbCommandBuilder oBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                da.Fill(ds, "WorkflowGroups");

                foreach (WorkflowGroup oGroup in alGroups)
                {
                    DataRow NewUserToClientRow = ds.Tables[0].NewRow();

                    NewUserToClientRow["GroupID"] = oGroup.GroupID;
                    NewUserToClientRow["Name"] = oGroup.Name;
                    NewUserToClientRow["SecuritySetting"] = oGroup.SecuritySetting;
                    NewUserToClientRow["Color"] = oGroup.ColorInteger;
                    NewUserToClientRow["Description"] = oGroup.Description;

                    ds.Tables[0].Rows.Add(NewUserToClientRow);
                }
                da.Update(ds, "WorkflowGroups");
            }
            finally
            {
                // The adapter is disposed in finally whether Update succeeds or throws. The
                // connection belongs to the caller and stays open.
                if (da != null) da.Dispose();
            }

            return true;
        }
        /// <summary>
        /// Runs the replacement under m_oLockObject on a connection of its own. The
        /// connection-taking overload lets a caller run several saves on one connection.
        /// </summary>
        public bool SaveWorkflowGroups(WorkflowGroupList alGroups)
        {
            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                bool bSuccess = this.SaveWorkflowGroups(alGroups, m_Connection);

                this.CloseDBConnection(m_Connection);

                return bSuccess;
            }
        }
        /// <summary>
        /// Reads every workflow group. The columns are cast directly, so a NULL Name,
        /// SecuritySetting or Description, or a non-int GroupID or Color, throws
        /// InvalidCastException.
        /// </summary>
        public WorkflowGroupList GetAllWorkflowGroups()
        {
            string m_strSQL;
            DbDataReader oReader;

            WorkflowGroupList oList = new WorkflowGroupList();

            DbConnection m_Connection = this.GetDBConnection();

            m_strSQL = "SELECT * FROM WorkflowGroups";
            {
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                oReader = oCmd.ExecuteReader();

                while (oReader.Read())
                {
                    WorkflowGroup oGroup = new WorkflowGroup();
                    oGroup.GroupID = (int)oReader["GroupID"];
                    oGroup.Name = (string)oReader["Name"];
                    oGroup.SecuritySetting = (string)oReader["SecuritySetting"];
                    oGroup.ColorInteger = (int)oReader["Color"];
                    oGroup.Description = (string)oReader["Description"];

                    oList.Add(oGroup);
                }
                oReader.Close();
            }
            this.CloseDBConnection(m_Connection);

            return oList;
        }

        /// <summary>
        /// Replaces the unavailable dates of one license only. A licenseID of 0 stands for rows
        /// with no license. For 0 the delete reads "DELETE FROM WorkflowUnavailableDates WHERE
        /// LicenseID IS NULL OR LicenseID = 0"; for 7 it ends "LicenseID = 7".
        /// </summary>
        public bool SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID, DbConnection Connection)
        {
            string m_strSQL = "DELETE FROM WorkflowUnavailableDates WHERE LicenseID ";

            if (licenseID == 0)
            {
                m_strSQL += "IS NULL OR LicenseID = 0";
            }
            else
            {
                m_strSQL += "= " + licenseID.ToString();
            }

            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.ExecuteNonQuery();

            m_strSQL = "Select * from WorkflowUnavailableDates where 1=0";
            oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.CommandType = CommandType.Text;

            DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd);

            try
            {
                DataSet ds = new DataSet();
                DbCommandBuilder oBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                da.Fill(ds, "WorkflowUnavailableDates");

                foreach (DateTime dt in alDates)
                {
                    DataRow NewUserToClientRow = ds.Tables[0].NewRow();

                    NewUserToClientRow["DateOut"] = dt;
                    if (licenseID == 0)
                    {
                        // For license 0 the rows are written with NULL, not 0, which
                        // GetWorkflowUnavailableDates reads back with its IS NULL branch.
                        NewUserToClientRow["LicenseID"] = DBNull.Value;
                    }
                    else
                    {
                        NewUserToClientRow["LicenseID"] = licenseID;
                    }
                    ds.Tables[0].Rows.Add(NewUserToClientRow);
                }

                da.Update(ds, "WorkflowUnavailableDates");
            }
            finally
            {
                if (da != null) da.Dispose();
            }

            return true;
        }
        public bool SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID)
        {
            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                bool bSuccess = this.SaveWorkflowUnavailableDates(alDates, licenseID, m_Connection);

                this.CloseDBConnection(m_Connection);

                return bSuccess;
            }
        }
        /// <summary>
        /// Reads one license's unavailable dates, in the order the database returns them. For
        /// licenseID 0 only NULL rows match, so rows stored with an explicit 0 are not returned
        /// here, although the save deletes them.
        /// </summary>
        public List<DateTime> GetWorkflowUnavailableDates(int licenseID)
        {
            string m_strSQL;
            DbDataReader oReader;

            List<DateTime> lst = new List<DateTime>();

            DbConnection m_Connection = this.GetDBConnection();

            m_strSQL = "SELECT * from WorkflowUnavailableDates WHERE LicenseID ";
            if (licenseID == 0)
            {
                m_strSQL += "IS NULL";
            }
            else
            {
                m_strSQL += "= " + licenseID.ToString();
            }

            {
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                oReader = oCmd.ExecuteReader();

                while (oReader.Read())
                {
                    DateTime oDate = (DateTime)oReader["DateOut"];

                    lst.Add(oDate);
                }
                oReader.Close();
            }
            this.CloseDBConnection(m_Connection);

            return lst;
        }
        /// <summary>
        /// Replaces the whole Applications table. Each NameGUID's ID goes into ApplicationID and
        /// its Name into Name. The overall pattern is the same as SaveWorkflowGroups.
        /// </summary>
        public bool SaveLicensedApplications(NameGUIDList alApplications, DbConnection Connection)
        {
            string m_strSQL = "DELETE FROM Applications";
            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.ExecuteNonQuery();

            m_strSQL = "Select * from Applications where 1=0";
            oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.CommandType = CommandType.Text;

            DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd);

            try
            {
                DataSet ds = new DataSet();
                DbCommandBuilder oBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                da.Fill(ds, "Applications");

                foreach (NameGUID oItem in alApplications)
                {
                    DataRow NewRow = ds.Tables[0].NewRow();

                    NewRow["ApplicationID"] = oItem.ID;
                    NewRow["Name"] = oItem.Name;

                    ds.Tables[0].Rows.Add(NewRow);
                }

                da.Update(ds, "Applications");
            }
            finally
            {
                if (da != null) da.Dispose();
            }

            return true;
        }

        public bool SaveLicensedApplications(NameGUIDList alApplications)
        {
            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                bool bSuccess = this.SaveLicensedApplications(alApplications, m_Connection);

                this.CloseDBConnection(m_Connection);

                return bSuccess;
            }
        }

        /// <summary>
        /// Replaces the whole Licenses table. GuidKey is stored as ApplicationID and IntKey as
        /// LicenseID.
        /// </summary>
        public bool SaveLicenses(GuidIntList alLicenses, DbConnection Connection)
        {
            string m_strSQL = "DELETE FROM Licenses";
            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.ExecuteNonQuery();

            m_strSQL = "Select * from Licenses where 1=0";
            oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.CommandType = CommandType.Text;

            DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd);

            try
            {
                DataSet ds = new DataSet();
                DbCommandBuilder oBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                da.Fill(ds, "Licenses");

                foreach (GuidInt oItem in alLicenses)
                {
                    DataRow NewRow = ds.Tables[0].NewRow();

                    NewRow["ApplicationID"] = oItem.GuidKey;
                    NewRow["LicenseID"] = oItem.IntKey;

                    ds.Tables[0].Rows.Add(NewRow);
                }

                da.Update(ds, "Licenses");
            }
            finally
            {
                if (da != null) da.Dispose();
            }

            return true;
        }

        public bool SaveLicenses(GuidIntList alLicenses)
        {
            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                bool bSuccess = this.SaveLicenses(alLicenses, m_Connection);

                this.CloseDBConnection(m_Connection);

                return bSuccess;
            }
        }

        /// <summary>
        /// Unlike the other saves, this deletes only the rows of the clients that appear in the
        /// list, so clients not listed keep their existing licenses. It then inserts one row per
        /// item. An empty list skips the delete, which would otherwise produce an invalid "IN ()",
        /// and inserts nothing.
        /// </summary>
        public bool SaveClientsToLicenses(GuidIntList alClientsToLicenses, DbConnection Connection)
        {
            DataSet ds;

            if (alClientsToLicenses.Count > 0)
            {
                string m_strSQL = "DELETE FROM ClientsToLicenses WHERE ";
                m_strSQL += "ClientID IN (";
                foreach (GuidInt oItem in alClientsToLicenses)
                {
                    m_strSQL = m_strSQL + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oItem.GuidKey) + ",";
                }

                // Drops the trailing comma after the last ID. Example: two items give "DELETE FROM
                // ClientsToLicenses WHERE ClientID IN (g1,g2,", which becomes "...IN (g1,g2)". A
                // client listed twice appears twice in the IN list and gets one inserted row per
                // item.
                m_strSQL = m_strSQL.Remove(m_strSQL.LastIndexOf(","));
                m_strSQL += ")";

                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);


                oCmd.ExecuteNonQuery();
            }

            string strSQL = "Select * from ClientsToLicenses where 1=0";
            DbCommand oCmd2 = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Connection);
            oCmd2.CommandType = CommandType.Text;

            DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd2);

            try
            {
                ds = new DataSet();
                DbCommandBuilder oBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                da.Fill(ds, "ClientsToLicenses");

                foreach (GuidInt oItem in alClientsToLicenses)
                {
                    DataRow NewRow = ds.Tables[0].NewRow();

                    NewRow["ClientID"] = oItem.GuidKey;
                    NewRow["LicenseID"] = oItem.IntKey;

                    ds.Tables[0].Rows.Add(NewRow);
                }

                da.Update(ds, "ClientsToLicenses");
            }
            finally
            {
                if (da != null) da.Dispose();
            }

            return true;
        }

        public bool SaveClientsToLicenses(GuidIntList alClientsToLicenses)
        {
            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                bool bSuccess = this.SaveClientsToLicenses(alClientsToLicenses, m_Connection);

                this.CloseDBConnection(m_Connection);

                return bSuccess;
            }
        }
        /// <summary>
        /// Returns application names paired with license IDs as strings. Distributor and MCP users
        /// get every application with license ID "0". Other users get only the licenses reached
        /// through their clients: UsersToClients to ClientsToLicenses to Licenses to Applications.
        /// A user linked to several clients can get the same application more than once.
        /// </summary>
        public clsNameValueList GetAllLicenseIDsForUser(Guid userID, UserContexts userContext)
        {
            string m_strSQL;
            DbDataReader oReader;

            clsNameValueList lstIDs = new clsNameValueList();

            DbConnection m_Connection = this.GetDBConnection();

            if (userContext == UserContexts.Distributor || userContext == UserContexts.MCP)
            {
                m_strSQL = "SELECT Applications.Name, 0 AS LicenseID FROM Applications";
            }
            else
            {
                m_strSQL = "SELECT Applications.Name, Licenses.LicenseID FROM ((Licenses ";
                m_strSQL += "INNER JOIN (ClientsToLicenses INNER JOIN UsersToClients ON ClientsToLicenses.ClientID = UsersToClients.ClientID) ";
                m_strSQL += "ON Licenses.LicenseID = ClientsToLicenses.LicenseID) ";
                m_strSQL += "INNER JOIN Applications ON Licenses.ApplicationID = Applications.ApplicationID) ";
                m_strSQL = m_strSQL + "WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID);
            }

            {
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                oReader = oCmd.ExecuteReader();
                while (oReader.Read())
                {
                    clsNameValue nvItem = new clsNameValue();
                    nvItem.Name = (string)oReader["Name"];
                    nvItem.Value = ((int)oReader["LicenseID"]).ToString();
                    lstIDs.Add(nvItem);
                }
                oReader.Close();
            }

            this.CloseDBConnection(m_Connection);

            return lstIDs;
        }

        /// <summary>
        /// Returns the client's license ID for the named application, or -1 when no row matches.
        /// When several rows match, only the first one read is used. The name goes in as a
        /// parameter, and a null name becomes an empty string, which matches only an application
        /// with an empty name.
        /// </summary>
        public int GetLicenseIDForClient(Guid clientID, string applicationName)
        {
            string m_strSQL;
            DbDataReader oReader;

            int iResult = -1;

            DbConnection m_Connection = this.GetDBConnection();

            m_strSQL = "SELECT Licenses.LicenseID FROM ((Licenses ";
            m_strSQL += "INNER JOIN ClientsToLicenses ON Licenses.LicenseID = ClientsToLicenses.LicenseID) ";
            m_strSQL += "INNER JOIN Applications ON Licenses.ApplicationID = Applications.ApplicationID) ";
            m_strSQL = m_strSQL + "WHERE Applications.Name = @ApplicationName ";
            m_strSQL = m_strSQL + "AND ClientsToLicenses.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);

            {
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                DbParameter oParam = oCmd.CreateParameter();
                oParam.ParameterName = "@ApplicationName";
                oParam.Value = applicationName ?? string.Empty;
                oCmd.Parameters.Add(oParam);
                oReader = oCmd.ExecuteReader();
                if (oReader.Read())
                {
                    iResult = (int)oReader["LicenseID"];
                }
                oReader.Close();
            }

            this.CloseDBConnection(m_Connection);

            return iResult;
        }
        /// <summary>
        /// Returns a TouchTime with its default field values when no row has this ID. Otherwise the
        /// ID and time are converted from the first matching row.
        /// </summary>
        public TouchTime GetTouchTime(int ID)
        {
            string m_strSQL;
            DbDataReader oReader;

            TouchTime oTime = new TouchTime();

            DbConnection m_Connection = this.GetDBConnection();

            m_strSQL = "SELECT * FROM TouchTimes WHERE TouchTimeID = " + ID.ToString();
            {
                DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, m_Connection);
                oCmd.CommandType = CommandType.Text;
                oReader = oCmd.ExecuteReader();

                if (oReader.Read())
                {
                    oTime.ID = Convert.ToInt32(oReader["TouchTimeID"]);
                    oTime.Time = Convert.ToInt32(oReader["TouchTime"]);
                }
                oReader.Close();
            }
            this.CloseDBConnection(m_Connection);

            return oTime;
        }

        /// <summary>
        /// Deletes every TouchTimes row, whatever its license, and then inserts the list with the
        /// given licenseID stamped on each row. Touch times stored under other licenses are
        /// therefore removed. The using block disposes the adapter, and the caller's connection
        /// stays open.
        /// </summary>
        public bool SaveTouchTimes(TouchTimeList alTouchTimes, int licenseID, DbConnection Connection)
        {
            string m_strSQL;
            DataSet ds = new DataSet();

            m_strSQL = "DELETE FROM TouchTimes";
            DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.CommandType = CommandType.Text;
            oCmd.ExecuteNonQuery();

            m_strSQL = "SELECT * FROM TouchTimes WHERE 1 = 0";
            oCmd = DBFactory.GetCommand(m_eCenterpointDBType, m_strSQL, Connection);
            oCmd.CommandType = CommandType.Text;

            using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCmd))
            {
                DbCommandBuilder oBuilder = DBFactory.BuildCommand(m_eCenterpointDBType, da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                da.Fill(ds, "TouchTimes");

                foreach (TouchTime tt in alTouchTimes)
                {
                    DataRow NewRow = ds.Tables[0].NewRow();

                    NewRow["TouchTimeID"] = tt.ID;
                    NewRow["TouchTime"] = tt.Time;
                    NewRow["LicenseID"] = licenseID;

                    ds.Tables[0].Rows.Add(NewRow);
                }
                da.Update(ds, "TouchTimes");
            }
            return true;
        }

        /// <summary>
        /// Locked wrapper that opens and closes its own connection around the connection-taking
        /// overload, like the other paired save methods.
        /// </summary>
        public bool SaveTouchTimes(TouchTimeList alTouchTimes, int licenseID)
        {
            lock (m_oLockObject)
            {
                DbConnection m_Connection = this.GetDBConnection();

                bool bSuccess = this.SaveTouchTimes(alTouchTimes, licenseID, m_Connection);

                this.CloseDBConnection(m_Connection);

                return bSuccess;
            }
        }
    }
}
