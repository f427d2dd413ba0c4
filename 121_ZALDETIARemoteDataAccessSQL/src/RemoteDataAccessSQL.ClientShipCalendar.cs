/*
 * Reads and writes quote assignment and client shipping-address data in SQL Server for the partial
 * RemoteDataAccessSQL class. Every method hands its work to m_oRetry.ExecuteWithRetry as a lambda,
 * which receives a connection and, in the two-argument form, a transaction that each command here
 * enlists in. Reads use SqlDataReader and map non-null columns onto result objects, leaving
 * defaults where a column is DBNull. Writes either build an UPDATE text with parameters or load a
 * row into a DataSet and let SqlCommandBuilder produce the INSERT or UPDATE when da.Update runs.
 * The ClientsShipAddresses row keyed by ID is shared by the calendar save, the calendar read and
 * the ship-data read, so a row saved by one method is what the others read back.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using WeltaRia.WebCommon;


using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Reads one column of a single Quotes row and hands it back through data as a string or
        /// Int32, chosen by the name of type; only those two type names are mapped, so any other
        /// type leaves data null. A DBNull column becomes "" or 0 instead of null. data is assigned
        /// only after the retry call finishes, from the local datatemp.
        /// </summary>
        public override bool ViewFieldForQuote(Guid QuoteID, string columnName, ref Object data, Type type)
        {
            Object datatemp = null;

            bool returnval = m_oRetry.ExecuteWithRetry(conn =>
                {
                    // The column name is passed through QuoteIdentifier, so it is bracketed as an
                    // identifier rather than pasted in as SQL text; the QuoteID value goes in as a
                    // parameter.
                    using (SqlCommand cmd = new SqlCommand("SELECT " + new SqlCommandBuilder().QuoteIdentifier(columnName) + " FROM Quotes WHERE Quoteid = @QuoteID", conn))
                    {
                        cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            // Only the first matching row is read; if no row matches, datatemp
                            // stays null and the method still returns true.
                            if (reader.Read())
                            {
                                if (reader[columnName] != System.DBNull.Value)
                                {
                                    // type.Name is compared in lower case, so System.String gives
                                    // "string" and System.Int32 gives "int32". The Int32 case
                                    // converts through ToString, so a column holding 42 becomes
                                    // the string "42" and then 42.
                                    switch (type.Name.ToLower())
                                    {
                                        case "string":
                                            datatemp = reader[columnName].ToString();
                                            break;
                                        case "int32":
                                            datatemp = Convert.ToInt32(reader[columnName].ToString());
                                            break;
                                    }
                                }
                                else
                                {
                                    // NULL column values map to defaults rather than null: "" for
                                    // string and 0 for Int32.
                                    switch (type.Name.ToLower())
                                    {
                                        case "string":
                                            datatemp = "";
                                            break;
                                        case "int32":
                                            datatemp = Convert.ToInt32("0");
                                            break;

                                    }
                                }

                            }
                        }
                    }


                    // The lambda always returns true once the reader step completes, so returnval
                    // reports only what ExecuteWithRetry itself returns.
                    return true;

                });

            data = datatemp;

            return returnval;
        }

        /// <summary>
        /// Same as the three-argument overload with Guid.Empty as the owner, which leaves
        /// SpecialOrderOwnerUserID unchanged.
        /// </summary>
        public override bool SetSpecialOrderAssignment(Guid QuoteID, Guid AssignedToUserID)
        {
            return SetSpecialOrderAssignment(QuoteID, AssignedToUserID, System.Guid.Empty);
        }

        /// <summary>
        /// Sets the special-order assignee on one quote, and the owner too when one is given.
        /// Returns true only when exactly one Quotes row was updated, so an unknown QuoteID gives
        /// false.
        /// </summary>
        public override bool SetSpecialOrderAssignment(Guid QuoteID, Guid AssignedToUserID, System.Guid OwnerUserID)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    // A Guid.Empty assignee is written as a literal SQL null, which clears the
                    // assignment instead of storing an all-zero Guid.
                    String Sql = "UPDATE Quotes SET SpecialOrderAssignedToUserID=" + (((AssignedToUserID == System.Guid.Empty) ? "null" : "@AssignedToUserID"));
                    int iRowsAffected = 0;

                    // The owner column is added to the SET list only for a non-empty OwnerUserID;
                    // with Guid.Empty the existing owner is kept.
                    if (OwnerUserID != System.Guid.Empty)
                        Sql = Sql + ", SpecialOrderOwnerUserID=@OwnerUserID";

                    Sql = Sql + " WHERE QuoteID=@QuoteID";

                    using (SqlCommand cmd = new SqlCommand(Sql, conn, trans))
                    {
                        // All three parameters are added every time, even when the SQL text built
                        // above does not refer to @AssignedToUserID or @OwnerUserID.
                        cmd.Parameters.AddWithValue("@AssignedToUserID", AssignedToUserID);
                        cmd.Parameters.AddWithValue("@OwnerUserID", OwnerUserID);
                        cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                        cmd.CommandTimeout = CommandTimeOut;
                        iRowsAffected = cmd.ExecuteNonQuery();
                    }

                    return (iRowsAffected == 1);
                 
                });
        }

        /// <summary>
        /// Returns the user assigned to one special-order status of a quote, or Guid.Empty when
        /// there is no row for that QuoteID and status or its user column is NULL. Only the first
        /// row read is used.
        /// </summary>
        public override Guid GetSpecialOrderStatusAssignment(Guid QuoteID, int Status)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    Guid AssignedTo = System.Guid.Empty;

                    using (SqlCommand cmd = new SqlCommand("SELECT SpecialOrderAssignedToUserID FROM QuoteSpecialOrderStatusAssignment WHERE QuoteID = @QuoteID AND SpecialOrderStatusID=@StatusID", conn))
                    {
                        cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                        cmd.Parameters.AddWithValue("@StatusID", Status);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                if (reader["SpecialOrderAssignedToUserID"] != System.DBNull.Value)
                                    AssignedTo = (Guid)reader["SpecialOrderAssignedToUserID"];
                            }
                        }
                    }

                    return AssignedTo;
                });

        }

        /// <summary>
        /// Upserts the assignee for one quote and special-order status: if no row exists for the
        /// pair it inserts one, otherwise it overwrites SpecialOrderAssignedToUserID on the first
        /// row found. The lock on m_oLockObject makes calls through this object run one at a time,
        /// so two calls in this process cannot both see "no row" and both insert.
        /// </summary>
        public override void SetSpecialOrderStatusAssignment(Guid QuoteID, int Status, Guid UserID)
        {
             lock(m_oLockObject)
             {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    DataSet ds;
                    DataRow dr;
                    using (SqlCommand cmd = new SqlCommand("SELECT * FROM QuoteSpecialOrderStatusAssignment WHERE QuoteID = @QuoteID AND SpecialOrderStatusID=@StatusID", conn, trans))
                    {
                        cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                        cmd.Parameters.AddWithValue("@StatusID", Status);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        // SqlCommandBuilder attaches to the adapter and derives INSERT and UPDATE
                        // commands from this SELECT when da.Update runs. It is created only for
                        // that side effect, so its instance is not kept.
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        ds = new DataSet();
                        new SqlCommandBuilder(da);
                        // AddWithKey loads the table's primary-key schema into the DataTable
                        // during Fill, along with the columns that NewRow needs.
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        da.Fill(ds, "QuoteSpecialOrderStatusAssignment");

                        // A new row sets the QuoteID, status and user columns; any other column is
                        // left for the database to fill.
                        if (ds.Tables[0].Rows.Count == 0)
                        {
                            dr = ds.Tables[0].NewRow();
                            dr["QuoteID"] = QuoteID;
                            dr["SpecialOrderStatusID"] = Status;
                            dr["SpecialOrderAssignedToUserID"] = UserID;
                            ds.Tables[0].Rows.Add(dr);
                        }
                        else
                        {
                            dr = ds.Tables[0].Rows[0];
                            dr["SpecialOrderAssignedToUserID"] = UserID;
                        }

                        // Update sends an INSERT for an added row or an UPDATE for a changed one,
                        // inside the transaction passed to the command.
                        da.Update(ds, "QuoteSpecialOrderStatusAssignment");

                    }
                    // This lambda returns nothing, so this call uses the ExecuteWithRetry form
                    // that takes a lambda with no result.
                    return;
                });
            }
        }


        /// <summary>
        /// Saves the seven ship-day flags and seven load days onto the ClientsShipAddresses row
        /// with this ID, creating the row if it is missing. ClientID is written only on a new row;
        /// an existing row keeps its stored ClientID. Unlike SetSpecialOrderStatusAssignment, this
        /// takes no lock.
        /// </summary>
        public override void SaveClientShipCalenderData(Guid ID, Guid ClientID, ClientShipCalenderData data)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    DataSet ds;
                    DataRow dr;
                    bool bExist = false;

                    using (SqlCommand cmd = new SqlCommand("Select * from ClientsShipAddresses where ID = @ShipID", conn, trans))
                    {
                        cmd.Parameters.AddWithValue("ShipID", ID);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        ds = new DataSet();
                        new SqlCommandBuilder(da);
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        da.Fill(ds, "ClientsShipAddresses");

                        // An existing row is edited in place. A missing row is built with NewRow
                        // and gets only ID and ClientID besides the calendar columns below.
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            bExist = true;
                            dr = ds.Tables[0].Rows[0];
                        }
                        else
                        {
                            dr = ds.Tables[0].NewRow();
                            dr["ID"] = ID;
                            dr["ClientID"] = ClientID;
                            bExist = false;
                        }


                        dr["ShipMonday"] = data.ShipMonday;
                        dr["ShipTuesday"] = data.ShipTuesday;
                        dr["ShipWenesday"] = data.ShipWenesday;
                        dr["ShipThursday"] = data.ShipThursday;
                        dr["ShipFriday"] = data.ShipFriday;
                        dr["ShipSaturday"] = data.ShipSaturday;
                        dr["ShipSunday"] = data.ShipSunday;
                        // A load day of -1 or less is stored as NULL; 0 or more is stored as
                        // given. For example, ShipMondayLoadDay = 2 stores 2 and ShipMondayLoadDay
                        // = -1 stores NULL. The same rule repeats for each day below.
                        if (data.ShipMondayLoadDay > -1)
                            dr["ShipMondayLoadDay"] = data.ShipMondayLoadDay;
                        else
                            dr["ShipMondayLoadDay"] = System.DBNull.Value;
                        if (data.ShipTuesdayLoadDay > -1)
                            dr["ShipTuesdayLoadDay"] = data.ShipTuesdayLoadDay;
                        else
                            dr["ShipTuesdayLoadDay"] = System.DBNull.Value; 
                        if (data.ShipWenesdayLoadDay > -1)
                            dr["ShipWenesdayLoadDay"] = data.ShipWenesdayLoadDay;
                        else
                            dr["ShipWenesdayLoadDay"] = System.DBNull.Value;
                        if (data.ShipThursdayLoadDay > -1)
                            dr["ShipThursdayLoadDay"] = data.ShipThursdayLoadDay;
                        else
                            dr["ShipThursdayLoadDay"] = System.DBNull.Value;
                        if (data.ShipFridayLoadDay > -1)
                            dr["ShipFridayLoadDay"] = data.ShipFridayLoadDay;
                        else
                            dr["ShipFridayLoadDay"] = System.DBNull.Value;
                        if (data.ShipSaturdayLoadDay > -1)
                            dr["ShipSaturdayLoadDay"] = data.ShipSaturdayLoadDay;
                        else
                            dr["ShipSaturdayLoadDay"] = System.DBNull.Value;
                        if (data.ShipSundayLoadDay > -1)
                            dr["ShipSundayLoadDay"] = data.ShipSundayLoadDay;
                        else
                            dr["ShipSundayLoadDay"] = System.DBNull.Value;

                        // Only a new row has to be added to the table; a row returned by Fill
                        // already belongs to it and is tracked as modified.
                        if (!bExist)
                        {
                            ds.Tables[0].Rows.Add(dr);
                        }


                        // Update turns the added or modified row into an INSERT or UPDATE built by
                        // the SqlCommandBuilder, run in the caller's transaction.
                        da.Update(ds, "ClientsShipAddresses");
                    }
                });
        }

        /// <summary>
        /// Reads the calendar columns of the ClientsShipAddresses row with this ID. If no row
        /// matches, a fresh ClientShipCalenderData with its default values is returned. Columns
        /// that are NULL keep the object's defaults.
        /// </summary>
        public override ClientShipCalenderData GetClientShipCalendarData(Guid ID)
        {
            return m_oRetry.ExecuteWithRetry<ClientShipCalenderData>(conn =>
                {
                    ClientShipCalenderData data = new ClientShipCalenderData();
                    using (SqlCommand cmd = new SqlCommand("Select * from ClientsShipAddresses where ID = @ShipID", conn))
                    {
                        cmd.Parameters.AddWithValue("@ShipID", ID);
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut;
                       
                        using (SqlDataReader rd = cmd.ExecuteReader())
                        {
                            // ID selects the row, so normally one row is read; if several came
                            // back, each would overwrite the fields and the last one would win.
                            while (rd.Read())
                            {
                                // Each ship-day column is cast to int and then turned into a bool,
                                // so 0 reads as false and any other value as true; a column of
                                // another type would make the cast throw.
                                if (rd["ShipMonday"] != System.DBNull.Value)
                                    data.ShipMonday = Convert.ToBoolean((int)rd["ShipMonday"]);
                                if (rd["ShipTuesday"] != System.DBNull.Value)
                                    data.ShipTuesday = Convert.ToBoolean((int)rd["ShipTuesday"]);
                                if (rd["ShipWenesday"] != System.DBNull.Value)
                                    data.ShipWenesday = Convert.ToBoolean((int)rd["ShipWenesday"]);
                                if (rd["ShipThursday"] != System.DBNull.Value)
                                    data.ShipThursday = Convert.ToBoolean((int)rd["ShipThursday"]);
                                if (rd["ShipFriday"] != System.DBNull.Value)
                                    data.ShipFriday = Convert.ToBoolean((int)rd["ShipFriday"]);
                                if (rd["ShipSaturday"] != System.DBNull.Value)
                                    data.ShipSaturday = Convert.ToBoolean((int)rd["ShipSaturday"]);
                                if (rd["ShipSunday"] != System.DBNull.Value)
                                    data.ShipSunday = Convert.ToBoolean((int)rd["ShipSunday"]);
                                // Load days are copied as stored, so a NULL written by
                                // SaveClientShipCalenderData for a value of -1 or less leaves the
                                // object's default here.
                                if (rd["ShipMondayLoadDay"] != System.DBNull.Value)
                                    data.ShipMondayLoadDay = (int)rd["ShipMondayLoadDay"];
                                if (rd["ShipTuesdayLoadDay"] != System.DBNull.Value)
                                    data.ShipTuesdayLoadDay = (int)rd["ShipTuesdayLoadDay"];
                                if (rd["ShipWenesdayLoadDay"] != System.DBNull.Value)
                                    data.ShipWenesdayLoadDay = (int)rd["ShipWenesdayLoadDay"];
                                if (rd["ShipThursdayLoadDay"] != System.DBNull.Value)
                                    data.ShipThursdayLoadDay = (int)rd["ShipThursdayLoadDay"];
                                if (rd["ShipFridayLoadDay"] != System.DBNull.Value)
                                    data.ShipFridayLoadDay = (int)rd["ShipFridayLoadDay"];
                                if (rd["ShipSaturdayLoadDay"] != System.DBNull.Value)
                                    data.ShipSaturdayLoadDay = (int)rd["ShipSaturdayLoadDay"];
                                if (rd["ShipSundayLoadDay"] != System.DBNull.Value)
                                    data.ShipSundayLoadDay = (int)rd["ShipSundayLoadDay"];

                            }

                        }
                    }

                    return data;
                });
        }

        /// <summary>
        /// Reads a client's default ship-day flags from the GetClientDefaultShippingCalendarData
        /// stored procedure; load days are not read, so they keep the defaults of a new
        /// ClientShipCalenderData. The command keeps SqlCommand's default timeout because
        /// CommandTimeOut is not assigned.
        /// </summary>
        public override ClientShipCalenderData GetClientDefaultShipCalendarData(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry<ClientShipCalenderData>(conn =>
                {
                    ClientShipCalenderData data = new ClientShipCalenderData();
                    using (SqlCommand cmd = new SqlCommand("GetClientDefaultShippingCalendarData", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@ClientID", ClientID);

                        using (SqlDataReader rd = cmd.ExecuteReader())
                        {
                            while (rd.Read())
                            {
                                if (rd["ShipMonday"] != System.DBNull.Value)
                                    data.ShipMonday = Convert.ToBoolean((int)rd["ShipMonday"]);
                                if (rd["ShipTuesday"] != System.DBNull.Value)
                                    data.ShipTuesday = Convert.ToBoolean((int)rd["ShipTuesday"]);
                                // The procedure's result column is ShipWednesday, while the table
                                // column read by GetClientShipCalendarData is ShipWenesday; both
                                // go into the ShipWenesday property.
                                if (rd["ShipWednesday"] != System.DBNull.Value)
                                    data.ShipWenesday = Convert.ToBoolean((int)rd["ShipWednesday"]);
                                if (rd["ShipThursday"] != System.DBNull.Value)
                                    data.ShipThursday = Convert.ToBoolean((int)rd["ShipThursday"]);
                                if (rd["ShipFriday"] != System.DBNull.Value)
                                    data.ShipFriday = Convert.ToBoolean((int)rd["ShipFriday"]);
                                if (rd["ShipSaturday"] != System.DBNull.Value)
                                    data.ShipSaturday = Convert.ToBoolean((int)rd["ShipSaturday"]);
                                if (rd["ShipSunday"] != System.DBNull.Value)
                                    data.ShipSunday = Convert.ToBoolean((int)rd["ShipSunday"]);
                            }
                        }
                    }

                    return data;
                });
        }

        /// <summary>
        /// Loads the full ClientsShipAddresses row with this ID into a ClientShipData, then
        /// attaches its client contacts. If no row matches, the fields keep the defaults of a new
        /// ClientShipData but ClientContacts is still loaded for the ID.
        /// </summary>
        public override ClientShipData GetClientShipData(Guid ID)
        {
            return m_oRetry.ExecuteWithRetry<ClientShipData>(conn =>
                {
                    ClientShipData shipData = new ClientShipData();

                    using (SqlCommand cmd = new SqlCommand("Select * from ClientsShipAddresses where ID = @ShipID", conn))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut;

                        cmd.Parameters.AddWithValue("@ShipID", ID);

                        using (SqlDataReader rd = cmd.ExecuteReader())
                        {
                            if (rd.Read())
                            {
                                shipData = new ClientShipData();

                                // ID is cast without a DBNull check because it is the key the row
                                // was just selected by.
                                shipData.ID = (Guid)rd["ID"];

                                if (rd["ClientID"] != System.DBNull.Value)
                                    shipData.ClientID = (Guid)rd["ClientID"];
                                if (rd["County"] != System.DBNull.Value)
                                    shipData.County = (String)rd["County"];
                                if (rd["Name"] != System.DBNull.Value)
                                    shipData.Name = (String)rd["Name"];
                                if (rd["Address1"] != System.DBNull.Value)
                                    shipData.Address1 = (String)rd["Address1"];
                                if (rd["Address2"] != System.DBNull.Value)
                                    shipData.Address2 = (String)rd["Address2"];
                                if (rd["Address3"] != System.DBNull.Value)
                                    shipData.Address3 = (String)rd["Address3"];
                                if (rd["City"] != System.DBNull.Value)
                                    shipData.City = (String)rd["City"];
                                if (rd["State"] != System.DBNull.Value)
                                    shipData.State = (String)rd["State"];
                                if (rd["Zip"] != System.DBNull.Value)
                                    shipData.Zip = (String)rd["Zip"];
                                if (rd["Country"] != System.DBNull.Value)
                                    shipData.Country= (String)rd["Country"];
                                if (rd["Phone"] != System.DBNull.Value)
                                    shipData.Phone = (String)rd["Phone"];
                                if (rd["MobilePhone"] != System.DBNull.Value)
                                    shipData.MobilePhone = (String)rd["MobilePhone"];
                                if (rd["Fax"] != System.DBNull.Value)
                                    shipData.Fax = (String)rd["Fax"];
                                if (rd["Tax1"] != System.DBNull.Value)
                                    shipData.Tax1 = Convert.ToDouble(rd["Tax1"]);
                                if (rd["Tax2"] != System.DBNull.Value)
                                    shipData.Tax2 = Convert.ToDouble(rd["Tax2"]);
                                if (rd["IntegrationID"] != System.DBNull.Value)
                                    shipData.IntegrationID = Convert.ToString(rd["IntegrationID"]);
                                if (rd["ExtraData"] != System.DBNull.Value)
                                    shipData.ExtraData = (String)rd["ExtraData"];
                                if (rd["Comment"] != System.DBNull.Value)
                                    shipData.Comment = (String)rd["Comment"];

                                if (rd["ShipZone"] != System.DBNull.Value)
                                    shipData.ShipZone = (String)rd["ShipZone"];
                                if (rd["ShipLeadTime"] != System.DBNull.Value)
                                    shipData.ShipLeadTime = Convert.ToInt32(rd["ShipLeadTime"]);
                                if (rd["RouteCode"] != System.DBNull.Value)
                                    shipData.RouteCode = (String)rd["RouteCode"];
                                if (rd["DropNumber"] != System.DBNull.Value)
                                    shipData.DropNumber = (String)rd["DropNumber"];
                                if (rd["ShippingBranchID"] != System.DBNull.Value)
                                    shipData.ShippingBranchID = (Guid)rd["ShippingBranchID"];
                                // The table column DefaultShippingMethodID fills the
                                // ShippingMethodID property.
                                if (rd["DefaultShippingMethodID"] != System.DBNull.Value)
                                    shipData.ShippingMethodID = (System.Guid)rd["DefaultShippingMethodID"];
                                if (rd["ClientTaxCodeID"] != System.DBNull.Value)
                                    shipData.ClientTaxCodeID = (int)rd["ClientTaxCodeID"];
                                if (rd["TwoStep"] != System.DBNull.Value)
                                    shipData.TwoStep = Convert.ToBoolean(rd["TwoStep"]);
                                if (rd["Email"] != System.DBNull.Value)
                                    shipData.Email = Convert.ToString(rd["Email"]);

                                // The columns ExtraField1 to ExtraField5 map to ExtraFields[0] to
                                // ExtraFields[4], so ExtraFields must hold at least five slots.
                                for (int i = 1; i <= 5; i++)
                                {
                                    if (rd["ExtraField" + i.ToString()] != System.DBNull.Value)
                                        shipData.ExtraFields[i - 1] = (String)rd["ExtraField" + i.ToString()];
                                }

                            }
                        }
                    }


                    // This runs after the reader is disposed, because the same connection is
                    // passed to GetClientContacts and a connection cannot run a second command
                    // while a reader is still open on it. The null argument is passed in the
                    // position of a transaction, since this lambda form has none.
                    shipData.ClientContacts = this.GetClientContacts(ID, false, conn, null);

                    return shipData;

                });
        }

    }

}
