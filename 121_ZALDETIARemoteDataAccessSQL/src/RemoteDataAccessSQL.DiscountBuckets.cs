/*
 * Reads and writes discount data in SQL Server: effective-date periods for client and preset
 * discounts, discount buckets filtered by an effective date, and a few quote and line-item status
 * updates. Each public override passes its work as a delegate to m_oRetry, which hands it an open
 * SqlConnection, plus a SqlTransaction for the writes. The private helpers take that connection as
 * an argument and are called from inside those delegates, so they never open one themselves. For a
 * ship address, the discounts are read first, then their effective-date rows, and both go to
 * ModifyDiscountValuesOnEffectiveDate before the buckets active on the date are attached.
 * GetDiscountsForClient and the public GetBucketsForDiscount hold m_oLockObject while their
 * queries run.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Web;
using System.Linq;
using System.Net.Mail;
using System.Net.NetworkInformation;
using Newtonsoft.Json.Linq;
using ZALDETIA.CommonLibrary;
using ResourceSchedulingClassLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;
using Newtonsoft.Json;
using System.Net.Http;
using ZALDETIA.ApplicationConfiguration;
using System.Net.Http.Headers;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;
using System.Security.Policy;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// DataAccessBridge is a abstraction layer of code which will interface any application with 
    /// the database with which in this case is localDataAccessSQLServer.  The bridge layer will 
    /// contain all the sql statements necessary to support the application(s).  In the event when
    /// the database is switch from SQL Server to Oracle DBMS, the only interface need to be replaced
    /// is this bridge layer and localDataAccessOracleDBMS DLL.
    /// </summary>
    /// 
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        #region DISCOUNTS
        #region Discount Effective Date and Buckets for Client and Preset
        /// <summary>
        /// Replaces every effective-date row for one client and discount. It deletes the existing
        /// rows, then inserts one row per list entry through a DataSet and SqlCommandBuilder, all
        /// on the connection and transaction the delegate receives, and returns true once the
        /// update has run. An empty list leaves the pair with no rows at all. Client and discount
        /// IDs on the rows come from the arguments, not from the list items.
        /// </summary>
        public override bool SaveClientDiscountEffectiveDates(System.Guid clientID, System.Guid discountID, ClientDiscountEffectiveDateList oClientDiscountEffectiveDates)
        {
            return this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                // Deleting before inserting makes the stored set exactly the passed list rather
                // than a merge with older rows for the same client and discount.
                using (SqlCommand cmdOld = new SqlCommand("DELETE FROM ClientDiscountEffectiveDates WHERE ClientID = @ClientID and DiscountID = @DiscountID", conn, trans))
                {
                    cmdOld.CommandType = CommandType.Text;
                    cmdOld.Parameters.AddWithValue("@ClientID", clientID);
                    cmdOld.Parameters.AddWithValue("@DiscountID", discountID);

                    cmdOld.ExecuteNonQuery();
                }

                //now save the new values
                using (SqlCommand sqlCmd = new SqlCommand("SELECT * FROM ClientDiscountEffectiveDates", conn, trans))
                {
                    sqlCmd.CommandType = CommandType.Text;

                    // The unfiltered SELECT gives the adapter its schema, and SqlCommandBuilder
                    // derives the INSERT from those columns when Update runs. Fill also loads
                    // every existing row of the table into the DataSet, not only this client's.
                    SqlDataAdapter oDataAdapter = new SqlDataAdapter(sqlCmd);
                    SqlCommandBuilder oCmdBuilder = new SqlCommandBuilder(oDataAdapter);

                    DataSet oDataSet = new DataSet();
                    oDataAdapter.Fill(oDataSet, "ClientDiscountEffectiveDates");

                    foreach (ClientDiscountEffectiveDate oClientDiscountEffectiveDate in oClientDiscountEffectiveDates)
                    {
                        //add rows to ClientDiscountEffectiveDates
                        DataRow oNewRow = oDataSet.Tables[0].NewRow();
                        // Each new row is stamped with the method's clientID and discountID, so
                        // list items that carry other IDs are still saved under this pair.
                        oNewRow["ClientID"] = clientID;
                        oNewRow["DiscountID"] = discountID;
                        oNewRow["Value"] = oClientDiscountEffectiveDate.Percent;
                        oNewRow["StartDate"] = oClientDiscountEffectiveDate.StartDate;

                        // Both DateTime.MinValue and DateTime.MaxValue mean no end and are stored
                        // as NULL. For example, an entry ending at DateTime.MaxValue saves EndDate
                        // NULL, which the date-window query in
                        // GetEffectiveDatesForClientDiscountIds then treats as open-ended.
                        if (oClientDiscountEffectiveDate.EndDate == DateTime.MinValue || oClientDiscountEffectiveDate.EndDate == DateTime.MaxValue)
                            oNewRow["EndDate"] = System.DBNull.Value;
                        else
                            oNewRow["EndDate"] = oClientDiscountEffectiveDate.EndDate;

                        // Guid.Empty means the entry is not tied to a preset and is stored as NULL
                        // rather than as an all-zero GUID.
                        if (oClientDiscountEffectiveDate.PresetDiscountID == Guid.Empty)
                            oNewRow["PresetDiscountID"] = System.DBNull.Value;
                        else
                            oNewRow["PresetDiscountID"] = oClientDiscountEffectiveDate.PresetDiscountID;

                        // LastUpdated is the local clock time of the machine running this code,
                        // taken once per row.
                        oNewRow["LastUpdated"] = DateTime.Now;

                        oDataSet.Tables[0].Rows.Add(oNewRow);
                    }

                    // Update sends one INSERT for each row added in the loop, inside the same
                    // transaction as the DELETE above.
                    oDataAdapter.Update(oDataSet, "ClientDiscountEffectiveDates");
                }
                // The delegate never returns false; a failing command throws out of the delegate
                // instead.
                return true;
            });
        }

        /// <summary>
        /// Reads effective-date rows left-joined to PresetDiscounts, so a row linked to a preset
        /// carries that preset's name and percent. With Guid.Empty the WHERE clause is left off and
        /// rows for every discount are returned. DiscountID on each item is set from the argument
        /// rather than read from the row.
        /// </summary>
        public override DiscountEffectiveDateList GetDiscountEffectiveDates(System.Guid discountID)
        {
            return this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                DiscountEffectiveDateList oDiscountEffectiveDates = new DiscountEffectiveDateList();

                StringBuilder sql = new StringBuilder();
                sql.Append("SELECT DiscountEffectiveDate.*, PresetDiscounts.PresetName, PresetDiscounts.DiscountPercent FROM DiscountEffectiveDate ");
                sql.Append(" LEFT JOIN PresetDiscounts on DiscountEffectiveDate.PresetDiscountID = PresetDiscounts.PresetDiscountID ");
                // This test and the one before the parameter is added must stay in step: WHERE
                // text without the parameter makes SQL Server reject the undeclared @DiscountID.
                if (discountID != Guid.Empty)
                {
                    sql.Append("WHERE DiscountEffectiveDate.DiscountID=@DiscountID");
                }

                using (SqlCommand dCmd = new SqlCommand(sql.ToString(), conn))
                {
                    if (discountID != Guid.Empty)
                    {
                        SqlParameter discountIDParam = new SqlParameter("@DiscountID", SqlDbType.UniqueIdentifier);
                        discountIDParam.Value = discountID;
                        dCmd.Parameters.Add(discountIDParam);
                    }

                    dCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    dCmd.CommandType = CommandType.Text;

                    using (SqlDataReader dr = dCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            DiscountEffectiveDate oDiscountEffectiveDate = new DiscountEffectiveDate();

                            oDiscountEffectiveDate.DiscountID = discountID;
                            // Value is converted without a NULL check, so a NULL Value makes
                            // Convert.ToSingle throw InvalidCastException.
                            oDiscountEffectiveDate.Percent = Convert.ToSingle(dr["Value"]);

                            // A PresetDiscount is built only when the row has a link. PresetName
                            // and DiscountPercent come from the joined table, so a link to a
                            // missing preset reads NULL there.
                            if (dr["PresetDiscountID"] != System.DBNull.Value)
                            {
                                PresetDiscount oPresetDiscount = new PresetDiscount((Guid)dr["PresetDiscountID"]);
                                oPresetDiscount.PresetDiscountName = dr["PresetName"].ToString();
                                oPresetDiscount.DiscountPercent = Convert.ToSingle(dr["DiscountPercent"]);

                                oDiscountEffectiveDate.PresetDiscount = oPresetDiscount;
                            }

                            object start = dr["StartDate"];
                            // A NULL StartDate or EndDate reads as DateTime.MaxValue, and a NULL
                            // LastUpdated as DateTime.MinValue. An open end saved by
                            // SaveClientDiscountEffectiveDates as NULL therefore comes back as
                            // MaxValue.
                            DateTime dtStart = start == System.DBNull.Value ? DateTime.MaxValue : Convert.ToDateTime(start);
                            oDiscountEffectiveDate.StartDate = dtStart;

                            object finish = dr["EndDate"];
                            DateTime dtFinish = finish == System.DBNull.Value ? DateTime.MaxValue : Convert.ToDateTime(finish);
                            oDiscountEffectiveDate.EndDate = dtFinish;
                            object lastUpdated = dr["LastUpdated"];
                            oDiscountEffectiveDate.LastUpdated = lastUpdated == System.DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(lastUpdated);
                            oDiscountEffectiveDates.Add(oDiscountEffectiveDate);
                        }
                    }

                    return oDiscountEffectiveDates;
                }
            });
        }

        /// <summary>
        /// Reads effective-date rows from PresetDiscountEffectiveDates for one preset, or for all
        /// presets when the ID is Guid.Empty. PresetDiscountID on each item is the argument, not
        /// the row value. NULL dates are mapped the same way as in GetDiscountEffectiveDates.
        /// </summary>
        public override PresetDiscountEffectiveDateList GetPresetDiscountEffectiveDates(Guid presetDiscountID)
        {
            return this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                PresetDiscountEffectiveDateList oPresetDiscountEffectiveDates = new PresetDiscountEffectiveDateList();

                StringBuilder sql = new StringBuilder();
                sql.Append("SELECT PresetDiscountEffectiveDates.* FROM PresetDiscountEffectiveDates ");
                if (presetDiscountID != Guid.Empty)
                {
                    sql.Append("WHERE PresetDiscountID = @PresetDiscountID");
                }

                using (SqlCommand dCmd = new SqlCommand(sql.ToString(), conn))
                {
                    if (presetDiscountID != Guid.Empty)
                    {
                        SqlParameter discountIDParam = new SqlParameter("@PresetDiscountID", SqlDbType.UniqueIdentifier);
                        discountIDParam.Value = presetDiscountID;
                        dCmd.Parameters.Add(discountIDParam);
                    }

                    dCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    dCmd.CommandType = CommandType.Text;

                    oPresetDiscountEffectiveDates = new PresetDiscountEffectiveDateList();

                    using (SqlDataReader dr = dCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            PresetDiscountEffectiveDate oPresetDiscountEffectiveDate = new PresetDiscountEffectiveDate();

                            oPresetDiscountEffectiveDate.PresetDiscountID = presetDiscountID;
                            // As above, a NULL Value throws here because the conversion has no
                            // NULL check.
                            oPresetDiscountEffectiveDate.Percent = Convert.ToSingle(dr["Value"]);
                            object start = dr["StartDate"];
                            DateTime dtStart = start == System.DBNull.Value ? DateTime.MaxValue : Convert.ToDateTime(start);
                            oPresetDiscountEffectiveDate.StartDate = dtStart;

                            object finish = dr["EndDate"];
                            DateTime dtFinish = finish == System.DBNull.Value ? DateTime.MaxValue : Convert.ToDateTime(finish);
                            oPresetDiscountEffectiveDate.EndDate = dtFinish;

                            object lastUpdated = dr["LastUpdated"];
                            oPresetDiscountEffectiveDate.LastUpdated = lastUpdated == System.DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(lastUpdated);
                            oPresetDiscountEffectiveDates.Add(oPresetDiscountEffectiveDate);
                        }
                    }

                    return oPresetDiscountEffectiveDates;
                }
            });
        }

        /// <summary>
        /// Returns, keyed by discount ID, the client's effective-date row in force on effectiveDate
        /// for each listed discount. Discounts with no such row are absent from the dictionary. It
        /// runs on the caller's connection, and no transaction is attached to the command.
        /// </summary>
        private Dictionary<Guid, ClientDiscountEffectiveDate> GetEffectiveDatesForClientDiscountIds(DateTime effectiveDate, Guid clientId, List<Guid> discountIds, SqlConnection conn)
        {
            Dictionary<Guid, ClientDiscountEffectiveDate> dictClientDiscountEffectiveDates
                = new Dictionary<Guid, ClientDiscountEffectiveDate>();

            // The guard skips the query for an empty list, since IN () with no items is a syntax
            // error in SQL Server; the result is then an empty dictionary.
            if (discountIds.Count > 0)
            {
                // One named parameter per ID, so three IDs give IN
                // (@DiscountId0,@DiscountId1,@DiscountId2). Only these generated names go into the
                // SQL text; the IDs travel as parameter values. SQL Server's cap of 2100
                // parameters per request bounds how many IDs one call can take.
                List<string> discountParams = new List<string>();
                for (int i = 0; i < discountIds.Count; i++)
                    discountParams.Add("@DiscountId" + i);

                // "NOT StartDate > d" keeps rows whose start is on or before d. Under SQL's
                // three-valued logic, a NULL end makes "NOT EndDate < d" unknown, so a NULL
                // EndDate is tested separately and such open-ended rows are returned.
                using (SqlCommand dCmd = new SqlCommand("SELECT DiscountID, Value, PresetDiscountID, StartDate, EndDate, LastUpdated " +
                                "FROM ClientDiscountEffectiveDates" +
                                " WHERE ClientID = @ClientId " +
                                "AND NOT StartDate > @EffectiveDate " +
                                "AND (EndDate IS NULL OR NOT EndDate < @EffectiveDate) " +
                                "AND DiscountID IN (" + String.Join(",", discountParams.ToArray()) + ")", conn))
                {
                    dCmd.Parameters.Add(new SqlParameter("ClientId", clientId));
                    dCmd.Parameters.Add(new SqlParameter("EffectiveDate", effectiveDate));
                    for (int i = 0; i < discountIds.Count; i++)
                        dCmd.Parameters.Add(new SqlParameter(discountParams[i], discountIds[i]));
                    using (SqlDataReader dr = dCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            ClientDiscountEffectiveDate oTemp = new ClientDiscountEffectiveDate();
                            // Columns are read by position, so the order must match the SELECT
                            // list: DiscountID, Value, PresetDiscountID, StartDate, EndDate,
                            // LastUpdated.
                            oTemp.DiscountID = (Guid)dr[0];
                            oTemp.ClientID = clientId;
                            // A NULL in an optional column leaves that property at its default.
                            if (dr[1] != System.DBNull.Value)
                                oTemp.Percent = Convert.ToSingle(dr[1]);
                            if (dr[2] != System.DBNull.Value)
                                oTemp.PresetDiscountID = (Guid)dr[2];
                            // StartDate needs no NULL check: a NULL start makes "NOT StartDate >
                            // @EffectiveDate" unknown, so the WHERE clause never returns such a
                            // row.
                            oTemp.StartDate = Convert.ToDateTime(dr[3]);
                            if (dr[4] != System.DBNull.Value)
                                oTemp.EndDate = Convert.ToDateTime(dr[4]);
                            if (dr[5] != System.DBNull.Value)
                                oTemp.LastUpdated = Convert.ToDateTime(dr[5]);
                            // If two rows for the same discount both cover the date,
                            // Dictionary.Add throws ArgumentException on the second one.
                            dictClientDiscountEffectiveDates.Add(oTemp.DiscountID, oTemp);
                        } // while dr.Read()
                    } // using dr
                } // using dCmd
            } // if discountids.count>0

            return dictClientDiscountEffectiveDates;
        } // GetEffectiveDatesForClientDiscountIds()

        /// <summary>
        /// Same lookup as GetEffectiveDatesForClientDiscountIds but for preset IDs, with no client
        /// filter. It skips the query on an empty list, and a second row covering the date for the
        /// same preset makes Add throw.
        /// </summary>
        private Dictionary<Guid, PresetDiscountEffectiveDate> GetEffectiveDatesForPresetDiscountIds(DateTime effectiveDate, List<Guid> presetIds, SqlConnection conn)
        {
            Dictionary<Guid, PresetDiscountEffectiveDate> dictPresetDiscountEffectiveDates
                = new Dictionary<Guid, PresetDiscountEffectiveDate>();

            if (presetIds.Count > 0)
            {
                List<string> presetParams = new List<string>();
                for (int i = 0; i < presetIds.Count; i++)
                    presetParams.Add("@PresetDiscountId" + i);

                using (SqlCommand dCmd = new SqlCommand("SELECT PresetDiscountID, Value, StartDate, EndDate, LastUpdated " +
                                "FROM PresetDiscountEffectiveDates" +
                                " WHERE NOT StartDate > @EffectiveDate " +
                                "AND (EndDate IS NULL OR NOT EndDate < @EffectiveDate) " +
                                "AND PresetDiscountID IN (" + String.Join(",", presetParams.ToArray()) + ")", conn))
                {
                    dCmd.Parameters.Add(new SqlParameter("EffectiveDate", effectiveDate));
                    for (int i = 0; i < presetIds.Count; i++)
                        dCmd.Parameters.Add(new SqlParameter(presetParams[i], presetIds[i]));
                    using (SqlDataReader dr = dCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            PresetDiscountEffectiveDate oTemp = new PresetDiscountEffectiveDate();
                            oTemp.PresetDiscountID = (Guid)dr[0];
                            // Value and LastUpdated are read without a NULL check, so rows here
                            // are expected to have both set; a NULL in either makes the conversion
                            // throw InvalidCastException.
                            oTemp.Percent = Convert.ToSingle(dr[1]);
                            oTemp.StartDate = Convert.ToDateTime(dr[2]);
                            if (dr[3] != System.DBNull.Value)
                                oTemp.EndDate = Convert.ToDateTime(dr[3]);
                            oTemp.LastUpdated = Convert.ToDateTime(dr[4]);
                            dictPresetDiscountEffectiveDates.Add(oTemp.PresetDiscountID, oTemp);
                        } // while dr.Read()
                    } // using dr
                } // using dCmd
            } // if presetIds.count>0

            return dictPresetDiscountEffectiveDates;
        } // GetEffectiveDatesForPresetDiscountIds()

        /// <summary>
        /// Returns the client's discount buckets that are active on EffectiveDate, grouped by
        /// discount ID. A discount whose buckets all fall outside the window gets no key at all.
        /// Here a NULL bucket date becomes DateTime.MinValue and means unbounded, unlike the
        /// MaxValue mapping in the effective-date readers.
        /// </summary>
        private Dictionary<Guid, DiscountBucketList> GetDiscountBucketsForClient(System.Guid ClientID, SqlConnection pplusConn, DateTime EffectiveDate)
        {
            Dictionary<Guid, DiscountBucketList> dictBuckets = new Dictionary<Guid, DiscountBucketList>();

            StringBuilder sql = new StringBuilder();
            sql.Append("SELECT Discounts2Clients.DiscountID, DiscountBuckets.* ");
            sql.Append("FROM Clients ");
            sql.Append("INNER JOIN Discounts2Clients ON Clients.ClientID = Discounts2Clients.ClientID ");
            sql.Append("LEFT OUTER JOIN DiscountBuckets ON Discounts2Clients.DiscountID = DiscountBuckets.DiscountID ");
            sql.Append("WHERE (((Clients.ClientID)=@ClientID))");

            SqlCommand dCmd = new SqlCommand(sql.ToString(), pplusConn);
            SqlParameter clientIDParam = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
            clientIDParam.Value = ClientID;
            dCmd.Parameters.Add(clientIDParam);

            dCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            dCmd.CommandType = CommandType.Text;

            using (SqlDataReader dr = dCmd.ExecuteReader())
            {
                while (dr.Read())
                {
                    // Dates are read before the bucket check. On a LEFT JOIN row for a discount
                    // with no buckets, every bucket column is NULL, so both dates become MinValue.
                    object start = dr["StartDate"];
                    DateTime dtStart = start == System.DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(start);
                    object finish = dr["EndDate"];
                    DateTime dtFinish = finish == System.DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(finish);
                    // A NULL DiscountBucketID marks a discount with no buckets, and the row is
                    // skipped.
                    if (dr["DiscountBucketID"] != System.DBNull.Value)
                    {
                        //--check for valid dates--
                        if (dtStart == DateTime.MinValue || EffectiveDate >= dtStart)
                        {
                            // Both bounds are inclusive, and MinValue on either side means that
                            // side is open. Stored times are compared as they are, so a bucket
                            // ending at 17:00 on a day still matches an EffectiveDate of 12:00
                            // that day. GetBucketsForDiscount truncates the end to midnight first
                            // and would exclude it.
                            if (dtFinish == DateTime.MinValue || EffectiveDate <= dtFinish)
                            {
                                DiscountBucket bucket = new DiscountBucket();
                                bucket.DiscountBucketID = Convert.ToInt32(dr["DiscountBucketID"]);
                                if (dr["Name"] != System.DBNull.Value)
                                    bucket.Name = dr["Name"].ToString();
                                bucket.DiscountID = (Guid)dr["DiscountID"];
                                if (dr["TreeID"] != System.DBNull.Value)
                                    bucket.TreeID = Convert.ToInt32(dr["TreeID"]);
                                if (dr["DiscountPercent"] != System.DBNull.Value)
                                    bucket.DiscountPercent = (float)Convert.ToDouble(dr["DiscountPercent"]);
                                if (dr["LowThreshold"] != System.DBNull.Value)
                                    bucket.LowThreshold = (float)Convert.ToDouble(dr["LowThreshold"]);
                                if (dr["HighThreshold"] != System.DBNull.Value)
                                    bucket.HighThreshold = (float)Convert.ToDouble(dr["HighThreshold"]);
                                if (dr["Priority"] != System.DBNull.Value)
                                    bucket.Priority = Convert.ToByte(dr["Priority"]);
                                bucket.StartDate = dtStart;
                                bucket.EndDate = dtFinish;

                                // The first bucket of each discount creates its list, and later
                                // buckets append to it.
                                if (!dictBuckets.ContainsKey(bucket.DiscountID))
                                    dictBuckets.Add(bucket.DiscountID, new DiscountBucketList());
                                dictBuckets[bucket.DiscountID].Add(bucket);
                            }//if
                        }//if
                    }//if
                }
            }

            return dictBuckets;
        }

        /// <summary>
        /// A Guid.Empty client returns an empty list without running a query. Otherwise the private
        /// overload runs on the supplied connection while m_oLockObject is held. The lock is taken
        /// inside the delegate, so it is acquired only after m_oRetry has supplied the connection.
        /// </summary>
        public override DiscountInfoList GetDiscountsForClient(System.Guid ClientID, DateTime EffectiveDate)
        {
            return this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                DiscountInfoList discounts;
                if (ClientID != System.Guid.Empty)
                {
                    lock (this.m_oLockObject)
                    {
                        discounts = this.GetDiscountsForClient(ClientID, EffectiveDate, conn);
                    }
                }
                else
                {
                    discounts = new DiscountInfoList();
                }
                return discounts;
            });
        }

        /// <summary>
        /// Builds the discounts linked to one ship address. A single query reads them, then
        /// ship-address effective dates are fetched, both are passed to
        /// ModifyDiscountValuesOnEffectiveDate with the preset map, and each discount receives the
        /// buckets active on EffectiveDate. Every call runs on the same connection.
        /// </summary>
        private DiscountInfoList GetDiscountsForClientShipAddr(Guid ShipID, DateTime EffectiveDate, SqlConnection pplusConn)
        {
            DiscountInfoList discounts = new DiscountInfoList();
            List<System.Guid> discountIds = new List<System.Guid>();
            Dictionary<Guid, Guid> dictDiscountIdToPresetId = new Dictionary<Guid, Guid>();

            SqlCommand dCmd = new SqlCommand("SELECT Discounts.DiscountID, Discounts.DiscountName, Discounts2ClientsShipAddresses.DiscountPercent, Discounts2ClientsShipAddresses.Token, Discounts2ClientsShipAddresses.PresetDiscountID FROM ClientsShipAddresses INNER JOIN (Discounts INNER JOIN Discounts2ClientsShipAddresses ON Discounts.DiscountID = Discounts2ClientsShipAddresses.DiscountID) ON ClientsShipAddresses.ID = Discounts2ClientsShipAddresses.ClientShipAddressID WHERE ClientsShipAddresses.ID = @ClientsShipAddressesID", pplusConn);
            SqlParameter clientIDParam = new SqlParameter("@ClientsShipAddressesID", SqlDbType.UniqueIdentifier);
            clientIDParam.Value = ShipID;
            dCmd.Parameters.Add(clientIDParam);
            dCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            dCmd.CommandType = CommandType.Text;
            using (SqlDataReader dr = dCmd.ExecuteReader())
            {
                while (dr.Read())
                {
                    DiscountInfo discount = new DiscountInfo();
                    discount.ID = (Guid)dr["DiscountID"];
                    // DiscountName is cast and DiscountPercent converted without NULL checks, so a
                    // NULL in either throws InvalidCastException.
                    discount.Name = (string)dr["DiscountName"];
                    discount.Value = Convert.ToSingle(dr["DiscountPercent"]);
                    // Every discount from this path is tagged with the ClientShipping source.
                    discount.Source = ZALDETIA.CommonLibrary.DiscountInfo.DiscountSourceEnum.ClientShipping;
                    if (dr["Token"] != System.DBNull.Value)
                        discount.Token = (string)dr["Token"];
                    // Only discounts with a preset enter the map. A discount linked twice to this
                    // address with presets makes Add throw ArgumentException.
                    if (dr["PresetDiscountID"] != System.DBNull.Value)
                        dictDiscountIdToPresetId.Add(discount.ID, (Guid)dr["PresetDiscountID"]);
                    discounts.Add(discount);
                    // All discount IDs are collected, with or without a preset, for the
                    // effective-date lookup that follows.
                    discountIds.Add(discount.ID);
                }
            }

            //now get effective dates from main Discounts
            Dictionary<Guid, ClientDiscountEffectiveDate> dictClientDiscountEffectiveDates
                = GetEffectiveDatesForShippingDiscountIds(EffectiveDate, ShipID, discountIds, pplusConn);

            //now if an effective date applies, edit the discount
            ModifyDiscountValuesOnEffectiveDate(discounts, dictClientDiscountEffectiveDates, dictDiscountIdToPresetId, EffectiveDate, pplusConn);

            // One bucket query runs per discount. These queries can share the connection only
            // because the using block above has already closed the reader, and a connection serves
            // one open reader at a time unless multiple active result sets are enabled.
            foreach (DiscountInfo oDiscountInfo in discounts)
            {
                oDiscountInfo.Buckets = this.GetBucketsForDiscount(oDiscountInfo.ID, pplusConn, EffectiveDate);
            }

            return discounts;
        }

        /// <summary>
        /// Public entry for one discount's active buckets. Unlike GetDiscountsForClient, the lock
        /// is taken before m_oRetry runs, so it is held while the connection is obtained as well as
        /// during the query.
        /// </summary>
        public DiscountBucketList GetBucketsForDiscount(System.Guid DiscountID, DateTime EffectiveDate)
        {
            lock (this.m_oLockObject)
            {
                return this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    return GetBucketsForDiscount(DiscountID, conn, EffectiveDate);
                });
            }
        }

        /// <summary>
        /// Returns the buckets of one discount that are active on EffectiveDate, with both bounds
        /// inclusive and a NULL bound meaning open. The command is not given a transaction.
        /// </summary>
        private DiscountBucketList GetBucketsForDiscount(System.Guid DiscountID, SqlConnection pplusConn, DateTime EffectiveDate)
        {
            DiscountBucketList buckets = new DiscountBucketList();

            SqlCommand dCmd = new SqlCommand("SELECT DiscountBuckets.* FROM DiscountBuckets WHERE DiscountID = @DiscountID", pplusConn);
            SqlParameter discountIDParam = new SqlParameter("@DiscountID", SqlDbType.UniqueIdentifier);
            discountIDParam.Value = DiscountID;
            dCmd.Parameters.Add(discountIDParam);

            dCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            dCmd.CommandType = CommandType.Text;

            SqlDataReader dr = dCmd.ExecuteReader();
            while (dr.Read())
            {
                object start = dr["StartDate"];
                // Stored dates are cut to midnight before comparing, but EffectiveDate is not. A
                // bucket ending 17:00 on a day thus ends at 00:00, and an EffectiveDate of 12:00
                // that day falls after it and is excluded.
                DateTime dtStart = (start == System.DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(start)).Date;
                object finish = dr["EndDate"];
                DateTime dtFinish = (finish == System.DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(finish)).Date;
                //--check for valid dates--
                if (dtStart == DateTime.MinValue || EffectiveDate >= dtStart)
                {
                    if (dtFinish == DateTime.MinValue || EffectiveDate <= dtFinish)
                    {
                        DiscountBucket bucket = new DiscountBucket();
                        // No outer join feeds this query, so DiscountBucketID is always present
                        // and is converted without a NULL check.
                        bucket.DiscountBucketID = Convert.ToInt32(dr["DiscountBucketID"]);
                        if (dr["Name"] != System.DBNull.Value)
                            bucket.Name = dr["Name"].ToString();
                        bucket.DiscountID = (Guid)dr["DiscountID"];
                        if (dr["TreeID"] != System.DBNull.Value)
                            bucket.TreeID = Convert.ToInt32(dr["TreeID"]);
                        if (dr["DiscountPercent"] != System.DBNull.Value)
                            bucket.DiscountPercent = (float)Convert.ToDouble(dr["DiscountPercent"]);
                        if (dr["LowThreshold"] != System.DBNull.Value)
                            bucket.LowThreshold = (float)Convert.ToDouble(dr["LowThreshold"]);
                        if (dr["HighThreshold"] != System.DBNull.Value)
                            bucket.HighThreshold = (float)Convert.ToDouble(dr["HighThreshold"]);
                        if (dr["Priority"] != System.DBNull.Value)
                            bucket.Priority = Convert.ToByte(dr["Priority"]);
                        bucket.StartDate = dtStart;
                        bucket.EndDate = dtFinish;
                        buckets.Add(bucket);
                    }//if
                }//if
            }

            // Closing the reader frees the connection for the next command;
            // GetDiscountsForClientShipAddr calls this once per discount on one connection.
            dr.Close();
            return buckets;
        }

        #endregion

        #endregion

        #region QUOTE LINES
        /// <summary>
        /// Stamps a line item with the time its special-order email went out.
        /// SwitchToLatestDBSchemaVersion picks LineItemsSpecialOrderUnit over lineitems as the
        /// table to update. A LineItemID that matches no row updates nothing and raises no error.
        /// </summary>
        public override void UpdateSpecialOrderEmail(System.Guid LineItemID, DateTime timestamp)
        {
            this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                string sql;
                if (base.SwitchToLatestDBSchemaVersion)
                    sql = "update LineItemsSpecialOrderUnit set SpecialOrderEmailSent = @SpecialOrderEmailSent where lineitemid = @LineItemID";
                else
                    sql = "update lineitems set SpecialOrderEmailSent = @SpecialOrderEmailSent where lineitemid = @LineItemID";

                using (SqlCommand sqlCmd = new SqlCommand(sql, conn, trans))
                {
                    sqlCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    // The timestamp is cut to whole seconds by removing the ticks past the last
                    // full second, so 10:15:42.750 is stored as 10:15:42.000.
                    sqlCmd.Parameters.AddWithValue("@SpecialOrderEmailSent", timestamp.AddTicks(-(timestamp.Ticks % TimeSpan.TicksPerSecond)));
                    sqlCmd.Parameters.AddWithValue("@LineItemID", LineItemID);
                    sqlCmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Sets a line item's special-order opened flag in the table chosen by
        /// SwitchToLatestDBSchemaVersion.
        /// </summary>
        public override void UpdateSpecialOrderOpened(System.Guid LineItemID, bool status)
        {
            this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                string sql;
                if (base.SwitchToLatestDBSchemaVersion)
                    sql = "update LineItemsSpecialOrderUnit set SpecialOrderOpened = @SpecialOrderOpened where lineitemid = @LineItemID";
                else
                    sql = "update lineitems set SpecialOrderOpened = @SpecialOrderOpened where lineitemid = @LineItemID";

                using (SqlCommand sqlCmd = new SqlCommand(sql, conn, trans))
                {
                    sqlCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    // The bool is stored as an integer, 1 for true and 0 for false.
                    sqlCmd.Parameters.AddWithValue("@SpecialOrderOpened", Convert.ToInt32(status));
                    sqlCmd.Parameters.AddWithValue("@LineItemID", LineItemID);
                    sqlCmd.ExecuteNonQuery();
                }
            });
        }
        #endregion

        #region QUOTE MAINTENANCE

        #region SETTORS

        /// <summary>
        /// Writes the quote's status as its enum's integer value. Setting the status to None also
        /// clears ContractDate and BookDate. After the delegate returns, the history service
        /// records the change with gUserID and gMachineID, outside that transaction, so a failed
        /// update that throws never reaches the history call.
        /// </summary>
        public override void UpdateQuoteStatus(System.Guid QuoteID, Quotation.QuoteStatus qs)
        {
            this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                string sqlTmp;
                if (qs == Quotation.QuoteStatus.None)
                    sqlTmp = "UPDATE Quotes SET Status = @Status, ContractDate = NULL, BookDate = NULL WHERE QuoteID = @QuoteID";
                else
                    sqlTmp = "UPDATE Quotes SET Status = @Status WHERE QuoteID = @QuoteID";

                using (SqlCommand sqlCmd = new SqlCommand(sqlTmp, conn, trans))
                {
                    sqlCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    sqlCmd.Parameters.AddWithValue("@Status", Convert.ToInt32(qs));
                    sqlCmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                    sqlCmd.ExecuteNonQuery();
                }

            });

            //On status update data, update history if necessary
            _historyService.SaveQuoteHistoryOnStatusUpdate(QuoteID, qs, gUserID, gMachineID, string.Empty);
        }
        #endregion

        #endregion
    }
}
