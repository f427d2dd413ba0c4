/*
 * Reads and writes integration log rows, log sources, applications, security settings and user
 * groups in a SQL Server database for this partial data-access class. Each public operation runs
 * its SQL inside m_oRetry.ExecuteWithRetry, whose lambda receives a connection and, in the
 * two-parameter form, a transaction that the commands are enlisted in. Queries read rows through a
 * SqlDataReader and pass each row to a private Fill method that maps it to one model object,
 * reading nullable columns only after a DBNull check. The security-setting and group writers share
 * one lock, pick UPDATE or INSERT from a caller flag, and then call a Send method when AppConfig
 * turns on master-data sync.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.IntegrationLog;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns log entries joined with their source name and quote number, newest transaction
        /// first. A null search returns every row. Otherwise each filled criterion adds one
        /// condition, and all conditions are joined with AND.
        /// </summary>
        public override IntegrationLogList GetAllIntegrationLogEntries(IntegrationLogSearch search)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var lReturn = new IntegrationLogList();
                string strSql;
                // Without criteria, the query has no WHERE clause but keeps the same joins and
                // ordering as the filtered branch.
                if(search == null)
                    strSql = "select IntegrationLog.*, IntegrationLogSource.Name, Quotes.QuoteNumber from IntegrationLog left join IntegrationLogSource on IntegrationLogSource.SourceID = IntegrationLog.Source " +
                           "left join quotes on quotes.quoteid = IntegrationLog.QuoteID order by TransactionID desc, CreationDate desc";
                else
                {
                    // Tracks whether " where " has been written yet, so the first condition gets
                    // WHERE and each later one gets AND. Example: Source = 3 and QuoteNumber =
                    // "Q1" gives "... where IntegrationLog.Source = 3 and Quotes.QuoteNumber =
                    // @QuoteNumber order by ...".
                    bool bWhere = false;
                    strSql = "select IntegrationLog.*, IntegrationLogSource.Name, Quotes.QuoteNumber from IntegrationLog left join IntegrationLogSource on IntegrationLogSource.SourceID = IntegrationLog.Source " +
                          "left join quotes on quotes.quoteid = IntegrationLog.QuoteID ";
                    // The date range is applied only when both ends are set. If only the start or
                    // only the end is given, there is no date condition at all. Both bounds are
                    // inclusive.
                    if(search.CreationDateEnd != DateTime.MinValue && search.CreationDateStart != DateTime.MinValue)
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " IntegrationLog.CreationDate >= @CreationDateStart and IntegrationLog.CreationDate <= @CreationDateEnd";
                    }

                    // The enum value is written into the SQL as its integer, so it must match the
                    // integers stored in IntegrationLog.Type.
                    if(search.IntegrationLogType != IntegrationLogTypeSearch.All)
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " IntegrationLog.Type = " + Convert.ToInt32(search.IntegrationLogType);
                    }

                    // Zero or negative Source values mean no source filter.
                    if(search.Source > 0)
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " IntegrationLog.Source = " + search.Source;
                    }

                    // A Message made only of whitespace is treated as absent. The same test is
                    // repeated when the parameter is added below.
                    if(search.Message != null && search.Message.Trim().Length > 0)
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " IntegrationLog.Message like @Message";
                    }

                    // Unlike Message, QuoteNumber is tested only for null or empty, so a
                    // whitespace-only quote number still becomes a filter.
                    if(!String.IsNullOrEmpty(search.QuoteNumber))
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " Quotes.QuoteNumber = @QuoteNumber";
                    }

                    // These two filters test columns of the left-joined Quotes table. Log rows
                    // with no matching quote have NULL there, so these filters drop such rows.
                    if(search.IntegrationIDINT > 0)
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " Quotes.IntegrationIDINT = " + search.IntegrationIDINT;
                    }

                    if(search.IntegrationIDINT2 > 0)
                    {
                        if(!bWhere)
                        {
                            strSql += " where ";
                            bWhere = true;
                        }
                        else
                            strSql += " and ";
                        strSql += " Quotes.IntegrationIDINT2 = " + search.IntegrationIDINT2;
                    }
                    // Rows are ordered by TransactionID descending, and by CreationDate descending
                    // within a transaction. The null-search branch uses the same order.
                    strSql += " order by TransactionID desc, CreationDate desc";
                }

                using(SqlCommand cmd = new SqlCommand(strSql, conn))
                {
                    // Each parameter is added under exactly the same condition that wrote its
                    // placeholder above. If the two tests drift apart, the command refers to an
                    // undeclared variable or carries an unused parameter.
                    if(search != null && search.CreationDateEnd != DateTime.MinValue && search.CreationDateStart != DateTime.MinValue)
                    {
                        cmd.Parameters.AddWithValue("@CreationDateStart", search.CreationDateStart);
                        cmd.Parameters.AddWithValue("@CreationDateEnd", search.CreationDateEnd);
                    }
                    if(search != null && search.Message != null && search.Message.Trim().Length > 0)
                        cmd.Parameters.AddWithValue("@Message", SearchString(search.Message));
                    if(search != null && !String.IsNullOrEmpty(search.QuoteNumber))
                        cmd.Parameters.AddWithValue("@QuoteNumber", search.QuoteNumber);
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        while(r.Read())
                            lReturn.Add(FillIntegrationLogSearchObject(r));
                    }
                }
                return lReturn;
            });
        }

        /// <summary>
        /// Loads one log entry by its integer ID. Returns null when no row matches.
        /// </summary>
        public override IntegrationLog.IntegrationLog GetIntegrationLog(int ID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                IntegrationLog.IntegrationLog entry = null;

                // Only IntegrationLog columns are selected, which is why FillIntegrationLogObject
                // is used here rather than the search mapper that needs Name and QuoteNumber.
                using(SqlCommand cmd = new SqlCommand("select * from IntegrationLog where ID = " + ID, conn))
                {
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        if(r.Read())
                            entry = FillIntegrationLogObject(r);
                    }
                }

                return entry;
            });
        }

        /// <summary>
        /// Returns all log sources as ID and Name pairs, sorted by name.
        /// </summary>
        public override IntegrationLogSourceList GetIntegrationLogSources()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var lReturn = new IntegrationLogSourceList();

                using(SqlCommand cmd = new SqlCommand("select SourceID, Name from IntegrationLogSource order by name", conn))
                {
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        while(r.Read())
                        {
                            lReturn.Add(FillIntegrationSourceLogObject(r));
                        }
                    }
                }

                return lReturn;
            });
        }

        /// <summary>
        /// Inserts one log row inside the retry transaction. The SQL text and the parameter set
        /// both depend on whether CreationDate is set.
        /// </summary>
        public override void AddIntegrationLog(IntegrationLog.IntegrationLog log)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                StringBuilder sql = new StringBuilder();
                sql.AppendLine("Insert into IntegrationLog ");
                sql.AppendLine("(TransactionID, CreationDate, Type, Message, Source, QuoteID)");
                sql.AppendLine("Values (@TransactionID,");
                // A DateTime.MinValue creation date means the caller did not set it. The server's
                // GetDate() is then used and no @CreationDate parameter is added.
                if(log.CreationDate != DateTime.MinValue)
                    sql.Append("@CreationDate,");
                else
                    sql.Append("GetDate(),");

                sql.Append("@Type, @Message, @Source, @QuoteID)");

                using(SqlCommand cmd = new SqlCommand(sql.ToString(), conn, trans))
                {
                    cmd.Parameters.AddWithValue("@TransactionID", log.TransactionID);
                    if(log.CreationDate != DateTime.MinValue)
                        cmd.Parameters.AddWithValue("@CreationDate", log.CreationDate);
                    cmd.Parameters.AddWithValue("@Type", Convert.ToInt32(log.IntegrationLogType));
                    cmd.Parameters.AddWithValue("@Message", log.Message);
                    cmd.Parameters.AddWithValue("@Source", log.Source);
                    // Guid.Empty is stored as NULL, so a log entry need not reference a quote.
                    if(log.QuoteID != Guid.Empty)
                        cmd.Parameters.AddWithValue("@QuoteID", log.QuoteID);
                    else
                        cmd.Parameters.AddWithValue("@QuoteID", DBNull.Value);
                    cmd.ExecuteNonQuery();
                }

            });
        }

        /// <summary>
        /// Gets a transaction ID from the getIntegrationTransactionID stored procedure, using the
        /// shared CommandTimeOut.
        /// </summary>
        public override int GetIntegrationLogTransactionID()
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using(SqlCommand cmd = new SqlCommand("getIntegrationTransactionID", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        int returnVal = 0;
                        // Returns 0 when the procedure yields no row, or when the first column of
                        // the first row is NULL.
                        if(r.Read() && !r.IsDBNull(0))
                            returnVal = r.GetInt32(0);
                        return returnVal;
                    }
                }
            });
        }

        /// <summary>
        /// Both columns are cast directly, so a NULL SourceID or Name throws InvalidCastException.
        /// </summary>
        private IntegrationLogSource FillIntegrationSourceLogObject(SqlDataReader r)
        {
            var entry = new IntegrationLogSource();
            entry.ID = (int) r["SourceID"];
            entry.Name = (string) r["Name"];

            return entry;
        }

        /// <summary>
        /// Maps a server processing audit row. ProcessDate, QuoteID and ID are cast without a
        /// DBNull check and must be non-null. The other columns keep the object's defaults when
        /// NULL.
        /// </summary>
        private ServerProcessingAudit FillServerAuditLogSearchObject(SqlDataReader r)
        {
            var entry = new ServerProcessingAudit();
            if(r["ProcessAction"] != DBNull.Value)
            {
                entry.Action = (int) r["ProcessAction"];
            }
            if(r["Message"] != DBNull.Value)
            {
                entry.Message = (string) r["Message"];
            }
            entry.ProcessDate = (DateTime) r["ProcessDate"];
            entry.QuoteID = (Guid) r["QuoteID"];
            entry.ID = (Guid) r["ID"];
            if(r["QuoteNumber"] != DBNull.Value)
            {
                entry.QuoteNumber = (string) r["QuoteNumber"];
            }
            if(r["ThreadID"] != DBNull.Value)
            {
                entry.ThreadID = (Int32) r["ThreadID"];
            }

            if(r["TimeInQueue"] != DBNull.Value)
            {
                // TimeInQueue is cast to a nullable int, so the property can hold either a value
                // or null.
                entry.TimeInQueue = (Int32?) r["TimeInQueue"];
            }
            return entry;
        }

        /// <summary>
        /// Maps one row of the joined search query. Name and QuoteNumber come from the left joins
        /// and are NULL when no source or quote matches, so only they are guarded.
        /// </summary>
        private IntegrationLogSearchResult FillIntegrationLogSearchObject(SqlDataReader r)
        {
            var entry = new IntegrationLogSearchResult();
            entry.CreationDate = (DateTime) r["CreationDate"];
            entry.ID = (int) r["ID"];
            // The stored integer is unboxed as int first and then converted to the enum. Casting
            // the boxed value straight to the enum would fail.
            entry.IntegrationLogType = (IntegrationLogType) (int) r["Type"];
            entry.Message = (string) r["Message"];
            entry.Source = (int) r["Source"];
            entry.TransactionID = (int) r["TransactionID"];
            if(r["Name"] != DBNull.Value)
                entry.SourceName = (string) r["Name"];
            if(r["QuoteNumber"] != DBNull.Value)
                entry.QuoteNumber = (string) r["QuoteNumber"];

            return entry;
        }

        /// <summary>
        /// Maps a bare IntegrationLog row. QuoteID is not read, so the returned object keeps that
        /// property's default.
        /// </summary>
        private IntegrationLog.IntegrationLog FillIntegrationLogObject(SqlDataReader r)
        {
            return new IntegrationLog.IntegrationLog()
            {
                CreationDate = (DateTime)r["CreationDate"],
                ID = (int)r["ID"],
                IntegrationLogType = (IntegrationLogType)(int)r["Type"],
                Message = (string)r["Message"],
                Source = (int)r["Source"],
                TransactionID = (int)r["TransactionID"],
            };
        }

        /// <summary>
        /// Looks up a source ID by name through the GetIntegrationSourceID stored procedure.
        /// Returns 0 when the procedure yields no row or a NULL first column.
        /// </summary>
        public override int GetIntegrationSourceID(string sourceName)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int returnVal = 0;
                using(SqlCommand cmd = new SqlCommand("GetIntegrationSourceID", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("SourceName", sourceName);
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        if(r.Read() && !r.IsDBNull(0))
                            returnVal = r.GetInt32(0);
                    }
                }
                return returnVal;
            });
        }

        #region Applications, SecuritySettings, GroupSecuritys

        /// <summary>
        /// Returns every applications row in the order the server supplies, since the query has no
        /// ORDER BY.
        /// </summary>
        public override ApplicationsList GetApplications()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var theList = new ApplicationsList();

                using(SqlCommand cmd = new SqlCommand("select * from applications ", conn))
                {
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        while(r.Read())
                        {
                            var entry = FillApplications(r);
                            theList.Add(entry);
                        }
                    }
                }

                return theList;
            });
        }

        /// <summary>
        /// Only ApplicationID is required. Each other column keeps the object's default when NULL,
        /// and the numeric columns are converted to short and int with Convert.
        /// </summary>
        private Applications FillApplications(SqlDataReader dr)
        {
            var app = new Applications();
            app.ApplicationID = (Guid) dr["ApplicationID"];

            if(dr["Name"] != DBNull.Value)
                app.ApplicationName = Convert.ToString(dr["Name"]);

            if(dr["InstallName"] != DBNull.Value)
                app.InstallName = Convert.ToString(dr["InstallName"]);

            if(dr["BasePath"] != DBNull.Value)
                app.BasePath = Convert.ToString(dr["BasePath"]);

            if(dr["AllUsers"] != DBNull.Value)
                app.AllUsers = Convert.ToInt16(dr["AllUsers"]);

            if(dr["NumberOfLicenses"] != DBNull.Value)
                app.NumberOfLicenses = Convert.ToInt32(dr["NumberOfLicenses"]);

            return app;
        }


        /// <summary>
        /// Reads one setting by name using the caller's connection and transaction. If no row
        /// matches, it returns a new, unfilled SecuritySettings rather than null.
        /// </summary>
        private SecuritySettings GetSecuritySetting(string settingName, SqlConnection conn, SqlTransaction trans)
        {
            SecuritySettings theSetting = new SecuritySettings();

            using(SqlCommand cmd = new SqlCommand("select * from SecuritySettings where name = @Name", conn, trans))
            {
                cmd.Parameters.AddWithValue("@Name", settingName);
                using(SqlDataReader r = cmd.ExecuteReader())
                {
                    if(r.Read())
                        theSetting = FillSecuritySettings(r);
                }
            }

            return theSetting;
        }


        /// <summary>
        /// Returns all security settings sorted by name.
        /// </summary>
        public override SecuritySettingsList GetSecuritySettings()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var theList = new SecuritySettingsList();

                using(SqlCommand cmd = new SqlCommand("select * from SecuritySettings order by Name", conn))
                {
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        while(r.Read())
                        {
                            var entry = FillSecuritySettings(r);
                            theList.Add(entry);
                        }
                    }
                }

                return theList;
            });
        }

        /// <summary>
        /// SecuritySettingID and ApplicationID are cast without DBNull checks and must be non-null.
        /// The four text columns stay unset when NULL.
        /// </summary>
        private SecuritySettings FillSecuritySettings(SqlDataReader dr)
        {
            var security = new SecuritySettings();
            security.SecuritySettingID = (Guid) dr["SecuritySettingID"];
            security.ApplicationID = (Guid) dr["ApplicationID"];
            if(dr["Name"] != DBNull.Value)
                security.SecurityName = Convert.ToString(dr["Name"]);
            if(dr["ShortDescription"] != DBNull.Value)
                security.ShortDescription = Convert.ToString(dr["ShortDescription"]);
            if(dr["LongDescription"] != DBNull.Value)
                security.LongDescription = Convert.ToString(dr["LongDescription"]);
            if(dr["VersionAdded"] != DBNull.Value)
                security.VersionAdded = Convert.ToString(dr["VersionAdded"]);
            return security;
        }

        /// <summary>
        /// m_oLockObject is the same lock used by UpdateGroupSecuritys, so settings and group
        /// writes through this instance run one at a time.
        /// </summary>
        public override void UpdateSecuritySettings(SecuritySettings oSecuritySettings, bool bCanUpdate)
        {
            lock(m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) => UpdateSecuritySettings(conn, oSecuritySettings, bCanUpdate, trans));
            }
        }

        /// <summary>
        /// When bCanUpdate is true, the row is matched on both SecuritySettingID and ApplicationID.
        /// If no row matches, nothing changes, because there is no insert fallback. When the flag
        /// is false, a new row is inserted, so the caller must know whether the row already exists.
        /// </summary>
        private void UpdateSecuritySettings(SqlConnection conn, SecuritySettings securitySetting, Boolean bCanUpdate, SqlTransaction trans)
        {
            string strSql;

            if(bCanUpdate)
            {
                strSql = "Update SecuritySettings set Name=@Name,ShortDescription=@ShortDescription,LongDescription=@LongDescription where SecuritySettingID=@SecuritySettingID and ApplicationID=@ApplicationID";
            }
            else
            {
                strSql =
                    "Insert SecuritySettings (SecuritySettingID,ApplicationID,Name,ShortDescription,LongDescription) values (@SecuritySettingID,@ApplicationID,@Name,@ShortDescription,@LongDescription)";
            }

            using(SqlCommand cmd = new SqlCommand(strSql, conn, trans))
            {
                cmd.Parameters.AddWithValue("@SecuritySettingID", securitySetting.SecuritySettingID);
                cmd.Parameters.AddWithValue("@ApplicationID", securitySetting.ApplicationID);
                // Null text values are stored as empty strings here, whereas the group writer
                // stores them as NULL.
                cmd.Parameters.AddWithValue("@Name", securitySetting.SecurityName ?? string.Empty);
                cmd.Parameters.AddWithValue("@ShortDescription", securitySetting.ShortDescription ?? string.Empty);
                cmd.Parameters.AddWithValue("@LongDescription", securitySetting.LongDescription ?? string.Empty);
                cmd.CommandTimeout = CommandTimeOut;
                cmd.ExecuteNonQuery();
            }
            // The sync call runs only after the SQL has executed, only when master-data sync is
            // enabled, and only for settings whose VersionAdded is null or empty.
            if(AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP && String.IsNullOrEmpty(securitySetting.VersionAdded))
            {
                SendSecuritySettingUpdate(securitySetting);
            }
        }

        /// <summary>
        /// Returns all groups sorted by GroupName.
        /// </summary>
        public override GroupSecuritysList GetGroupSecuritys()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var theList = new GroupSecuritysList();

                using(SqlCommand cmd = new SqlCommand("select * from groups order by GroupName ", conn))
                {
                    using(SqlDataReader r = cmd.ExecuteReader())
                    {
                        while(r.Read())
                        {
                            var entry = FillGroupSecuritys(r);
                            theList.Add(entry);
                        }
                    }
                }

                return theList;
            });
        }
        /// <summary>
        /// Loads one group by ID on the caller's connection and transaction. Returns null when no
        /// row matches. If several rows matched, the last one read would be returned.
        /// </summary>
        private GroupSecuritys LoadGroup(Guid GroupID, SqlConnection conn, SqlTransaction trans)
        {
            GroupSecuritys group = null;

            using(SqlCommand cmd = new SqlCommand("select * from groups WHERE GroupID=@GroupID", conn, trans))
            {
                cmd.Parameters.AddWithValue("@GroupID",GroupID);
                using(SqlDataReader r = cmd.ExecuteReader())
                {
                    while(r.Read())
                    {
                        group = FillGroupSecuritys(r);
                    }
                }
            }
            return group;
        }

        /// <summary>
        /// Only GroupID is required. Integer columns are converted to short, and IntegrationID is
        /// cast directly because its DBNull case is already excluded.
        /// </summary>
        private GroupSecuritys FillGroupSecuritys(SqlDataReader dr)
        {
            var grp = new GroupSecuritys();
            grp.GroupID = (Guid) dr["GroupID"];
            if(dr["groupName"] != DBNull.Value)
                grp.GroupName = Convert.ToString(dr["groupName"]);
            if(dr["groupSecurityXML"] != DBNull.Value)
                grp.GroupSecurityXML = Convert.ToString(dr["groupSecurityXML"]);
            if(dr["groupDescription"] != DBNull.Value)
                grp.GroupDescription = Convert.ToString(dr["groupDescription"]);
            if(dr["groupSecurityLevel"] != DBNull.Value)
                grp.GroupSecurityLevel = Convert.ToInt16(dr["groupSecurityLevel"]);
            if(dr["OrderBy"] != DBNull.Value)
                grp.OrderBy = Convert.ToInt16(dr["OrderBy"]);
            if(dr["IntegrationID"] != DBNull.Value)
                grp.IntegrationID = (String) dr["IntegrationID"];

            return grp;
        }


        /// <summary>
        /// Takes the same lock as UpdateSecuritySettings, then runs the private writer inside a
        /// retry transaction.
        /// </summary>
        public override void UpdateGroupSecuritys(GroupSecuritys oGroupSecuritys, bool bCanUpdate)
        {
            lock(m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) => UpdateGroupSecuritys(conn, oGroupSecuritys, bCanUpdate, trans));
            }
        }

        /// <summary>
        /// Apart from IntegrationID, the group values are passed as they are. A null string here
        /// is passed as DBNull.
        /// </summary>
        private void UpdateGroupSecuritys(SqlConnection conn, GroupSecuritys oGroupSecuritys, bool bCanUpdate, SqlTransaction trans)
        {
            string strSql;

            // As with settings, true means UPDATE by groupID and false means INSERT. An update
            // that matches no row inserts nothing.
            if(bCanUpdate)
            {
                strSql =
                    @"Update Groups set groupName = @groupname , groupDescription = @groupDescription , groupSecurityLevel = @groupSecurityLevel , 
                                        OrderBy = @OrderBy , groupSecurityXML = @groupSecurityXML , integrationID = @IntegrationID  where groupID = @GroupID";
            }
            else
            {
                strSql =
                    @"Insert Groups (groupId,groupName,groupDescription,groupSecurityLevel,OrderBy,GroupSecurityXML,integrationID) 
                                      values (@GroupID, @groupname, @groupDescription, @groupSecurityLevel, @OrderBy, @groupSecurityXML, @integrationID)";
            }

            using(SqlCommand cmd = new SqlCommand(strSql, conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@GroupID", oGroupSecuritys.GroupID);
                // Casting to object lets a null string fall through ?? to DBNull.Value.
                // AddWithValue needs that, since a plain null parameter value would not be sent as
                // SQL NULL.
                cmd.Parameters.AddWithValue("@groupname", (object) oGroupSecuritys.GroupName ?? DBNull.Value);
                cmd.Parameters.AddWithValue("@groupDescription", (object) oGroupSecuritys.GroupDescription ?? DBNull.Value);
                cmd.Parameters.AddWithValue("@groupSecurityLevel", oGroupSecuritys.GroupSecurityLevel);
                cmd.Parameters.AddWithValue("@OrderBy", oGroupSecuritys.OrderBy);
                cmd.Parameters.AddWithValue("@groupSecurityXML", (object) oGroupSecuritys.GroupSecurityXML ?? DBNull.Value);
                // IntegrationID also maps an empty string to NULL, while the other text fields
                // store an empty string as it is.
                if(!String.IsNullOrEmpty(oGroupSecuritys.IntegrationID))
                    cmd.Parameters.AddWithValue("@IntegrationID", oGroupSecuritys.IntegrationID);
                else
                    cmd.Parameters.AddWithValue("@IntegrationID", DBNull.Value);
                cmd.ExecuteNonQuery();
            }
            // The sync call comes after the SQL has executed. UpdateEngineerFlagOnUsers then runs
            // on the same connection and transaction whether or not sync is enabled.
            if(AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
            {
                SendGroupUpdate(oGroupSecuritys);
            }
            UpdateEngineerFlagOnUsers(conn, oGroupSecuritys.GroupID, trans);           
        }

        /// <summary>
        /// Returns the user names in a group from the dbo.GetUsersInGroup stored procedure.
        /// </summary>
        public override List<String> GetUsersInGroup(Guid groupID)
        {
            var lReturn = new List<string>();
			// Guid.Empty returns the empty list at once, without going to the database.
			if(groupID == Guid.Empty)
				return lReturn;
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				using(SqlCommand cmd = new SqlCommand("dbo.GetUsersInGroup", conn))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("@GroupID", groupID);
					using(SqlDataReader r = cmd.ExecuteReader())
					{
						while(r.Read())
							lReturn.Add(Convert.ToString(r["Username"]));
					}
				}

				return lReturn;
			});
        }

        /// <summary>
        /// Deletes a group through dbo.DeleteGroup. Guid.Empty is ignored.
        /// </summary>
        public override void DeleteGroup(Guid groupID)
        {
            if(groupID == Guid.Empty)
                return;
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using(SqlCommand cmd = new SqlCommand("dbo.DeleteGroup", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@GroupID", groupID);
                    cmd.ExecuteNonQuery();
                    // The delete notification is sent only after the procedure has run without
                    // throwing, and only when master-data sync is enabled.
                    if(AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
                    {
                        SendGroupDelete(groupID);
                    }
                }
            });
        }
        /// <summary>
        /// Passes the setting name, followed by three null arguments, to an UpdateSecuritySettings
        /// overload that takes a string first, not the connection-first writer above.
        /// </summary>
        public override void DeleteSecuritySettings(String settingName)
        {
            UpdateSecuritySettings(settingName, null, null, null);
        }
        #endregion
    }
}
