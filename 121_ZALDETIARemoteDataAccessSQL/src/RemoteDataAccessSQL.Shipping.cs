/*
 * Reads and writes shipping reference data (shipping branches, zones and methods), deletes sales
 * reps and pay terms, and looks up postal codes, all as one part of the RemoteDataAccessSQL class.
 * Public methods run their SQL inside m_oRetry.ExecuteWithRetry, whose lambda receives a
 * connection, plus a transaction for writes. Several public methods hand that connection to a
 * private overload, so the query logic is shared. Each public write calls
 * UpdateUsersLastServerUpdate on the same connection and transaction, which hands off to
 * DiscountCodeDataAccess. After the retry block returns, a Send method pushes the change on when
 * AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP is on.
 */
#region using
using System;
using System.Data;
using System.Collections.Generic;
using System.Text;
using System.Data.Common;
using System.Data.SqlClient;
using System.Threading;
using System.Web;
using System.Linq;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.ApplicationConfiguration;
using Newtonsoft.Json;
using System.Net.Http;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion using

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Summary description for RemoteDataAccessSQL.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Inserts or updates one ShippingBranch row keyed by sb.ShippingBranchID through a
        /// DataAdapter round trip. The row is selected, changed in memory, then written back with
        /// commands that SqlCommandBuilder derives from the select. The ERP call at the end runs
        /// only after the retry block has returned without throwing.
        /// </summary>
        public override void SaveShippingBranch(ShippingBranch sb)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                    // This select is also the schema source for SqlCommandBuilder, so it must stay
                    // a single-table query that returns the key column; otherwise the builder
                    // cannot generate the update commands.
                    using (SqlCommand cmd = new SqlCommand("SELECT ShippingBranch.* FROM ShippingBranch where ShippingBranchID = @ShippingBranchID", conn, trans))
                    {
                        DataSet ds;
                        DataRow row;
                        bool bUpdate = false;
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut;
                        // The same ID is written into the row below, so the lookup key and the
                        // saved key always match.
                        cmd.Parameters.AddWithValue("@ShippingBranchID", sb.ShippingBranchID);
                        //sql insert using a dataadapter
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        // The builder attaches to the adapter so that da.Update can produce INSERT
                        // and UPDATE statements on demand; it is never called directly but must
                        // exist before Update runs.
                        SqlCommandBuilder cmdBld = new SqlCommandBuilder(da);
                        // AddWithKey loads the primary key into the DataTable schema, which the
                        // generated UPDATE needs to find the row it changes.
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        ds = new DataSet();
                        // The table is named ShippingBranch, and since it is the only table
                        // filled, ds.Tables[0] below refers to it.
                        da.Fill(ds, "ShippingBranch");

                        // At most one row is expected for an ID. An existing row is edited in
                        // place, so its RowState becomes Modified; otherwise a detached new row is
                        // filled and added further down, so its RowState becomes Added.
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            row = ds.Tables[0].Rows[0];
                            bUpdate = true;
                        }
                        else
                        {
                            row = ds.Tables[0].NewRow();
                            bUpdate = false;
                        }

                        row["ShippingBranchID"] = sb.ShippingBranchID;
                        row["Name"] = sb.Name;
                        // A ParentBranchID equal to Guid.Empty is written as NULL instead of as a
                        // Guid value.
                        if (sb.ParentBranchID != Guid.Empty)
                            row["ParentBranchID"] = sb.ParentBranchID;
                        else
                            row["ParentBranchID"] = System.DBNull.Value;
                        // Each optional text field is stored as NULL when it is empty or only
                        // whitespace; otherwise the original untrimmed text is kept. For example,
                        // "  " becomes NULL while " Suite 4 " is saved with its spaces. The same
                        // rule repeats for every field down to Email.
                        if (sb.Address1.Trim().Length > 0)
                            row["Address1"] = sb.Address1;
                        else
                            row["Address1"] = System.DBNull.Value;
                        if (sb.Address2.Trim().Length > 0)
                            row["Address2"] = sb.Address2;
                        else
                            row["Address2"] = System.DBNull.Value;
                        if (sb.City.Trim().Length > 0)
                            row["City"] = sb.City;
                        else
                            row["City"] = System.DBNull.Value;
                        if (sb.State.Trim().Length > 0)
                            row["State"] = sb.State;
                        else
                            row["State"] = System.DBNull.Value;
                        if (sb.Zip.Trim().Length > 0)
                            row["Zip"] = sb.Zip;
                        else
                            row["Zip"] = System.DBNull.Value;
                        if (sb.Phone.Trim().Length > 0)
                            row["Phone"] = sb.Phone;
                        else
                            row["Phone"] = System.DBNull.Value;
                        if (sb.Fax.Trim().Length > 0)
                            row["Fax"] = sb.Fax;
                        else
                            row["Fax"] = System.DBNull.Value;
                        if (sb.Email.Trim().Length > 0)
                            row["Email"] = sb.Email;
                        else
                            row["Email"] = System.DBNull.Value;

                        // CountryID and Name are written as given, with no empty check, unlike the
                        // optional fields above.
                        row["CountryID"] = sb.CountryID;
                        // The boolean is stored as an integer: true becomes 1 and false becomes 0.
                        row["IsActive"] = Convert.ToInt32(sb.IsActive);

                        // Only a new row needs adding; an existing row already belongs to the
                        // table, and adding it again would throw.
                        if (!bUpdate)
                            ds.Tables[0].Rows.Add(row);

                        // Update sends an INSERT for an Added row or an UPDATE for a Modified row.
                        // Because the builder derives its commands from cmd, they run on the same
                        // connection and transaction as the select.
                        da.Update(ds, "ShippingBranch");

                        // Runs inside the same transaction, so the marker update and the branch
                        // write belong together.
                        UpdateUsersLastServerUpdate(conn, false, trans);
                    }
            });

            // Send to ERP if mode is enabled.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                // Reached only after the database work above has finished, so a save that throws
                // sends nothing.
                this.SendShippingBranchUpdate(sb);
            }
        }

        /// <summary>
        /// Returns null when no branch matches the ID, rather than an empty object; otherwise it
        /// returns the first row of the filtered query.
        /// </summary>
        public override ShippingBranch GetShippingBranch(System.Guid ID)
        {
            ShippingBranchList list = GetShippingBranches(false, ID);
            ShippingBranch ship = null;
            if (list.Count > 0)
                ship = list[0];

            return ship;
        }

        /// <summary>
        /// With All set to true the Guid argument is ignored; it is passed only to satisfy the
        /// overload.
        /// </summary>
        public override ShippingBranchList GetShippingBranches()
        {
            return GetShippingBranches(true, System.Guid.Empty);
        }

        /// <summary>
        /// Private overload of GetShippingBranches() with 3 parameters
        /// </summary>
        /// <param name="All"></param>
        /// <param name="ShippingBranchID"></param>
        /// <param name="pplusConn"></param>
        /// <returns></returns>
        private ShippingBranchList GetShippingBranches(bool All, System.Guid ShippingBranchID, SqlConnection pplusConn)
        {
            //sql string
            string sSql = "SELECT ShippingBranch.* FROM ShippingBranch";

            // The two flags are exclusive. A single-ID lookup gets a WHERE clause and no ordering,
            // while the full list is sorted by Name. For example, All=false yields "SELECT
            // ShippingBranch.* FROM ShippingBranch WHERE ShippingBranch.ShippingBranchID =
            // @ShippingBranchID".
            if (!All)
                sSql += " WHERE ShippingBranch.ShippingBranchID = @ShippingBranchID";

            if (All)
                sSql += " ORDER BY Name";

            //command
            SqlCommand cmd = new SqlCommand(sSql, pplusConn);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;
            // The parameter is added only when the WHERE clause refers to it, which keeps the
            // parameter list in step with the SQL text.
            if (!All)
                cmd.Parameters.AddWithValue("@ShippingBranchID", ShippingBranchID);

            //fill
            SqlDataAdapter da = new SqlDataAdapter(cmd);
            DataSet ds = new DataSet();
            da.Fill(ds, "ShippingBranch");

            ShippingBranchList List = new ShippingBranchList();

            // Each row becomes a ShippingBranch through its DataRow constructor, so the column
            // mapping lives there; an empty result gives an empty list.
            foreach (DataRow row in ds.Tables[0].Rows)
            {
                List.Add(new ShippingBranch(row));
            }

            return List;
        }

        /// <summary>
        /// Get the list of shipping branches with 2 parameters.
        /// </summary>
        /// <param name="All"></param>
        /// <param name="ShippingBranchID"></param>
        /// <returns> returns shipping branch list</returns>
        private ShippingBranchList GetShippingBranches(bool All, System.Guid ShippingBranchID)
        {
            // Wraps the overload that takes a connection, so callers need not supply one; this
            // path runs without a transaction.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                return GetShippingBranches(All, ShippingBranchID, conn);
            });

        }

        public override List<Guid> GetShippingBranchIdsForProductGroup(string productGroupName)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                //declare list of ids
                var ids = new List<Guid>();

                // A null group name returns an empty list without running the stored procedure.
                if (productGroupName != null)
                {
                    using (var cmd = new SqlCommand("dbo.GetShippingBranchIdsForProductGroup", conn))
                    {
                        // Set our command properties
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.AddWithValue("@ProductGroupName", productGroupName);

                        //execute reader
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                // The id column is read by name and parsed from its text form into
                                // a Guid.
                                ids.Add(new Guid(dr["ShippingBranchId"].ToString()));
                            }
                        }
                    }
                }
                return ids;
            });

        }

        /// <summary>
        /// Returns the names of the product groups linked to one branch, in the order the stored
        /// procedure yields them.
        /// </summary>
        public List<string> GetProductGroupsForShippingBranchId(Guid shippingBranchId)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                //declare list of productGroupNames
                var productGroupNames = new List<string>();

                using (var cmd = new SqlCommand("dbo.GetProductGroupsForShippingBranchId", conn))
                {
                    // Set our command properties
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.StoredProcedure;

                    cmd.Parameters.AddWithValue("@ShippingBranchId", shippingBranchId);

                    //execute reader
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // A NULL name would be added as an empty string, because
                            // DBNull.ToString returns "".
                            productGroupNames.Add(dr["ProductGroupName"].ToString());
                        }
                    }
                }
                return productGroupNames;
            });
        }

        /// <summary>
        /// Takes an existing connection and transaction so it can run inside a caller's unit of
        /// work. It returns String.Empty when the procedure yields no row, and reads only the first
        /// column of the first row.
        /// </summary>
        public override string GetShippingZoneName(Guid shippingZoneID, SqlConnection conn, SqlTransaction trans)
        {
            System.String sName = String.Empty;

            //command string
            using (SqlCommand cmd = new SqlCommand("GetShippingZoneName", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;

                //call to stored procedure
                cmd.Parameters.AddWithValue("@ID", shippingZoneID);
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        sName = (string)dr.GetString(0);
                    }
                }
            }
            return sName;
        }

        /// <summary>
        /// Convenience overload that gets its own connection and transaction from the retry helper.
        /// </summary>
        public override string GetShippingZoneName(Guid shippingZoneID)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return GetShippingZoneName(shippingZoneID, conn, trans);
            });
        }

        /// <summary>
        /// Returns a default ShippingZone rather than null when the row count is not exactly one.
        /// Callers detect a miss from its unset fields.
        /// </summary>
        public override ShippingZone GetShippingZone(Guid ID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                ShippingZone zone = new ShippingZone();
                using (SqlCommand cmd = new SqlCommand("SELECT ShippingZone.* FROM ShippingZone Where ShippingZoneID = @ShippingZoneID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@ShippingZoneID", ID);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();
                    da.Fill(ds, "ShippingZone");

                    if (ds.Tables[0].Rows.Count == 1)
                    {
                        DataRow row;
                        row = ds.Tables[0].Rows[0];

                        zone.ShippingZoneID = (Guid)row["ShippingZoneID"];

                        zone.Name = (string)row["Name"];
                        // Notes is optional, so a NULL leaves the property at its default; Name
                        // and ShippingZoneID are cast directly and must be non-null.
                        if (row["Notes"] != System.DBNull.Value)
                            zone.Notes = (string)row["Notes"];
                    }
                }
                return zone;
            });
        }

        /// <summary>
        /// Private overload function with one parameter.
        /// </summary>
        /// <returns>ShippingZoneList</returns>
        private ShippingZoneList GetShippingZoneList(SqlConnection pplusConn)
        {
            // The ordinals 0, 1 and 2 below follow this SELECT's column order, so changing the
            // select list means changing the reads.
            ShippingZoneList List = new ShippingZoneList();

            SqlCommand cmd = new SqlCommand("SELECT ShippingZoneID, Name, Notes FROM ShippingZone ORDER BY Name", pplusConn);

            using (SqlDataReader dr = cmd.ExecuteReader())
            {
                while (dr.Read())
                {
                    ShippingZone zone = new ShippingZone();

                    // Every column is null-checked, so a NULL leaves that property at the
                    // ShippingZone default instead of making GetGuid or GetString throw.
                    if (!dr.IsDBNull(0))
                        zone.ShippingZoneID = dr.GetGuid(0);

                    if (!dr.IsDBNull(1))
                        zone.Name = dr.GetString(1);

                    if (!dr.IsDBNull(2))
                        zone.Notes = dr.GetString(2);

                    List.Add(zone);
                }
            }
            return List;
        }

        /// <summary>
        /// Non private function. Lock and Retry overloaded functions.
        /// </summary>
        /// <returns>ShippingZoneList</returns>
        public override ShippingZoneList GetShippingZoneList()
        {
            // The lock serialises calls to this method across threads that share this instance,
            // and also against any other code that locks m_oLockObject; the whole retry call runs
            // while the lock is held.
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    return GetShippingZoneList(conn);
                });
            }
        }

        /// <summary>
        /// Returns the raw table with every column, ordered by Name, for callers that use a DataSet
        /// instead of a ShippingZoneList.
        /// </summary>
        public override DataSet GetShippingZones()
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                DataSet ds;
                using (SqlCommand cmd = new SqlCommand("SELECT ShippingZone.* FROM ShippingZone ORDER BY Name", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    ds = new DataSet();
                    da.Fill(ds, "ShippingZone");
                }
                return ds;
            });
        }

        /// <summary>
        /// Like GetShippingZone, an ID that matches no row, or more than one, yields a default
        /// ShippingMethod rather than null.
        /// </summary>
        public override ShippingMethod GetShippingMethod(Guid ID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                ShippingMethod method = new ShippingMethod();
                using (SqlCommand cmd = new SqlCommand("SELECT ShippingMethods.* FROM ShippingMethods where ShippingMethodID = @ShippingMethodID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@ShippingMethodID", ID);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();
                    da.Fill(ds, "ShippingMethods");

                    if (ds.Tables[0].Rows.Count == 1)
                    {
                        DataRow row;
                        row = ds.Tables[0].Rows[0];

                        // The flags and the two type columns are read without DBNull checks; only
                        // Notes, ExtraData1, ExtraData2, NeedTrailer and DefaultFOB are treated as
                        // optional.
                        method.AlwaysVisible = Convert.ToBoolean(row["AlwaysVisible"]);
                        method.Name = (string)row["Name"];
                        if (row["Notes"] != System.DBNull.Value)
                            method.Notes = (string)row["Notes"];
                        if (row["ExtraData1"] != System.DBNull.Value)
                        {
                            // ExtraData1 backs AccountingNote, and ExtraData2 backs FreightCode,
                            // both here and in the list reader below.
                            method.AccountingNote = (string)row["ExtraData1"];
                        }
                        if (row["ExtraData2"] != System.DBNull.Value)
                        {
                            method.FreightCode = (string)row["ExtraData2"];
                        }
                        method.ShippingMethodID = (Guid)row["ShippingMethodID"];
                        // The (int) unboxing casts require these columns to come back as int; the
                        // integers are then cast to ShippingInfoTypes.
                        method.TrackingNumberType = (ShippingInfoTypes)(int)row["TrackingNumberType"];
                        method.TruckingMethodType = (ShippingInfoTypes)(int)row["TruckingMethodType"];
                        method.UseCalender = Convert.ToBoolean(row["UseCalender"]);
                        method.VisibleToConsumer = Convert.ToBoolean(row["VisibleToConsumer"]);
                        if (row["NeedTrailer"] != System.DBNull.Value)
                        {
                            method.NeedTrailer = Convert.ToBoolean(row["NeedTrailer"]);
                        }
                        if (row["DefaultFOB"] != System.DBNull.Value)
                        {
                            // Convert.ToInt32 accepts any numeric column type before the value is
                            // cast to FOB.
                            method.DefaultFOB = (FOB)Convert.ToInt32(row["DefaultFOB"]);
                        }
                    }
                }
                return method;
            });
        }

        /// <summary>
        /// ClientShippingID has three modes. Null means no client filter. Guid.Empty keeps only
        /// methods with AlwaysVisible = 1. Any other value joins ClientShippingAddrToShipMethod for
        /// that address, keeps methods that are AlwaysVisible or linked to it, and returns the
        /// link's DefaultFOB as RelateFOB.
        /// </summary>
        private ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer, SqlConnection pplusConn)
        {
            ShippingMethodList List = new ShippingMethodList();

            string sSql = "SELECT SM.ShippingMethodID,SM.Name,SM.Notes,SM.TrackingNumberType,SM.TruckingMethodType,SM.AlwaysVisible,SM.UseCalender,SM.DefaultFOB,SM.ExtraData1,SM.ExtraData2,SM.NeedTrailer";
            // VisibleToConsumer is selected only when the results are not already filtered on it;
            // the read loop follows the same rule.
            if (!OnlyVisibleToConsumer)
                sSql += ",SM.VisibleToConsumer";

            if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
                sSql += ",CSASM.DefaultFOB AS RelateFOB";

            sSql += " FROM ShippingMethods SM";

            // Putting the address test in the ON clause keeps every method row, with NULL link
            // columns where no link exists; the WHERE clause below then decides which rows stay.
            if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
                sSql += " LEFT OUTER JOIN ClientShippingAddrToShipMethod CSASM ON (CSASM.ShippingMethodID = SM.ShippingMethodID AND CSASM.ClientShipAddrID = @ClientShipAddrID)";

            // bFirstWhere makes the first filter start with WHERE and any later one with AND. For
            // example, a non-empty address with OnlyVisibleToConsumer=true produces "WHERE
            // (SM.VisibleToConsumer = 1) AND (SM.AlwaysVisible = 1 OR CSASM.ShippingMethodID IS
            // NOT NULL)".
            bool bFirstWhere = false;
            if (OnlyVisibleToConsumer)
            {
                if (bFirstWhere)
                    sSql += " AND ";
                else
                {
                    sSql += " WHERE ";
                    bFirstWhere = true;
                }
                sSql += "(SM.VisibleToConsumer = 1)";
            }
            if (ClientShippingID.HasValue)
            {
                if (bFirstWhere)
                    sSql += " AND ";
                else
                {
                    sSql += " WHERE ";
                    bFirstWhere = true;
                }
                sSql += "(SM.AlwaysVisible = 1";
                // The OR branch is added only when the join exists, since the CSASM alias is
                // undefined otherwise; for Guid.Empty the filter reduces to "(SM.AlwaysVisible =
                // 1)".
                if (ClientShippingID.Value != Guid.Empty)
                    sSql += " OR CSASM.ShippingMethodID IS NOT NULL";
                sSql += ")";
            }

            sSql += " ORDER BY SM.Name";

            SqlCommand cmd = new SqlCommand(sSql, pplusConn);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;
            // This is the same condition that adds the join, so the parameter is bound exactly
            // when the SQL mentions @ClientShipAddrID; the select, join and parameter checks must
            // change together.
            if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
            {
                SqlParameter sqlCSAParam = new SqlParameter("@ClientShipAddrID", SqlDbType.UniqueIdentifier);
                sqlCSAParam.Value = ClientShippingID.Value;
                cmd.Parameters.Add(sqlCSAParam);
            }

            using (SqlDataReader dr = cmd.ExecuteReader())
            {
                while (dr.Read())
                {
                    ShippingMethod ShippingMethod = new ShippingMethod();
                    ShippingMethod.ShippingMethodID = (Guid)dr["ShippingMethodID"];
                    object o = dr["Name"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.Name = o.ToString();
                    }
                    o = dr["Notes"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.Notes = o.ToString();
                    }
                    // When the results are filtered on consumer visibility, the column is absent
                    // from the reader, so the value is set from the filter instead of read.
                    if (OnlyVisibleToConsumer)
                        ShippingMethod.VisibleToConsumer = true;
                    else
                    {
                        o = dr["VisibleToConsumer"];
                        if (o != System.DBNull.Value)
                        {
                            // An integer 1 maps to true and any other non-null value to false;
                            // AlwaysVisible and UseCalender below follow the same rule.
                            ShippingMethod.VisibleToConsumer = Convert.ToInt32(o) == 1 ? true : false;
                        }
                    }
                    o = dr["TrackingNumberType"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.TrackingNumberType = (ShippingInfoTypes)Convert.ToInt32(o);
                    }
                    o = dr["TruckingMethodType"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.TruckingMethodType = (ShippingInfoTypes)Convert.ToInt32(o);
                    }
                    o = dr["AlwaysVisible"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.AlwaysVisible = Convert.ToInt32(o) == 1 ? true : false;
                    }
                    o = dr["UseCalender"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.UseCalender = Convert.ToInt32(o) == 1 ? true : false;
                    }
                    o = dr["DefaultFOB"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.DefaultFOB = (FOB)Convert.ToInt32(o);
                    }
                    o = dr["ExtraData1"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.AccountingNote = (string)o;
                    }
                    o = dr["ExtraData2"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.FreightCode = (string)o;
                    }
                    o = dr["NeedTrailer"];
                    if (o != System.DBNull.Value)
                    {
                        ShippingMethod.NeedTrailer = Convert.ToBoolean(o);
                    }
                    // RelateFOB exists in the reader only when the join was added; reading it
                    // otherwise would throw because the column is absent.
                    if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
                    {
                        o = dr["RelateFOB"];
                        if (o != System.DBNull.Value)
                        {
                            // The per-address FOB goes to ShippingAddressDefaultFOB and leaves the
                            // method's own DefaultFOB as read from SM.
                            ShippingMethod.ShippingAddressDefaultFOB = (FOB)Convert.ToInt32(o);
                        }
                    }

                    List.Add(ShippingMethod);
                }
            }

            return List;
        }

        /// <summary>
        /// Public entry point, which supplies a connection without a transaction.
        /// </summary>
        public override ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                return GetShippingMethods(ClientShippingID, OnlyVisibleToConsumer, conn);
            });
        }

        /// <summary>
        /// Deletes only the ShippingBranch row; no related tables are touched here.
        /// </summary>
        public override void DeleteShippingBranch(System.Guid ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("delete FROM ShippingBranch where ShippingBranchID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    // Zero affected rows is not treated as an error, so deleting an unknown ID
                    // still updates the marker and, when enabled, notifies the ERP.
                    cmd.ExecuteNonQuery();
                    UpdateUsersLastServerUpdate(conn, false, trans);
                }
            });

            // Send to ERP if mode is enabled.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                this.SendShippingBranchDelete(ID);
            }
        }

        /// <summary>
        /// Link rows in ClientShippingAddrToShipMethod are deleted before the method row, both in
        /// one transaction, so no link is left referring to the removed method.
        /// </summary>
        public override void DeleteShippingMethod(System.Guid ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("delete FROM ClientShippingAddrToShipMethod where ShippingMethodID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }

                using (SqlCommand cmd = new SqlCommand("delete FROM ShippingMethods where ShippingMethodID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }
                UpdateUsersLastServerUpdate(conn, false, trans);
            });

            // Send to ERP if mode is enabled.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                this.SendShippingMethodDelete(ID);
            }
        }

        /// <summary>
        /// As with branches, only the ShippingZone row is removed.
        /// </summary>
        public override void DeleteShippingZone(System.Guid ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("delete FROM ShippingZone where ShippingZoneID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }

                UpdateUsersLastServerUpdate(conn, false, trans);
            });

            // Send to ERP if mode is enabled.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                this.SendShippingZoneDelete(ID);
            }
        }

        /// <summary>
        /// Client assignments in ClientsToSalesRep are removed first, then the SalesRep row, all in
        /// one transaction; the ERP gets a sales rep delete afterwards.
        /// </summary>
        public override void DeleteSalesPerson(System.Guid ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("delete FROM ClientsToSalesRep where SalesRepID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }

                using (SqlCommand cmd = new SqlCommand("delete FROM SalesRep where SalesRepID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }
                UpdateUsersLastServerUpdate(conn, false, trans);
            });

            // Send to ERP if mode is enabled.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                this.SendSalesRepDelete(ID);
            }
        }

        /// <summary>
        /// Pay terms follow the same two-step order: ClientsToPayTerms links first, then the
        /// PayTerms row.
        /// </summary>
        public override void DeletePayTerm(System.Guid ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("delete FROM ClientsToPayTerms where PayTermsID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }

                using (SqlCommand cmd = new SqlCommand("delete FROM PayTerms where PayTermsID = @ID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }
                UpdateUsersLastServerUpdate(conn, false, trans);
            });

            // Send to ERP if mode is enabled.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                this.SendPayTermsDelete(ID);
            }
        }

        /// <summary>
        /// These private helpers run on the caller's connection and transaction and do not call
        /// UpdateUsersLastServerUpdate, so the caller must do that itself.
        /// </summary>
        private void DeleteClientShipToShipMethods(SqlConnection pplusConn, Guid clientShipID, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DELETE FROM ClientShippingAddrToShipMethod WHERE ClientShipAddrID = @ClientShipID", pplusConn, trans))
            {
                cmd.Parameters.AddWithValue("@ClientShipID", clientShipID);
                cmd.ExecuteNonQuery();
            }
        }

        private void DeleteClientToSalesRep(SqlConnection pplusConn, Guid clientID, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DELETE FROM ClientsToSalesRep WHERE ClientID = @ClientID", pplusConn, trans))
            {
                cmd.Parameters.AddWithValue("@ClientID", clientID);
                cmd.ExecuteNonQuery();
            }
        }

        private void DeleteClientToPayTerms(SqlConnection pplusConn, Guid clientID, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DELETE FROM ClientsToPayTerms WHERE ClientID = @ClientID", pplusConn, trans))
            {
                cmd.Parameters.AddWithValue("@ClientID", clientID);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Passes externalOnly as false and a null transaction, so the update runs on the given
        /// connection with no transaction.
        /// </summary>
        private void UpdateUsersLastServerUpdate(SqlConnection pplusConn)
        {
            UpdateUsersLastServerUpdate(pplusConn, false, null);
        }
        /// <summary>
        /// Hands the whole update to DiscountCodeDataAccess; every call in this file passes
        /// externalOnly = false.
        /// </summary>
        private void UpdateUsersLastServerUpdate(SqlConnection conn, bool externalOnly, SqlTransaction trans)
        {
            DiscountCodeDataAccess.UpdateUsersLastServerUpdate(conn, externalOnly, trans);
        }
        /// <summary>
        /// Returns the PostalCodeMaster rows for one postal code. The parameter is typed char(10),
        /// and a null code is sent as an empty string. No CommandTimeout is set here, so the
        /// SqlCommand default applies rather than CommandTimeOut.
        /// </summary>
        public override DataSet GetPostalCodes(string PostalCode)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                DataSet ds;
                using (var command = new SqlCommand("select * from PostalCodeMaster where PostalCode = @PostalCode", conn))
                {
                    command.CommandType = CommandType.Text;

                    command.Parameters.Add(new SqlParameter("@PostalCode", SqlDbType.Char, 10)).Value = PostalCode ?? string.Empty; ;

                    ds = new DataSet();
                    // Any exception from Fill is caught and replaced by an empty PostalCodeMaster
                    // table, so the caller receives a DataSet with that table even when the query
                    // fails.
                    try
                    {
                        var da = new SqlDataAdapter(command);
                        da.Fill(ds, "PostalCodeMaster");
                    }
                    catch
                    {
                        //In case there is no ID column or 0 row is return 
                        ds.Tables.Add("PostalCodeMaster");
                    }
                }
                return ds;
            });
        }

    }
}
