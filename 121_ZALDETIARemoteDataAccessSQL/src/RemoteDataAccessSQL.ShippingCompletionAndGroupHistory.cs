/*
 * Reads and writes several unrelated groups of records in SQL Server: the client grouping change
 * history and each user's last viewed change, brand publish and product key versions, compressed
 * update results and external quote data, shipping completion report assignments per client,
 * manufacturing branches and shipping calendars. Every public method hands its work to
 * m_oRetry.ExecuteWithRetry as a delegate that receives a connection, or a connection and a
 * transaction for most writes, and builds its result only from inside that delegate. Methods with
 * out parameters fill local variables inside the delegate and copy them out after ExecuteWithRetry
 * returns. The methods share no state beyond m_oRetry, so they can be called in any order.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.UpdatePKBusinessLogic;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    //======================================================================================================
    //Function		: RemoteDataAccessSQL Class (Inherited from ARemoteDataAccessSQL)
    //======================================================================================================

    /// <summary>
    /// The RemoteDataAccessSQL will implement methods. 
    /// </summary>
    public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// UserHasNewRecordsToView - to determine is the users last view is greater than the current clientgroup change log count
        /// </summary>
        /// <returns></returns>
        public override bool UserHasNewRecordsToView(Guid UserID, out int LastChngRecordViewed, out int TotalNumberOfChanges, out int LatestChange)
        {
            // The out parameters cannot be assigned inside an anonymous delegate, so the values
            // are gathered in these locals and copied out once the retried call has returned.
            int LastChngRecordViewedtemp = 0;
            int TotalNumberOfChangestemp = 0;
            int LatestChangetemp = 0;
            bool ret = m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                // Reset at the start of each run of the delegate so that, if it runs again, values
                // read on an earlier attempt do not carry over.
                LastChngRecordViewedtemp = 0;
                TotalNumberOfChangestemp = 0;
                LatestChangetemp = 0;
                // The three single-value SELECTs are stacked with UNION ALL, so the reader returns
                // up to three one-column rows that are told apart only by their position in the
                // loop below.
                using (SqlCommand comm = new SqlCommand(@"SELECT LastClientGrpChngViewed FROM Users
                                WHERE UserID=@UserID
                                UNION ALL
                                Select max(ID) as LatestChange from ClientGroupingHistory
                                UNION All
                                Select count(*) as TotalNumberOfChanges from ClientGroupingHistory", conn))
                {
                    comm.Parameters.AddWithValue("@UserID", UserID);

                    using (SqlDataReader dr = comm.ExecuteReader())
                    {
                        // Row 0 is the user's LastClientGrpChngViewed, row 1 is MAX(ID) of the
                        // history, row 2 is the history row count; any other row is ignored.
                        int row = 0;
                        while (dr.Read())
                        {
                            int tmp = 0;
                            if (row == 0)
                            {
                                // A NULL value (for example MAX(ID) over an empty table) becomes
                                // an empty string, TryParse fails and the value stays 0.
                                if (int.TryParse(dr[0].ToString(), out tmp))
                                {
                                    LastChngRecordViewedtemp = tmp;
                                }
                            }
                            if (row == 1)
                            {
                                if (int.TryParse(dr[0].ToString(), out tmp))
                                {
                                    LatestChangetemp = tmp;
                                }
                            }
                            if (row == 2)
                            {
                                if (int.TryParse(dr[0].ToString(), out tmp))
                                {
                                    TotalNumberOfChangestemp = tmp;
                                }
                            }
                            row++;
                        }
                    }
                }

                // New records exist when the last viewed change ID is below the newest history ID;
                // e.g. last viewed 12 and latest 15 gives true, while 15 and 15 gives false.
                return (LastChngRecordViewedtemp < LatestChangetemp);
            });
            LastChngRecordViewed = LastChngRecordViewedtemp;
            TotalNumberOfChanges = TotalNumberOfChangestemp;
            LatestChange = LatestChangetemp;
            return ret;
        }

        /// <summary>
        /// GetClientGroupingHistoryData : To get the ClientGroupingChangeLogList data from the database.
        /// </summary>
        /// <returns>ClientGroupingChangeLogList</returns>
        public override ClientGroupingChangeLogList GetClientGroupingHistoryData(int iFromRow, int iToRow)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                ClientGroupingChangeLogList List = new ClientGroupingChangeLogList();
                // Rows are numbered newest first (descending ID), so @FromRow 1 and @EndRow 20
                // return the 20 most recent changes; BETWEEN is inclusive at both ends, and a
                // FromRow above EndRow returns an empty list.
                using (SqlCommand c = new SqlCommand(@"; WITH NumberedClientGroupingHistory AS
                (
                    SELECT *, ROW_NUMBER() OVER (ORDER BY ID desc) AS RowNumber
                    FROM ClientGroupingHistory
                )
                SELECT * FROM NumberedClientGroupingHistory WHERE RowNumber BETWEEN @FromRow AND @EndRow", conn))
                {
                    c.Parameters.AddWithValue("@FromRow", iFromRow);
                    c.Parameters.AddWithValue("@EndRow", iToRow);
                    using (var dr = c.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            int tmpI;
                            ClientGroupingChangeLog log = new ClientGroupingChangeLog();
                            ClientGroupingChangeUserDetails user = new ClientGroupingChangeUserDetails();
                            DateTime tmpD;

                            // The ID is read through its text form; if it does not parse, log.ID
                            // keeps its default value.
                            if (dr["ID"] != null)
                                if (int.TryParse(dr["ID"].ToString(), out tmpI))
                                    log.ID = tmpI;

                            // A NULL or unparsable date leaves tmpD at DateTime.MinValue, which
                            // the next check treats as absent so ChangeDateTime is not set.
                            DateTime.TryParse(dr["ChangeDateTime"].ToString(), out tmpD);
                            if (tmpD != DateTime.MinValue)
                                log.ChangeDateTime = tmpD;

                            if (dr["ClientGroupingID"] != DBNull.Value)
                                log.GroupID = new Guid(dr["ClientGroupingID"].ToString());

                            // log.User is assigned only when the row has a UserID, so callers must
                            // allow for a log without a user.
                            if (dr["UserID"] != DBNull.Value)
                            {
                                user.UserID = new Guid(dr["UserID"].ToString());
                                log.User = user;
                            }

                            if (dr["Action"] != DBNull.Value)
                            {
                                // Enum.Parse accepts either the member name or its numeric text,
                                // and throws if the stored value matches neither.
                                log.ChangedAction = (ChangeActionBy)System.Enum.Parse(typeof(ChangeActionBy), dr["Action"].ToString());
                            }

                            // The stored XML is handed to the log object to fill in the details of
                            // the change.
                            if (dr["ChangeXml"] != DBNull.Value)
                                log.LoadXml(dr["ChangeXml"].ToString());
                            List.Add(log);
                        }

                        // Returned from inside the delegate so that a fresh list is built on each
                        // attempt.
                        return List;
                    }
                }
            });
        }

        /// <summary>
        /// UpdateGroupChangedLogViewed : To update the LastClientGrpChngViewed with the latest change number in the database.
        /// </summary>
        public override void UpdateGroupChangedLogViewed(int GrpChangeNumber, Guid gUserID)
        {
            // Runs in the transaction passed by the retry helper, and sets the marker that
            // UserHasNewRecordsToView compares against MAX(ID) of the history.
            m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand oCmd = new SqlCommand(@"UPDATE USERS SET LastClientGrpChngViewed = @ChangeNumberViewed
                                    WHERE UserID=@UserID", conn, trans))
                {
                    // The parameters are typed explicitly as int and uniqueidentifier rather than
                    // inferred from the values.
                    oCmd.Parameters.Add("@ChangeNumberViewed", SqlDbType.Int).Value = GrpChangeNumber;
                    oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = gUserID;
                    // ExecuteScalar is used only to run the UPDATE; its result is discarded and a
                    // UserID that matches no row changes nothing without an error.
                    oCmd.ExecuteScalar();
                }
            });
        }

        /// <summary>
        /// Public entry point that supplies a retried connection and transaction to the private
        /// overload, which does the insert.
        /// </summary>
        public override bool SaveClientGroupingChangeLog(ClientGroupingChangeLog oChangeLog, ChangeActionBy oChangeActionBy)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
            {
                return SaveClientGroupingChangeLog(oChangeLog, oChangeActionBy, conn, trans);
            });
        }

        /// <summary>
        /// Takes an open connection and transaction so the insert can also take part in a
        /// transaction that is already running.
        /// </summary>
        private bool SaveClientGroupingChangeLog(ClientGroupingChangeLog changeLog, ChangeActionBy changeActionBy,
            SqlConnection conn, SqlTransaction trans)
        {
            StringBuilder sb = new StringBuilder();
            // The change time is set by the database server with GETDATE(), not from
            // changeLog.ChangeDateTime.
            sb.Append("INSERT INTO ClientGroupingHistory (ClientGroupingID, UserID, ChangedateTime, ChangeXml, Action) " +
                            "VALUES ( @CLIENTGROUPINGID, @USER,GETDATE(),@ChangeXML, @Action)");
            using (SqlCommand comm = new SqlCommand(sb.ToString(), conn, trans))
            {
                comm.CommandType = CommandType.Text;
                comm.Parameters.AddWithValue("@ClientGroupingID", changeLog.GroupID);
                // changeLog.User must be set; a null User throws here before anything is sent to
                // the database.
                comm.Parameters.AddWithValue("@USER", changeLog.User.UserID);
                // The XML produced here is what GetClientGroupingHistoryData later passes to
                // LoadXml.
                comm.Parameters.AddWithValue("@ChangeXml", changeLog.GetXml());
                // The action is passed as the enum value; reading it back relies on Enum.Parse in
                // GetClientGroupingHistoryData.
                comm.Parameters.AddWithValue("@Action", changeActionBy);
                comm.ExecuteScalar();
            }
            // Returns true whenever the insert did not throw; failures reach the caller as
            // exceptions.
            return true;
        }

        /// <summary>
        /// GetPublishVersion - get the PublishVersion for the given BrandID & PKVersion.
        /// </summary>
        /// <param name="brandID"></param>
        /// <param name="pkVersion"></param>
        /// <returns></returns>
        public override int GetPublishVersion(int brandID, int pkVersion)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                // -1 is the result when the procedure returns no rows or only NULL PublishVersion
                // values.
                int iPublishVersion = -1;
                using (var comm = new SqlCommand("GetPublishVersion", conn))
                {
                    comm.CommandType = CommandType.StoredProcedure;
                    comm.Parameters.Add(new SqlParameter("@BrandID", brandID));
                    comm.Parameters.Add(new SqlParameter("@PKVersion", pkVersion));

                    using (var dr = comm.ExecuteReader())
                    {
                        // If several rows come back, the last non-NULL PublishVersion wins; the
                        // cast requires the column to hold an int.
                        while (dr.Read())
                        {
                            if (dr["PublishVersion"] != DBNull.Value)
                                iPublishVersion = (int)dr["PublishVersion"];
                        }
                    }
                }
                return iPublishVersion;
            });
        }

        /// <summary>
        /// GetProductTreeImageLocation - get the ProductTreeImageLocation for the given list of BrandIDs.
        /// </summary>
        /// <param name="brandIDs"></param>
        /// <returns></returns>
        public override Dictionary<int, string> GetProductTreeImageLocation(List<int> brandIDs)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                Dictionary<int, string> dBrandAndLocation = new Dictionary<int, string>();
                // we need at least one brand defined to know which brand is associated with the given PublishVersion
                if (brandIDs != null && brandIDs.Count > 0)
                {
                    // convert brandIDs list to a string to pass into the procedure
                    string csvBrandIDs = "";
                    // Joins the IDs into a comma-separated string for the procedure, e.g. [3, 7,
                    // 12] becomes "3,7,12,".
                    foreach (int brandID in brandIDs)
                    {
                        csvBrandIDs += brandID.ToString() + ",";
                    }
                    // Drops the trailing comma, so "3,7,12," becomes "3,7,12"; the Count check
                    // above keeps the string non-empty here.
                    csvBrandIDs = csvBrandIDs.Substring(0, csvBrandIDs.Length - 1);
                    using (var comm = new SqlCommand("GetProductTreeImageLocation", conn))
                    {
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(new SqlParameter("@BrandIDs", csvBrandIDs));

                        using (var dr = comm.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                // Brands whose location is NULL are left out of the dictionary; a
                                // BrandID returned twice makes Add throw.
                                if (dr["ProductTreeImageLocation"] != DBNull.Value)
                                    dBrandAndLocation.Add((int)dr["BrandID"], (string)dr["ProductTreeImageLocation"]);
                            }
                        }
                    }
                }
                // A null or empty brandIDs list returns an empty dictionary without calling the
                // procedure.
                return dBrandAndLocation;
            });
        }

        /// <summary>
        /// GetBrandByHighestPKVersion - get the BrandID & PKVersion for the highest PKVersion for the given
        ///     Brands.
        /// </summary>
        /// <param name="brandIDs"></param>
        /// <param name="numberOfBrands"></param>
        /// <returns></returns>
        public override Dictionary<int, int> GetBrandByHighestPKVersion(List<int> brandIDs, int numberOfBrands)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                Dictionary<int, int> dBrandAndPKVersion = new Dictionary<int, int>();
                // we need at least one brand defined to know which companies are valid
                if (brandIDs != null && brandIDs.Count > 0)
                {
                    // convert brandIDs list to a string to pass into the procedure
                    string csvBrands = "";
                    // Same comma-separated packing as GetProductTreeImageLocation, e.g. [4, 9]
                    // becomes "4,9" after the last comma is removed.
                    foreach (int id in brandIDs)
                    {
                        csvBrands += id.ToString() + ",";
                    }
                    csvBrands = csvBrands.Substring(0, csvBrands.Length - 1);
                    using (var comm = new SqlCommand("GetBrandByHighestPKVersion", conn))
                    {
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(new SqlParameter("@BrandIDs", csvBrands));
                        // numberOfBrands is passed through to the procedure unchanged and is not
                        // checked here.
                        comm.Parameters.Add(new SqlParameter("@NumberOfBrands", numberOfBrands));

                        using (var dr = comm.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                // Rows need both columns non-NULL to be kept; a repeated BrandID
                                // makes Add throw.
                                if (dr["BrandID"] != DBNull.Value &&
                                    dr["PKVersion"] != DBNull.Value)
                                    dBrandAndPKVersion.Add((int)dr["BrandID"], (int)dr["PKVersion"]);
                            }
                        }
                    }
                }
                return dBrandAndPKVersion;
            });
        }

        /// <summary>
        /// Stores the serialized update result in compressed form against the line item master ID
        /// through a stored procedure, inside the retry helper's transaction.
        /// </summary>
        public override void SaveLineItemMasterUpdatePKResult(Guid lineItemMasterID, UpdatePKResult updateResult, DateTime? generationTime = null)
        {
            // compress the results for the passed in lineItemMasterID
            m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand comm = new SqlCommand("SaveUpdatePKResultsForLIM", conn, trans))
                {
                    comm.CommandType = CommandType.StoredProcedure;

                    // The serialization is compressed before storing; the value is read back
                    // through RemoteDataAccessSQLStatic.GetUpdatePKResultsForQuote.
                    byte[] resultAsBytes = ZALDETIA.CommonLibrary.Zip.ZipData(updateResult.GetSerialization());

                    comm.Parameters.AddWithValue("@LIMID", lineItemMasterID);
                    comm.Parameters.AddWithValue("@Result", resultAsBytes);
                    // When no generation time is given the @GenerationTime parameter is left out
                    // entirely, so the procedure receives no value for it.
                    if (generationTime != null)
                        comm.Parameters.AddWithValue("@GenerationTime", generationTime.Value);

                    comm.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Hands the retried connection to the static helper, which does all of the reading.
        /// </summary>
        public override UpdatePKResultDictionary GetUpdatePKResultsForQuote(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                return RemoteDataAccessSQLStatic.GetUpdatePKResultsForQuote(QuoteID, conn);
            });
        } // GetUpdatePKResultForQuote

        /// <summary>
        /// Hands the retried connection to the static helper, which records the viewed flag for the
        /// line item master.
        /// </summary>
        public override void MarkLineItemMasterUpdatePKResultAsViewed(Guid LineItemMasterID, bool Viewed)
        {
            m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                RemoteDataAccessSQLStatic.MarkLineItemMasterUpdatePKResultAsViewed(LineItemMasterID, Viewed, conn);
            });
        }

        /// <summary>
        /// GetExternalQuoteData - Retrieves the serialized ExternalQuoteData from the database.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        public override string GetExternalQuoteData(Guid QuoteID)
        {
            // Returns an empty string, not null, when the quote has no row or its compressed
            // column is NULL.
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                string returnStr = string.Empty;
                using (var comm = new SqlCommand("GetExternalQuoteData", conn))
                {
                    comm.CommandType = CommandType.StoredProcedure;
                    comm.Parameters.AddWithValue("QuoteID", QuoteID);
                    using (var dr = comm.ExecuteReader())
                    {
                        // Only the first row is read; any further rows are ignored.
                        if (dr.Read())
                        {
                            if (dr["ExternalQuoteDataComp"] != DBNull.Value)
                            {
                                // The column holds compressed bytes, which are unzipped back to
                                // the serialized text.
                                returnStr = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])dr["ExternalQuoteDataComp"]);
                            }
                        }
                    }
                }
                return returnStr;
            });
        }

        /// <summary>
        /// GetAllMPShippingCompletionReports - get all the MP Shipping Completion Reports from the
        ///     SchedulerActiveReports table.
        /// </summary>
        /// <returns></returns>
        public override Dictionary<int, string> GetAllMPShippingCompletionReports()
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                Dictionary<int, string> dReports = new Dictionary<int, string>();

                // Only reports of type 40 are read, sorted by name; rows with a NULL ID or name
                // are skipped.
                using (var comm = new SqlCommand("SELECT ReportID, Name FROM SchedulerActiveReports WHERE ReportType = 40 ORDER BY Name", conn))
                {
                    using (var dr = comm.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            if (dr["ReportID"] != DBNull.Value &&
                                dr["Name"] != DBNull.Value)
                                dReports.Add((int)dr["ReportID"], dr["Name"].ToString());
                        }
                    }
                }

                return dReports;
            });
        } // GetAllMPShippingCompletionReports

        /// <summary>
        /// UpdateClientsToMPShippingCompletionReport - update the ClientsToMPShippingCompletionReport with the given info.
        ///     If the passed in shippingCompletionReportID is -1, delete the entry for the clientID.
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="shippingCompletionReportID"></param>
        /// <param name="sendByFax"></param>
        /// <returns></returns>
        public override bool UpdateClientsToMPShippingCompletionReport(Guid clientID, int shippingCompletionReportID, bool sendByFax)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                // The flag is written as 1 or 0 into SendCompletionReportBy.
                int sendByFaxInt = sendByFax ? 1 : 0;
                bool success = false;

                // Any negative ID, not only -1, takes the delete path; deleting a client that has
                // no row still reports success.
                if (shippingCompletionReportID < 0)
                {
                    // delete it from the table
                    using (var comm = new SqlCommand("DELETE FROM ClientsToMPShippingCompletionReport WHERE ClientID = @ClientID", conn))
                    {
                        // The client ID is passed as its string form in every statement on this
                        // table.
                        comm.Parameters.AddWithValue("@ClientID", clientID.ToString());
                        comm.ExecuteNonQuery();
                        success = true;
                    }
                }
                else
                {
                    // check to see if the entry is already in the table
                    DataSet dsResults;
                    using (var comm = new SqlCommand("SELECT * FROM ClientsToMPShippingCompletionReport WHERE ClientID = @ClientID", conn))
                    {
                        comm.Parameters.AddWithValue("@ClientID", clientID.ToString());
                        SqlDataAdapter adapter = new SqlDataAdapter(comm);
                        dsResults = new DataSet();
                        // The existing row is loaded into a DataSet so it can be compared before
                        // deciding between UPDATE and INSERT.
                        adapter.Fill(dsResults);
                    }

                    // Only the first matching row is examined if more than one exists.
                    if (dsResults.Tables[0].Rows.Count > 0)
                    {
                        // the entry is in the table - do an UPDATE
                        int tempID;
                        bool tempSendByEmail = false;
                        DataRow resultsRow = dsResults.Tables[0].Rows[0];
                        // If either stored column is NULL, nothing is written and the method
                        // returns false.
                        if (resultsRow["ShippingCompletionReportID"] != DBNull.Value &&
                            resultsRow["SendCompletionReportBy"] != DBNull.Value)
                        {
                            // The stored values are read through their text form; a bit column
                            // gives "True" or "False", which Convert.ToBoolean accepts.
                            tempID = Convert.ToInt32(resultsRow["ShippingCompletionReportID"].ToString());
                            tempSendByEmail = Convert.ToBoolean(resultsRow["SendCompletionReportBy"].ToString());
                            // Writes only when something differs; e.g. stored (5, false) and a
                            // call with (5, false) skips the UPDATE and still returns true, while
                            // (7, false) updates the row.
                            if (tempID != shippingCompletionReportID ||
                                tempSendByEmail != sendByFax)
                            {
                                // the info stored is different from what the user has defined
                                using (var comm = new SqlCommand("UPDATE ClientsToMPShippingCompletionReport SET " +
                                    "ShippingCompletionReportID = @ShippingCompletionReportID, " +
                                    "SendCompletionReportBy = @SendCompletionReportBy " +
                                    "WHERE ClientID = @ClientID", conn))
                                {
                                    comm.Parameters.AddWithValue("@ShippingCompletionReportID", shippingCompletionReportID);
                                    comm.Parameters.AddWithValue("@SendCompletionReportBy", sendByFaxInt);
                                    comm.Parameters.AddWithValue("@ClientID", clientID.ToString());
                                    comm.ExecuteNonQuery();
                                    success = true;
                                }
                            }
                            else
                                success = true;
                        }
                    }
                    else
                    {
                        // the record isn't in the table - do an INSERT
                        using (var comm = new SqlCommand("INSERT INTO ClientsToMPShippingCompletionReport VALUES(" +
                            "@ClientID, @ShippingCompletionReportID, @SendCompletionReportBy)", conn))
                        {
                            comm.Parameters.AddWithValue("@ClientID", clientID.ToString());
                            comm.Parameters.AddWithValue("@ShippingCompletionReportID", shippingCompletionReportID);
                            comm.Parameters.AddWithValue("@SendCompletionReportBy", sendByFaxInt);
                            comm.ExecuteNonQuery();
                            success = true;
                        }
                    }
                }

                // True after a delete, an insert, an update or an unchanged match; false only when
                // the existing row had a NULL column.
                return success;
            });
        } // UpdateClientsToMPShippingCompletionReport

        /// <summary>
        /// GetShippingCompletionReportForClient - get the integer ID of the Shipping Completion Report that the
        ///     given Client should receive and how they would like to receive it.
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="sendByFax"></param>
        /// <returns></returns>
        public override int GetShippingCompletionReportForClient(Guid clientID, out bool sendByFax)
        {
            // Declared outside the delegate because the out parameter cannot be set from inside
            // it.
            bool tempSendByFax = false;
            int tempReportID = m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                // -1 means the client has no report assigned, the same value
                // UpdateClientsToMPShippingCompletionReport treats as a request to delete the
                // assignment.
                int reportID = -1;

                // reset as a precaution
                tempSendByFax = false;

                using (var comm = new SqlCommand("SELECT * FROM ClientsToMPShippingCompletionReport WHERE ClientID = @ClientID", conn))
                {
                    comm.Parameters.AddWithValue("@ClientID", clientID.ToString());
                    using (var dr = comm.ExecuteReader())
                    {
                        // Only the first matching row is used; a missing row or a NULL column
                        // leaves -1 and false.
                        if (dr.Read())
                        {
                            if (dr["ShippingCompletionReportID"] != DBNull.Value &&
                                dr["SendCompletionReportBy"] != DBNull.Value)
                            {
                                // Both values are read through their text form, as in
                                // UpdateClientsToMPShippingCompletionReport.
                                reportID = Convert.ToInt32(dr["ShippingCompletionReportID"].ToString());
                                tempSendByFax = Convert.ToBoolean(dr["SendCompletionReportBy"].ToString());
                            }
                        }
                    }
                }

                return reportID;
            });

            // Copied out only after the retried call finishes, so the caller sees the value from
            // the successful attempt.
            sendByFax = tempSendByFax;

            return tempReportID;
        } // GetShippingCompletionReportForClient

        /// <summary>
        /// LoadAllManufacturingBranches- to load all the ManufacturingBranch objects from the database
        /// </summary>
        /// <returns></returns>
        public override Dictionary<int, string> LoadAllManufacturingBranches()
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                Dictionary<int, string> oManufacturingBranchList = new Dictionary<int, string>();

                using (SqlCommand oCmd = new SqlCommand("dbo.LoadAllManufacturingBranches", conn))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            int tmpInt;
                            // A row is kept only when both columns are non-NULL and BranchID
                            // parses as an int; other rows are skipped without an error.
                            if (dr["BranchID"] != DBNull.Value &&
                                dr["Name"] != DBNull.Value &&
                                int.TryParse(dr["BranchID"].ToString(), out tmpInt))
                            {
                                // The name is cast directly, so the Name column must hold a
                                // string; a repeated BranchID makes Add throw.
                                oManufacturingBranchList.Add(tmpInt, (string)dr["Name"]);
                            }
                        }
                    }
                }
                return oManufacturingBranchList;
            });
        } // LoadAllManufacturingBranches

        /// <summary>
        /// LoadAllShippingCalendars - to load all the shipping calendars named
        /// </summary>
        /// <returns></returns>
        public override Dictionary<Guid, string> LoadAllShippingCalendars()
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                Dictionary<Guid, string> oShippingCalendars = new Dictionary<Guid, string>();

                using (SqlCommand oCmd = new SqlCommand("dbo.LoadAllShippingCalendars", conn))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            if (dr["ID"] != DBNull.Value &&
                                dr["Name"] != DBNull.Value)
                            {
                                // The direct casts require ID to be a uniqueidentifier and Name a
                                // string; a repeated ID makes Add throw.
                                oShippingCalendars.Add((Guid)dr["ID"], (string)dr["Name"]);
                            }
                        }
                    }
                }

                return oShippingCalendars;
            });
        } // LoadAllShippingCalendars

        /// <summary>
        /// LoadShippingCalendarRowsByShippingCalendarID - load the rows from the database associated with the passed in ID
        /// </summary>
        /// <param name="CalendarID"></param>
        /// <returns></returns>
        public override ShippingCalendar LoadShippingCalendarRowsByShippingCalendarID(Guid CalendarID)
        {
            return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
            {
                List<ShippingCalendarRow> lRows = new List<ShippingCalendarRow>();

                ShippingCalendar oReturn;
                // An empty calendar ID returns null without a database call; a valid ID with no
                // rows still returns a calendar with an empty row list.
                if (!Guid.Equals(CalendarID, Guid.Empty))
                {
                    using (SqlCommand oCmd =
                        new SqlCommand("dbo.LoadShippingCalendarRowsByShippingCalendarID", conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.Parameters.Add(new SqlParameter("ShippingCalendarID", CalendarID));

                        using (SqlDataReader dr = oCmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                // These are declared for each row, so a NULL column gives the
                                // default value rather than the previous row's.
                                Guid gShippingCalendarRowID = Guid.Empty;
                                // Defaults used when a column is NULL: -1 for the branch,
                                // DateTime.MinValue for each date and null for the integration ID.
                                int iBranchID = -1;
                                DateTime dtCompletionDate = DateTime.MinValue;
                                DateTime dtLoadDate = DateTime.MinValue;
                                DateTime dtShipDate = DateTime.MinValue;
                                string strIntegrationID = null;
                                if (dr["ID"] != DBNull.Value)
                                {
                                    gShippingCalendarRowID = (Guid)dr["ID"];
                                }
                                if (dr["ManufacturingBranchID"] != DBNull.Value)
                                {
                                    // int.Parse throws if a non-NULL branch value is not numeric,
                                    // which ends the load for the whole calendar.
                                    iBranchID = int.Parse(dr["ManufacturingBranchID"].ToString());
                                }
                                if (dr["CompletionDate"] != DBNull.Value)
                                {
                                    // An unparsable date leaves TryParse's default of
                                    // DateTime.MinValue in place, the same value as a NULL date.
                                    DateTime.TryParse(dr["CompletionDate"].ToString(), out dtCompletionDate);
                                }
                                if (dr["LoadDate"] != DBNull.Value)
                                {
                                    DateTime.TryParse(dr["LoadDate"].ToString(), out dtLoadDate);
                                }
                                if (dr["ShipDate"] != DBNull.Value)
                                {
                                    DateTime.TryParse(dr["ShipDate"].ToString(), out dtShipDate);
                                }
                                if (dr["IntegrationID"] != DBNull.Value)
                                {
                                    strIntegrationID = dr["IntegrationID"].ToString();
                                }
                                // IntegrationID is set through an object initializer after the
                                // constructor has taken the ID, branch and three dates.
                                lRows.Add(new ShippingCalendarRow(gShippingCalendarRowID,
                                    iBranchID, dtCompletionDate, dtLoadDate, dtShipDate)
                                {
                                    IntegrationID = strIntegrationID
                                });
                            }
                        }
                        // The calendar is built with an empty name; only its rows come from this
                        // procedure.
                        oReturn = new ShippingCalendar(CalendarID, string.Empty, lRows);
                    }
                }
                else
                    return null;

                return oReturn;
            });
        } // LoadShippingCalendarRowsByShippingCalendarID
    } // RemoteDataAccessSQL
} // ZALDETIA.RemoteDataAccessSQL
