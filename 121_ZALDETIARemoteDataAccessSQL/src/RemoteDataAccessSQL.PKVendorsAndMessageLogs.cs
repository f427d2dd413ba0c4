/*
 * Reads the remoting message logs, machine and user name lists, dealer vendors and PK vendors from
 * SQL Server, and writes dealer vendor settings, all as part of the RemoteDataAccessSQL partial
 * class. Almost every database method hands a lambda to m_oRetry.ExecuteWithRetry, which supplies
 * the connection, and also a transaction for the writes. The exceptions are
 * GetDealerVendorName(int, SqlConnection, SqlTransaction) and the static GetPKVendors, which run
 * on a connection the caller already holds. The four log searches share one pattern: reject
 * missing dates, clamp both dates with GetValidSQLDateTime, add only the filters that were set,
 * then map reader columns by ordinal into display objects. GetPKVendorDataAccess keeps one
 * RemoteDataAccessSQL per vendor ID in m_oPKVendorClientDAs, and every access to that dictionary
 * is guarded by m_oLockObject.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns token log rows for display, filtered by date range and optionally by token,
        /// machine and user, using stored procedure dbo.GetTokenRemotingMessageLog.
        /// </summary>
        public override ZALDETIA.CommonLibrary.TokenRemotingMessageLogDisplayList GetTokenRemotingMessageLogForDisplay(ZALDETIA.CommonLibrary.BaseRemotingMessageLogSearch search)
        {
            // DateTime.MinValue stands for an unset date here, so both ends of the range must be
            // given before any connection is used; the check throws a plain System.Exception
            // rather than an argument exception.
            if (search.StartDate == DateTime.MinValue || search.StopDate == DateTime.MinValue)
                throw new System.Exception("ERROR - start/stop dates must be specified");

            // The list is created inside the lambda, so each run of the lambda starts again from
            // an empty list rather than adding to rows from an earlier run.
            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.TokenRemotingMessageLogDisplayList>(conn =>
            {
                ZALDETIA.CommonLibrary.TokenRemotingMessageLogDisplayList dalRecList = new ZALDETIA.CommonLibrary.TokenRemotingMessageLogDisplayList();

                using (SqlCommand cmdList = new SqlCommand("dbo.GetTokenRemotingMessageLog", conn))
                {
                    cmdList.CommandType = CommandType.StoredProcedure;

                    //all following parameters will have defaults when not specified
                    cmdList.Parameters.AddWithValue("@MaxRecords", search.MaxRecords);
                    // Both dates go through GetValidSQLDateTime, so a DateTime outside SQL
                    // Server's datetime range is clamped instead of throwing when the parameter is
                    // sent.
                    cmdList.Parameters.AddWithValue("@StartDate", this.GetValidSQLDateTime(search.StartDate));
                    cmdList.Parameters.AddWithValue("@StopDate", this.GetValidSQLDateTime(search.StopDate));
                    // A TokenID of zero or less, or an empty Guid for machine or user, means that
                    // filter is not applied; the parameter is simply left off the call.
                    if (search.TokenID > 0) cmdList.Parameters.AddWithValue("@TokenID", search.TokenID);
                    if (search.MachineID != Guid.Empty) cmdList.Parameters.AddWithValue("@MachineID", search.MachineID);
                    if (search.UserID != Guid.Empty) cmdList.Parameters.AddWithValue("@UserID", search.UserID);

                    // Columns are read by ordinal: 0 token ID (bigint), 1 user name, 2 machine
                    // name, 3 entry date. A NULL column leaves that property at its default value.
                    using (SqlDataReader reader = cmdList.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.TokenRemotingMessageLogDisplay dalLOB = new ZALDETIA.CommonLibrary.TokenRemotingMessageLogDisplay();

                            if (!reader.IsDBNull(0))
                                dalLOB.TokenID = reader.GetInt64(0);
                            if (!reader.IsDBNull(1))
                                dalLOB.UserName = reader.GetString(1);
                            if (!reader.IsDBNull(2))
                                dalLOB.MachineName = reader.GetString(2);
                            if (!reader.IsDBNull(3))
                                dalLOB.EntryDate = reader.GetDateTime(3);

                            // Rows are added in the order the procedure returns them; no sorting
                            // or trimming to MaxRecords is done here.
                            dalRecList.Add(dalLOB);
                        }
                    }
                }

                return dalRecList;
            });
        }

        /// <summary>
        /// Returns exception log rows from dbo.GetExceptionRemotingMessageLog, using the same date
        /// and optional token, machine and user filters as the token log search.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ExceptionRemotingMessageLogDisplayList GetExceptionRemotingMessageLogForDisplay(ZALDETIA.CommonLibrary.BaseRemotingMessageLogSearch search)
        {
            if (search.StartDate == DateTime.MinValue || search.StopDate == DateTime.MinValue)
                throw new System.Exception("ERROR - start/stop dates must be specified");

            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.ExceptionRemotingMessageLogDisplayList>(conn =>
            {
                ZALDETIA.CommonLibrary.ExceptionRemotingMessageLogDisplayList dalRecList = new ZALDETIA.CommonLibrary.ExceptionRemotingMessageLogDisplayList();

                using (SqlCommand cmdList = new SqlCommand("dbo.GetExceptionRemotingMessageLog", conn))
                {
                    cmdList.CommandType = CommandType.StoredProcedure;

                    //all following parameters will have defaults when not specified
                    cmdList.Parameters.AddWithValue("@MaxRecords", search.MaxRecords);
                    cmdList.Parameters.AddWithValue("@StartDate", this.GetValidSQLDateTime(search.StartDate));
                    cmdList.Parameters.AddWithValue("@StopDate", this.GetValidSQLDateTime(search.StopDate));
                    if (search.TokenID > 0)
                        cmdList.Parameters.AddWithValue("@TokenID", search.TokenID);
                    if (search.MachineID != Guid.Empty)
                        cmdList.Parameters.AddWithValue("@MachineID", search.MachineID);
                    if (search.UserID != Guid.Empty)
                        cmdList.Parameters.AddWithValue("@UserID", search.UserID);
                    // Unlike the other searches, this call always sends the fixed web Centerpoint
                    // machine ID and its display name from the string resources, whatever filters
                    // the caller set.
                    cmdList.Parameters.AddWithValue("@WebCenterpointMachineID", ZALDETIA.AutoloaderLib.Shared.clsMachine.WEB_CENTERPOINT_MACHINE_ID);
                    cmdList.Parameters.AddWithValue("@WebCenterpointMachineName", CommonLibraryResources.Strings.WebCenterpointMachineName);

                    using (SqlDataReader reader = cmdList.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.ExceptionRemotingMessageLogDisplay dalLOB = new ZALDETIA.CommonLibrary.ExceptionRemotingMessageLogDisplay();

                            // Column 0, the log ID, is read with no NULL check, so a NULL ID makes
                            // GetInt32 throw. Columns 1 to 5 are token ID, error message, user
                            // name, machine name and entry date, and each is skipped when NULL.
                            dalLOB.ID = reader.GetInt32(0);
                            if (!reader.IsDBNull(1))
                                dalLOB.TokenID = reader.GetInt64(1);
                            if (!reader.IsDBNull(2))
                                dalLOB.ErrorMessage = reader.GetString(2);
                            if (!reader.IsDBNull(3))
                                dalLOB.UserName = reader.GetString(3);
                            if (!reader.IsDBNull(4))
                                dalLOB.MachineName = reader.GetString(4);
                            if (!reader.IsDBNull(5))
                                dalLOB.EntryDate = reader.GetDateTime(5);

                            dalRecList.Add(dalLOB);
                        }
                    }
                }

                return dalRecList;
            });
        }

        /// <summary>
        /// Returns audit log rows from dbo.GetAuditRemotingMessageLog. This overload is chosen when
        /// the search is an AuditRemotingMessageLogSearch, and it adds an event filter to the
        /// common ones.
        /// </summary>
        public override ZALDETIA.CommonLibrary.AuditRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(ZALDETIA.CommonLibrary.AuditRemotingMessageLogSearch search)
        {
            if (search.StartDate == DateTime.MinValue || search.StopDate == DateTime.MinValue)
                throw new System.Exception("ERROR - start/stop dates must be specified");

            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.AuditRemotingMessageLogDisplayList>(conn =>
            {
                ZALDETIA.CommonLibrary.AuditRemotingMessageLogDisplayList dalRecList = new ZALDETIA.CommonLibrary.AuditRemotingMessageLogDisplayList();

                using (SqlCommand cmdList = new SqlCommand("dbo.GetAuditRemotingMessageLog", conn))
                {
                    cmdList.CommandType = CommandType.StoredProcedure;

                    //all following parameters will have defaults when not specified
                    cmdList.Parameters.AddWithValue("@MaxRecords", search.MaxRecords);
                    cmdList.Parameters.AddWithValue("@StartDate", this.GetValidSQLDateTime(search.StartDate));
                    cmdList.Parameters.AddWithValue("@StopDate", this.GetValidSQLDateTime(search.StopDate));
                    if (search.TokenID > 0)
                        cmdList.Parameters.AddWithValue("@TokenID", search.TokenID);
                    if (search.MachineID != Guid.Empty)
                        cmdList.Parameters.AddWithValue("@MachineID", search.MachineID);
                    if (search.UserID != Guid.Empty)
                        cmdList.Parameters.AddWithValue("@UserID", search.UserID);
                    // Event uses -1 as its "no filter" value, so 0 is a real event to filter on.
                    // For example, Event = 0 sends @Event = 0, while Event = -1 leaves the
                    // parameter off.
                    if (search.Event > -1)
                        cmdList.Parameters.AddWithValue("@Event", search.Event);

                    using (SqlDataReader reader = cmdList.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.AuditRemotingMessageLogDisplay dalLOB = new ZALDETIA.CommonLibrary.AuditRemotingMessageLogDisplay();

                            // Here the ID column is read as bigint and narrowed with
                            // Convert.ToInt32, which throws OverflowException for a value above
                            // Int32.MaxValue (2,147,483,647).
                            dalLOB.ID = Convert.ToInt32(reader.GetInt64(0));
                            if (!reader.IsDBNull(1))
                                dalLOB.TokenID = reader.GetInt64(1);
                            // The event column is read through the indexer and Convert.ToInt32, so
                            // any numeric SQL type (tinyint, smallint, int) converts without a
                            // cast mismatch.
                            if (!reader.IsDBNull(2))
                                dalLOB.Event = Convert.ToInt32(reader[2]);
                            if (!reader.IsDBNull(3))
                                dalLOB.UserName = reader.GetString(3);
                            if (!reader.IsDBNull(4))
                                dalLOB.MachineName = reader.GetString(4);
                            if (!reader.IsDBNull(5))
                                dalLOB.EntryDate = reader.GetDateTime(5);

                            dalRecList.Add(dalLOB);
                        }
                    }
                }

                return dalRecList;
            });
        }


        /// <summary>
        /// Returns function call log rows from dbo.GetFunctionAuditRemotingMessageLog. This
        /// overload is chosen for a FunctionRemotingMessageLogSearch and adds a method name filter.
        /// </summary>
        public override ZALDETIA.CommonLibrary.FunctionRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(ZALDETIA.CommonLibrary.FunctionRemotingMessageLogSearch search)
        {
            if (search.StartDate == DateTime.MinValue || search.StopDate == DateTime.MinValue)
                throw new System.Exception("ERROR - start/stop dates must be specified");

            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.FunctionRemotingMessageLogDisplayList>(conn =>
            {
                ZALDETIA.CommonLibrary.FunctionRemotingMessageLogDisplayList dalRecList = new ZALDETIA.CommonLibrary.FunctionRemotingMessageLogDisplayList();

                using (SqlCommand cmdList = new SqlCommand("dbo.GetFunctionAuditRemotingMessageLog", conn))
                {
                    cmdList.CommandType = CommandType.StoredProcedure;

                    //all following parameters will have defaults when not specified
                    cmdList.Parameters.AddWithValue("@MaxRecords", search.MaxRecords);
                    cmdList.Parameters.AddWithValue("@StartDate", this.GetValidSQLDateTime(search.StartDate));
                    cmdList.Parameters.AddWithValue("@StopDate", this.GetValidSQLDateTime(search.StopDate));
                    if (search.TokenID > 0) 
                        cmdList.Parameters.AddWithValue("@TokenID", search.TokenID);
                    if (search.MachineID != Guid.Empty) 
                        cmdList.Parameters.AddWithValue("@MachineID", search.MachineID);
                    if (search.UserID != Guid.Empty) 
                        cmdList.Parameters.AddWithValue("@UserID", search.UserID);
                    // The method name filter is sent only when it is non-null and non-empty, and
                    // it is first passed through SQLHelper.MakeSQLStatementSafeNoQuotes before
                    // being bound as a parameter.
                    if (search.MethodName != null && search.MethodName.Length > 0)
                        cmdList.Parameters.AddWithValue("@MethodName", ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeNoQuotes(search.MethodName));

                    using (SqlDataReader reader = cmdList.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.FunctionRemotingMessageLogDisplay dalLOB = new ZALDETIA.CommonLibrary.FunctionRemotingMessageLogDisplay();

                            // Column 0 is the log ID, read with no NULL check. Column 2 holds the
                            // method name, where the other log searches have their event or error
                            // message column.
                            dalLOB.ID = reader.GetInt32(0);
                            if (!reader.IsDBNull(1))
                                dalLOB.TokenID = reader.GetInt64(1);
                            if (!reader.IsDBNull(2))
                                dalLOB.MethodName = reader.GetString(2);
                            if (!reader.IsDBNull(3))
                                dalLOB.UserName = reader.GetString(3);
                            if (!reader.IsDBNull(4))
                                dalLOB.MachineName = reader.GetString(4);
                            if (!reader.IsDBNull(5))
                                dalLOB.EntryDate = reader.GetDateTime(5);

                            dalRecList.Add(dalLOB);
                        }
                    }
                }

                return dalRecList;
            });
        }

        /// <summary>
        /// Returns every detail row of one log entry by its ID, from
        /// dbo.GetRemotingMessageLogDetail, in the order the procedure yields them.
        /// </summary>
        public override ZALDETIA.CommonLibrary.BaseRemotingMessageLogDetailDisplayList GetRemotingMessageLogDetailForDisplay(int ID)
        {
            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.BaseRemotingMessageLogDetailDisplayList>(conn =>
            {
                ZALDETIA.CommonLibrary.BaseRemotingMessageLogDetailDisplayList dalRecList = new ZALDETIA.CommonLibrary.BaseRemotingMessageLogDetailDisplayList();

                using (SqlCommand cmdDetailList = new SqlCommand("dbo.GetRemotingMessageLogDetail", conn))
                {
                    cmdDetailList.CommandType = CommandType.StoredProcedure;
                    cmdDetailList.Parameters.AddWithValue("@ID", ID);

                    using (SqlDataReader reader = cmdDetailList.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.BaseRemotingMessageLogDetailDisplay dalLOB = new ZALDETIA.CommonLibrary.BaseRemotingMessageLogDetailDisplay();

                            // ID and SequenceNumber are read with no NULL check, so a NULL in
                            // either column throws SqlNullValueException and the whole call fails.
                            dalLOB.ID = reader.GetInt32(0);
                            dalLOB.SequenceNumber = reader.GetInt32(1);
                            if (!reader.IsDBNull(2))
                            {
                                // When the detail text is NULL, both DetailText and MessageLength
                                // stay at their defaults.
                                dalLOB.DetailText = reader.GetString(2);

                                //store the length of the DetailText string as MessageLength
                                try
                                {
                                    // MessageLength counts .NET characters (UTF-16 code units) of
                                    // the text, not bytes. For example, the text "abc" gives 3.
                                    dalLOB.MessageLength = dalLOB.DetailText.Length;
                                }
                                catch { }
                            }

                            dalRecList.Add(dalLOB);
                        }
                    }
                }

                return dalRecList;
            });
        }

        /// <summary>
        /// returns sqldatetime if valid, else returns mindatetime or max datetime as appropriate
        /// </summary>
        public SqlDateTime GetValidSQLDateTime(DateTime dt)
        {
            // The SqlDateTime bounds are cast to DateTime so that the comparison is between two
            // DateTimes. A value below the lower bound comes back as SqlDateTime.MinValue, one
            // above the upper bound as SqlDateTime.MaxValue, and anything between is cast
            // directly.
            if (dt < (DateTime)SqlDateTime.MinValue)
                return SqlDateTime.MinValue;
            else if (dt > (DateTime)SqlDateTime.MaxValue)
                return SqlDateTime.MaxValue;
            else
                return (SqlDateTime)dt;
        }

        /// <summary>
        /// Returns GUID and name pairs for machines from procedure GetLimitedMachineList. The
        /// procedure name has no schema prefix, so it resolves against the connection's default
        /// schema.
        /// </summary>
        public override ZALDETIA.CommonLibrary.NameValue.GuidNameList GetLimitedMachineList()
        {
            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.NameValue.GuidNameList>(conn =>
            {
                ZALDETIA.CommonLibrary.NameValue.GuidNameList list = new ZALDETIA.CommonLibrary.NameValue.GuidNameList();
                using (SqlCommand cmd = new SqlCommand("GetLimitedMachineList", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.NameValue.GuidName item = new ZALDETIA.CommonLibrary.NameValue.GuidName();
                            // Both columns are read with no NULL check, so a NULL ID or name in
                            // any row throws and no list is returned.
                            item.ID = reader.GetGuid(0);
                            item.Name = reader.GetString(1);
                            list.Add(item);
                        }
                        // Returning from inside the using blocks still disposes the reader and the
                        // command before the list reaches the caller.
                        return list;
                    }
                }
            });
        }

        /// <summary>
        /// Returns GUID and name pairs for users from procedure GetLimitedUserList. Reading and
        /// disposal work the same way as in GetLimitedMachineList.
        /// </summary>
        public override ZALDETIA.CommonLibrary.NameValue.GuidNameList GetLimitedUserList()
        {
            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.NameValue.GuidNameList>(conn =>
            {
                ZALDETIA.CommonLibrary.NameValue.GuidNameList list = new ZALDETIA.CommonLibrary.NameValue.GuidNameList();

                using (SqlCommand cmd = new SqlCommand("GetLimitedUserList", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.NameValue.GuidName item = new ZALDETIA.CommonLibrary.NameValue.GuidName();
                            item.ID = reader.GetGuid(0);
                            item.Name = reader.GetString(1);
                            list.Add(item);
                        }
                        return list;
                    }
                }
            });
        }

        /// <summary>
        /// Adds or updates one dealer vendor with AddUpdateDealerVendor, then records a server
        /// update for users, both inside a single call of the transactional ExecuteWithRetry
        /// overload.
        /// </summary>
        public override void SaveDealerVendor(ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinition dv)
        {
            // The command and UpdateUsersLastServerUpdate both get the same trans, so the vendor
            // write and the user update run in one transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("AddUpdateDealerVendor", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ID", dv.ID);
                    cmd.Parameters.AddWithValue("@Name", dv.Name);
                    cmd.Parameters.AddWithValue("@Status", dv.Status);
                    cmd.Parameters.AddWithValue("@VendorType", dv.Type);
                    // The icon parameter is given SqlDbType.Image explicitly. With AddWithValue, a
                    // DBNull value would be typed as nvarchar, and SQL Server does not convert
                    // that implicitly to a binary parameter.
                    cmd.Parameters.Add("@IconComp", SqlDbType.Image);
                    if (dv.IconComp != null)
                    {
                        cmd.Parameters["@IconComp"].Value = dv.IconComp;
                    }
                    else
                    {
                        cmd.Parameters["@IconComp"].Value = DBNull.Value;
                    }
                    cmd.ExecuteNonQuery();
                }
                // This runs only after ExecuteNonQuery has returned, so an exception from the
                // vendor save skips the user update.
                UpdateUsersLastServerUpdate(conn, false, trans: trans);
            });
        }

        /// <summary>
        /// Returns every dealer vendor with only ID, Name and Status filled. Icon, type and the
        /// per-user settings keep their defaults; GetVendorList fills those.
        /// </summary>
        public override ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetAllDealerVendors()
        {
            return m_oRetry.ExecuteWithRetry<ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList>(conn =>
            {
                ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList ret = new CommonLibrary.DealerVendor.DealerVendorDefinitionList();
                using (SqlCommand cmd = new SqlCommand("GetDealerVendorsList", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // Status is cast from int to DealerVendorStatus without a range check,
                            // so an unknown number becomes an undefined enum value instead of an
                            // error.
                            ret.Add(new CommonLibrary.DealerVendor.DealerVendorDefinition()
                            {
                                ID = reader.GetInt32(0),
                                Name = reader.GetString(1),
                                Status = (DealerVendor.DealerVendorStatus)reader.GetInt32(2)
                            });
                        }
                        return ret;
                    }
                }
            });
        }

        /// <summary>
        /// Returns dealer vendors from GetDealerVendorsLists together with the settings stored for
        /// this instance's user and machine, which come from gUserID and gMachineID.
        /// </summary>
        public override ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetVendorList()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList ret = new CommonLibrary.DealerVendor.DealerVendorDefinitionList();
                using (SqlCommand cmd = new SqlCommand("GetDealerVendorsLists", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // The same user and machine IDs are used as keys when SaveUserVendorSettings
                    // writes, so what is saved there comes back here for the same instance.
                    cmd.Parameters.AddWithValue("@UserID", this.gUserID);
                    cmd.Parameters.AddWithValue("@MachineID", this.gMachineID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            System.Guid? uid;
                            string username;
                            string password;
                            string location;
                            short caching;
                            short priority;

                            // Columns 5 to 10 hold per-user settings and may be NULL. A NULL
                            // becomes null for the user ID and the strings, and 0 for caching and
                            // priority.
                            if (!reader.IsDBNull(5))
                                uid = reader.GetGuid(5);
                            else
                                uid = null;

                            if (!reader.IsDBNull(6))
                                username = reader.GetString(6);
                            else
                                username = null;

                            if (!reader.IsDBNull(7))
                                password = reader.GetString(7);
                            else
                                password = null;

                            if (!reader.IsDBNull(8))
                                location = reader.GetString(8);
                            else
                                location = null;

                            // Caching is stored as smallint and turned into a bool below: any
                            // non-zero value means enabled. For example, 2 gives EnableCaching =
                            // true.
                            if (!reader.IsDBNull(9))
                                caching = reader.GetInt16(9);
                            else
                                caching = 0;

                            if (!reader.IsDBNull(10))
                                priority = reader.GetInt16(10);
                            else
                                priority = 0;

                            // Columns 0 to 4 are read with no NULL check. GetSqlBinary(3).Value
                            // throws SqlNullValueException when the icon is NULL, and the type is
                            // read as smallint while the status is read as int.
                            ret.Add(new CommonLibrary.DealerVendor.DealerVendorDefinition()
                            {
                                ID = reader.GetInt32(0),
                                Name = reader.GetString(1),
                                Status = (DealerVendor.DealerVendorStatus)reader.GetInt32(2),
                                IconComp = reader.GetSqlBinary(3).Value,
                                Type = (DealerVendor.DealerVendorType)reader.GetInt16(4),
                                User_ID = uid,
                                UserName = username,
                                Password = password,
                                InstallLocation = location,
                                EnableCaching = caching != 0,
                                CachePriority = priority
                            });
                        }
                        return ret;
                    }

                }
            });
        }

        /// <summary>
        /// Saves the user name, password, install location and caching settings of one vendor for
        /// this instance's user and machine, through AddUpdateUserDealerVendorSettings inside a
        /// transaction.
        /// </summary>
        public override void SaveUserVendorSettings(ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinition dealerVendor)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("AddUpdateUserDealerVendorSettings", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@DealerVendorID", dealerVendor.ID);
                    // The user and machine come from this instance, not from dealerVendor, so a
                    // User_ID set on the definition is not sent.
                    cmd.Parameters.AddWithValue("@UserID", this.gUserID);
                    cmd.Parameters.AddWithValue("@MachineID", this.gMachineID);
                    cmd.Parameters.AddWithValue("@UserName", dealerVendor.UserName);
                    cmd.Parameters.AddWithValue("@Password", dealerVendor.Password);
                    cmd.Parameters.AddWithValue("@InstallLocation", dealerVendor.InstallLocation);
                    cmd.Parameters.AddWithValue("@EnableCaching", dealerVendor.EnableCaching);
                    cmd.Parameters.AddWithValue("@CachePriority", dealerVendor.CachePriority);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Looks up a vendor name on a connection and transaction owned by the caller, which lets
        /// it run inside a larger unit of work; this method neither opens, commits nor disposes
        /// them.
        /// </summary>
        public override string GetDealerVendorName(int VendorID, SqlConnection conn, SqlTransaction trans)
        {
            // An unknown vendor ID returns the empty string, not null.
            string name = "";

            using (SqlCommand cmd = new SqlCommand("GetDealerVendorName", conn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@VendorID", VendorID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    // Only the first row is read. Further rows are ignored, and a NULL name in
                    // that row makes GetString throw.
                    if (reader.Read())
                        name = reader.GetString(0);
                }
            }

            return name;
        }

        /// <summary>
        /// Wraps the caller-owned overload in the transactional ExecuteWithRetry, which supplies
        /// both the connection and the transaction.
        /// </summary>
        public override string GetDealerVendorName(int VendorID)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return this.GetDealerVendorName(VendorID, conn, trans);
            });
        }

        #region PKVendors

        /// <summary>
        /// Reads PK vendors with dynamic SQL straight from table PKVendors on the given connection.
        /// The two Include flags add WHERE conditions, and UseSentinelDatabaseName replaces real
        /// database names with a marker string.
        /// </summary>
        private static WeltaRia.WebCommon.PKVendorList GetPKVendors(SqlConnection CenterpointConnection,
                                                                            Boolean IncludeInactiveVendors,
                                                                            Boolean IncludeVendorsWithoutClientDB,
                                                                            Boolean UseSentinelDatabaseName)
        {
            WeltaRia.WebCommon.PKVendorList list = new WeltaRia.WebCommon.PKVendorList();
            // String.Format has no arguments here, so it returns the text unchanged; the trailing
            // space separates it from the WHERE clause added below.
            String query = String.Format("SELECT ID,BackendName,VendorStatus,DatabaseName FROM PKVendors ");

            // A WHERE clause is built only when at least one include flag is false. When both are
            // true, every row of PKVendors is returned.
            if (!IncludeInactiveVendors || !IncludeVendorsWithoutClientDB)
            {
                String whereStmt = String.Empty;
                if (!IncludeInactiveVendors)
                {
                    whereStmt += "VendorStatus = 1";
                }
                if (!IncludeVendorsWithoutClientDB)
                {
                    // " AND " is added only when the status condition already exists. For example,
                    // with both flags false the query ends "WHERE VendorStatus = 1 AND
                    // (DatabaseName IS NOT NULL AND LEN(DatabaseName) > 0)"; with only
                    // IncludeInactiveVendors true it ends "WHERE (DatabaseName IS NOT NULL AND
                    // LEN(DatabaseName) > 0)".
                    if (!String.IsNullOrEmpty(whereStmt))
                        whereStmt += " AND ";
                    whereStmt += "(DatabaseName IS NOT NULL AND LEN(DatabaseName) > 0)";
                }

                query += " WHERE " + whereStmt;
            }

            using (SqlCommand cmd = new SqlCommand(query, CenterpointConnection))
            {
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        WeltaRia.WebCommon.PKVendor PKvendor =
                            new WeltaRia.WebCommon.PKVendor();

                        // ID and VendorStatus go through Convert, so any integer column type
                        // works, but a NULL in either throws. A NULL BackendName makes the string
                        // cast throw.
                        PKvendor.ID = Convert.ToInt32(reader[0]);
                        PKvendor.BackendName = (String)reader[1];
                        PKvendor.VendorStatus = Convert.ToByte(reader[2]);

                        // A NULL or empty database name leaves RemoteDatabaseName unset. The
                        // vendor is still added to the list, which happens when
                        // IncludeVendorsWithoutClientDB is true.
                        object vendorDatabaseName = reader[3];
                        if (vendorDatabaseName != null &&
                            vendorDatabaseName != DBNull.Value &&
                            vendorDatabaseName.ToString().Length > 0)
                        {
                            // With the sentinel flag, every vendor that has a database gets the
                            // fixed name "UsesClientDatabase" instead of its real name, so callers
                            // can tell only whether a database exists.
                            PKvendor.RemoteDatabaseName = UseSentinelDatabaseName ? "UsesClientDatabase" : vendorDatabaseName.ToString();
                        }
                        list.Add(PKvendor);
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Returns active vendors only. With OnlyUsingClientDB true, vendors without a database
        /// name are dropped too; with false, active vendors without one are also returned. Real
        /// database names are always kept.
        /// </summary>
        public override WeltaRia.WebCommon.PKVendorList GetActivePKVendors(Boolean OnlyUsingClientDB)
        {
            return m_oRetry.ExecuteWithRetry<WeltaRia.WebCommon.PKVendorList>(conn =>
            {
                // IncludeInactiveVendors is false, IncludeVendorsWithoutClientDB is the negation
                // of OnlyUsingClientDB, and UseSentinelDatabaseName is false, so
                // RemoteDatabaseName holds the real name needed by GetPKVendorDataAccess.
                return GetPKVendors(conn,
                                    false,
                                    !OnlyUsingClientDB,
                                    false);
            });
        }

        /// <summary>
        /// Public form of the static query with all three flags exposed. It is not an override, so
        /// it is reachable only through this concrete type.
        /// </summary>
        public WeltaRia.WebCommon.PKVendorList GetPKVendors(Boolean IncludeInactiveVendors,
                                                                    Boolean IncludeVendorsWithoutClientDB,
                                                                    Boolean UseSentinelDatabaseName)
        {
            return m_oRetry.ExecuteWithRetry<WeltaRia.WebCommon.PKVendorList>(conn =>
            {
                return GetPKVendors(conn,
                                    IncludeInactiveVendors,
                                    IncludeVendorsWithoutClientDB,
                                    UseSentinelDatabaseName);
            });
        }

        /// <summary>
        /// Returns one cached data access object per vendor ID, each pointed at that vendor's
        /// database. The first call for an ID creates it, and later calls return the same instance.
        /// </summary>
        public override ZALDETIA.IDataAccess.IDataAccess GetPKVendorDataAccess(WeltaRia.WebCommon.PKVendor vendor)
        {
            RemoteDataAccessSQL remoteDA;

            // Checking and adding happen under one lock, so two threads asking for the same new
            // vendor cannot both create and add an entry, which would make Dictionary.Add throw.
            lock (m_oLockObject)
            {
                // The dictionary is created on first use inside the lock, so any code reading it
                // must allow for null.
                if (m_oPKVendorClientDAs == null)
                {
                    m_oPKVendorClientDAs = new Dictionary<int, RemoteDataAccessSQL>();
                }

                // The cache is keyed only by vendor ID, so a later call with the same ID but a
                // different RemoteDatabaseName still returns the object built for the first name.
                if (!m_oPKVendorClientDAs.TryGetValue(vendor.ID, out remoteDA))
                {
                    SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(this.ConnectionString);
                    // The new connection string copies this instance's settings and changes only
                    // the initial catalog. If RemoteDatabaseName is unset, the builder's catalog
                    // is set from that unset value.
                    builder.InitialCatalog = vendor.RemoteDatabaseName;

                    remoteDA = new RemoteDataAccessSQL();
                    remoteDA.RunningFromApplication = this.RunningFromApplication;
                    remoteDA.Initialize(true, builder.ToString(), AppConfig, true, null, null);

                    // Cached objects are never removed or disposed here, so they live as long as
                    // this instance.
                    m_oPKVendorClientDAs.Add(vendor.ID, remoteDA);
                }
            }

            return remoteDA;
        }

        /// <summary>
        /// Finds a vendor's data access object by ID alone. On a cache miss it reloads active
        /// vendors that have a database, and it returns null when no such vendor has that ID.
        /// </summary>
        public ZALDETIA.IDataAccess.IDataAccess GetPKVendorDataAccess(int vendorID)
        {
            // This read takes the same lock as GetPKVendorDataAccess(vendor), so it cannot run
            // while an entry is being added. A miss falls through to the locked path.
            RemoteDataAccessSQL cachedDA = null;
            lock (m_oLockObject)
            {
                if (m_oPKVendorClientDAs != null)
                    m_oPKVendorClientDAs.TryGetValue(vendorID, out cachedDA);
            }
            if (cachedDA != null)
            {
                return cachedDA;
            }
            else
            {
                // Two threads that miss at the same time both run this query. The overload called
                // below checks the cache again under the lock, so only one object is created and
                // the other thread gets that same object.
                var vendors = this.GetActivePKVendors(OnlyUsingClientDB: true);
                foreach (var PKVendorResult in vendors)
                {
                    if (PKVendorResult.ID == vendorID)
                    {
                        return GetPKVendorDataAccess(PKVendorResult);
                    }
                }

                // Null covers both an unknown ID and a vendor that is inactive or has no database
                // name.
                return null;
            }
        }

        /// <summary>
        /// Maps one client to its counterpart client ID in each PK vendor, keyed by PKVendorID,
        /// from GetClientsToPKVendorClients.
        /// </summary>
        public override Dictionary<int, Guid> GetPKVendorClientIDs(Guid clientID)
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<int, Guid>>(conn =>
            {
                Dictionary<int, Guid> list = new Dictionary<int, Guid>(0);
                using (SqlCommand cmd = new SqlCommand("GetClientsToPKVendorClients", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // The user and vendor filters are sent as DBNull, so only the client ID
                    // narrows the rows the procedure returns.
                    cmd.Parameters.AddWithValue("@UserID", DBNull.Value);
                    cmd.Parameters.AddWithValue("@ClientID", clientID);
                    cmd.Parameters.AddWithValue("@PKVendorID", DBNull.Value);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // Dictionary.Add throws ArgumentException if the procedure returns two
                        // rows with the same PKVendorID. The direct (int) and (Guid) casts throw
                        // if a column is NULL or of another type.
                        while (reader.Read())
                        {
                            //return PKVendorID, PKVendorClientID pair
                            list.Add((int)reader["PKVendorID"], (Guid)reader["PKVendorClientID"]);
                        }
                        return list;
                    }
                }
            });
        }

        /// <summary>
        /// Maps one client shipping address to its counterpart address ID in each PK vendor, keyed
        /// by PKVendorID. A repeated vendor ID or a NULL column throws, as in GetPKVendorClientIDs.
        /// </summary>
        public override Dictionary<int, Guid> GetPKVendorClientShipIDs(Guid clientShipID)
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<int, Guid>>(conn =>
            {
                Dictionary<int, Guid> list = new Dictionary<int, Guid>(0);
                using (SqlCommand cmd = new SqlCommand("GetClientShipAddrsToPKVendorClientShipAddrs", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ShipID", clientShipID);
                    cmd.Parameters.AddWithValue("@PKVendorID", DBNull.Value);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            //return PKVendorID, PKVendorClientShipID pair
                            list.Add((int)reader["PKVendorID"], (Guid)reader["PKVendorClientShipAddressID"]);
                        }
                        return list;
                    }
                }
            });
        }

        #endregion

        #region IDataAccess member


        /// <summary>
        /// Each read builds a new empty list, so this property never reports errors, and entries
        /// added to a returned list are not kept.
        /// </summary>
        public override ZALDETIA.IDataAccess.OutputErrorList OutputErrors
        {
            get
            {
                return new ZALDETIA.IDataAccess.OutputErrorList();
            }
        }

        public override void ClearOutputErrors()
        {
        }

        /// <summary>
        /// Returns a machine's name from dbo.GetMachineName, or the empty string when no row comes
        /// back or the name is NULL.
        /// </summary>
        public override string GetMachineName(Guid MachineID)
        {
            return m_oRetry.ExecuteWithRetry<string>(conn =>
            {
                string machineName = "";

                using (SqlCommand cmd = new SqlCommand("dbo.GetMachineName", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@MachineID", MachineID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // The && short-circuits, so IsDBNull is called only after Read has moved
                        // the reader onto a row.
                        if (reader.Read() && !reader.IsDBNull(0))
                            machineName = reader.GetString(0);
                    }
                }

                return machineName;
            });
        }

        #endregion
    }
}
