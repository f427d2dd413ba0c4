/*
 * Reads and writes touch-time, warranty, integration-group, product-type and sales-territory data
 * in SQL Server, almost entirely through stored procedures, with a few inline SELECTs. Public
 * methods hand a lambda to m_oRetry.ExecuteWithRetry, which supplies the connection (and, for
 * writes, a transaction), and build their results inside that lambda. Private helpers take a
 * connection and transaction from the caller so they can run inside a larger save or load of a
 * line item or quote. Child rows (touch times, warranties, client-warranty links) are saved by
 * deleting every existing row for the owner and then inserting the current set, so the in-memory
 * collection becomes the full stored state. Public writes to warranties and product types end with
 * UpdateUsersLastServerUpdate in the same transaction as the change.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
    {
        #region Touch Times

        /// <summary>
        /// Returns one TouchTimeRelationship per row for the licence, with its four IDs copied from
        /// the result. The list is created inside the lambda, so each run of it starts empty. Any
        /// of the four columns being NULL makes Convert.ToInt32 throw, because DBNull cannot be
        /// converted to an integer.
        /// </summary>
        public TouchTimeRelationshipList GetAllTouchTimeRelationships(int licenseID)
        {
            return m_oRetry.ExecuteWithRetry<TouchTimeRelationshipList>((conn) =>
                {
                    TouchTimeRelationshipList lstTouchTimeRelationships = new TouchTimeRelationshipList();
                    using (SqlCommand cmd = new SqlCommand("GetAllTouchTimeRelationships", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.Parameters.AddWithValue("@LicenseID", licenseID);
                        using (SqlDataReader oReader = cmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                TouchTimeRelationship ttr = new TouchTimeRelationship();
                                ttr.ComponentID = Convert.ToInt32(oReader["TouchTimeComponentID"]);
                                ttr.ServiceID = Convert.ToInt32(oReader["TouchTimeServiceID"]);
                                ttr.ProblemID = Convert.ToInt32(oReader["TouchTimeProblemID"]);
                                ttr.TouchTimeID = Convert.ToInt32(oReader["TouchTimeID"]);

                                lstTouchTimeRelationships.Add(ttr);
                            }
                        }
                    }

                    return lstTouchTimeRelationships;
                });
        }

        /// <summary>
        /// Builds a LineItemTouchTime from the reader's current row; the caller must already have
        /// called Read and owns the reader. The line item ID comes from the caller, not from the
        /// row. Component, service and problem IDs are read without a NULL check, so those columns
        /// must hold values. Every other column is copied only when it is not NULL, so a NULL
        /// leaves the property at whatever the LineItemTouchTime constructor sets. Each named
        /// column must exist in the result, or the indexer throws.
        /// </summary>
        private LineItemTouchTime ReadLineItemTouchTime(SqlDataReader oReader, Guid lineItemID)
        {
            LineItemTouchTime touch = new LineItemTouchTime();
            touch.LineItemID = lineItemID;
            touch.ComponentID = Convert.ToInt32(oReader["TouchTimeComponentID"]);
            touch.ServiceID = Convert.ToInt32(oReader["TouchTimeServiceID"]);
            touch.ProblemID = Convert.ToInt32(oReader["TouchTimeProblemID"]);

            // Type is stored as an integer and cast straight to the enum; a number with no
            // matching member still casts and is kept as that raw value.
            if (oReader["Type"] != DBNull.Value)
                touch.RateType = (TouchTimeRateType)Convert.ToInt32(oReader["Type"]);
            if (oReader["CrewSize"] != DBNull.Value)
                touch.CrewSize = Convert.ToInt32(oReader["CrewSize"]);
            if (oReader["SkillLevel"] != DBNull.Value)
                touch.SkillLevel = Convert.ToInt32(oReader["SkillLevel"]);
            if (oReader["ReasonCodeID"] != DBNull.Value)
                touch.ReasonCodeID = Convert.ToInt32(oReader["ReasonCodeID"]);

            if (oReader["Quantity"] != DBNull.Value)
                touch.Quantity = Convert.ToInt32(oReader["Quantity"]);
            if (oReader["MultiplyByLineQty"] != DBNull.Value)
                touch.MultiplyByLineQty = Convert.ToBoolean(oReader["MultiplyByLineQty"]);
            if (oReader["NoCharge"] != DBNull.Value)
                touch.NoCharge = Convert.ToBoolean(oReader["NoCharge"]);

            if (oReader["TotalTime"] != DBNull.Value)
                touch.TotalTime = Convert.ToInt32(oReader["TotalTime"]);
            if (oReader["Complete"] != DBNull.Value)
                touch.Complete = Convert.ToBoolean(oReader["Complete"]);

            return touch;
        }

        /// <summary>
        /// Replaces all stored touch times for the line item with the contents of oLI.TouchTimes,
        /// within the caller's transaction. The delete runs first and unconditionally, so an empty
        /// collection leaves the line item with no touch times. If any insert fails, the caller's
        /// transaction is what keeps the delete from standing alone.
        /// </summary>
        private void SaveLineItemTouchTimes(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDeleteTouchTimes = new SqlCommand("DeleteLineItemTouchTimes", pplusConn, trans);
            cmdDeleteTouchTimes.CommandType = CommandType.StoredProcedure;

            cmdDeleteTouchTimes.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
            cmdDeleteTouchTimes.ExecuteNonQuery();

            if (oLI.TouchTimes.Count > 0)
            {
                foreach (LineItemTouchTime touch in oLI.TouchTimes)
                {
                    // A new command is built for each touch time so the set of optional parameters
                    // can differ from row to row.
                    SqlCommand cmdAddTouchTime = new SqlCommand("SaveLineItemTouchTimes", pplusConn, trans);
                    cmdAddTouchTime.CommandType = CommandType.StoredProcedure;

                    cmdAddTouchTime.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                    cmdAddTouchTime.Parameters.AddWithValue("@ComponentID", touch.ComponentID);
                    cmdAddTouchTime.Parameters.AddWithValue("@ServiceID", touch.ServiceID);
                    cmdAddTouchTime.Parameters.AddWithValue("@ProblemID", touch.ProblemID);

                    // Optional fields are sent only when they carry a value: NotSpecified, zero or
                    // negative numbers, and false flags are left out. For example, CrewSize 0 with
                    // Quantity 3 sends @Quantity=3 and no @CrewSize. A missing parameter is
                    // handled by the procedure, which is the counterpart of ReadLineItemTouchTime
                    // leaving NULL columns at their defaults.
                    if (touch.RateType != TouchTimeRateType.NotSpecified)
                        cmdAddTouchTime.Parameters.AddWithValue("@Type", (int)touch.RateType);
                    if (touch.CrewSize > 0)
                        cmdAddTouchTime.Parameters.AddWithValue("@CrewSize", touch.CrewSize);
                    if (touch.SkillLevel > 0)
                        cmdAddTouchTime.Parameters.AddWithValue("@SkillLevel", touch.SkillLevel);
                    if (touch.ReasonCodeID > 0)
                        cmdAddTouchTime.Parameters.AddWithValue("@ReasonCodeID", touch.ReasonCodeID);
                    if (touch.Quantity > 0)
                        cmdAddTouchTime.Parameters.AddWithValue("@Quantity", touch.Quantity);
                    if (touch.MultiplyByLineQty)
                        cmdAddTouchTime.Parameters.AddWithValue("@MultiplyByLineQty", touch.MultiplyByLineQty);
                    if (touch.NoCharge)
                        cmdAddTouchTime.Parameters.AddWithValue("@NoCharge", touch.NoCharge);
                    if (touch.TotalTime > 0)
                        cmdAddTouchTime.Parameters.AddWithValue("@TotalTime", touch.TotalTime);

                    // Complete is the one flag always sent, so both true and false reach the
                    // procedure.
                    cmdAddTouchTime.Parameters.AddWithValue("@Complete", touch.Complete);
                    
                    cmdAddTouchTime.ExecuteNonQuery();
                }
            }
        } 
        
        #endregion

        #region Warranties

        /// <summary>
        /// Lists the warranties returned by GetWarrantiesAvailable on the caller's open connection,
        /// with no transaction and no retry wrapper. Each row is handed to Warranty.SetData, so the
        /// columns the procedure returns must match what SetData reads.
        /// </summary>
        private WarrantyList GetWarrantiesAvailable(Guid ClientID, System.Data.SqlClient.SqlConnection pplusConn)
        {
            WarrantyList ReturnList = new WarrantyList();
            SqlCommand cmdLookup = new SqlCommand("GetWarrantiesAvailable", pplusConn);
            cmdLookup.CommandTimeout = CommandTimeOut;
            cmdLookup.CommandType = CommandType.StoredProcedure;
            // Guid.Empty means no client was given; @ClientID is then not sent at all, and the
            // procedure decides what to return without it.
            if (ClientID != Guid.Empty)
            {
                cmdLookup.Parameters.AddWithValue("@ClientID", ClientID);
            }
            using (SqlDataReader oReader = cmdLookup.ExecuteReader())
            {
                while (oReader.Read())
                {
                    Warranty AddWarranty = new Warranty();
                    AddWarranty.SetData(oReader);
                    ReturnList.Add(AddWarranty);
                }
            }
            return ReturnList;
        }

        /// <summary>
        /// Loads one warranty by ID. Only the first row is read. When no row comes back, the method
        /// still returns a new, unfilled Warranty rather than null, so callers cannot detect a
        /// missing ID through a null check.
        /// </summary>
        public override Warranty GetWarranty(int WarrantyID)
        {
            return m_oRetry.ExecuteWithRetry<Warranty>((conn) =>
                {
                    Warranty GetWarranty = new Warranty();
                    using (SqlCommand cmdLookup = new SqlCommand("GetWarranty", conn))
                    {
                        cmdLookup.CommandTimeout = CommandTimeOut;
                        cmdLookup.CommandType = CommandType.StoredProcedure;
                        cmdLookup.Parameters.AddWithValue("@WarrantyID", WarrantyID);
                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                GetWarranty.SetData(oReader);
                            }
                        }
                    }

                    return GetWarranty;
                });
        }

        /// <summary>
        /// Returns every row of GetAllWarranties as a Warranty filled by SetData, in the order the
        /// procedure returns them; no rows give an empty list.
        /// </summary>
        public override WarrantyList GetAllWarranties()
        {
            return m_oRetry.ExecuteWithRetry<WarrantyList>((conn) =>
                {
                    WarrantyList ReturnList = new WarrantyList();
                    using (SqlCommand cmdLookup = new SqlCommand("GetAllWarranties", conn))
                    {
                        cmdLookup.CommandTimeout = CommandTimeOut;
                        cmdLookup.CommandType = CommandType.StoredProcedure;
                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                Warranty AddWarranty = new Warranty();
                                AddWarranty.SetData(oReader);
                                ReturnList.Add(AddWarranty);
                            }
                        }
                    }
                    return ReturnList;
                });
        }

        /// <summary>
        /// Loads one WarrantyLength by its own ID; like GetWarranty, a missing row yields a new,
        /// unfilled WarrantyLength instead of null.
        /// </summary>
        public override WarrantyLength GetWarrantyLength(int WarrantyLengthID)
        {
            return m_oRetry.ExecuteWithRetry<WarrantyLength>((conn) =>
                {
                    WarrantyLength GetWarrantyLength = new WarrantyLength();
                    using (SqlCommand cmdLookup = new SqlCommand("GetWarrantyLength", conn))
                    {
                        cmdLookup.CommandTimeout = CommandTimeOut;
                        cmdLookup.CommandType = CommandType.StoredProcedure;
                        cmdLookup.Parameters.AddWithValue("@WarrantyLengthID", WarrantyLengthID);
                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                GetWarrantyLength.SetData(oReader);
                            }
                        }
                    }
                    return GetWarrantyLength;
                });
        }

        /// <summary>
        /// Looks up the length for a warranty as of a given date through GetWarrantyLengthByDate.
        /// Only the first row is used, so if the procedure returns several rows for that date, the
        /// procedure's row order decides which one is kept. No row gives an unfilled
        /// WarrantyLength.
        /// </summary>
        public override WarrantyLength GetWarrantyLength(int WarrantyID, DateTime WarrantyDate)
        {
            return m_oRetry.ExecuteWithRetry<WarrantyLength>((conn) =>
                {
                    WarrantyLength GetWarrantyLength = new WarrantyLength();
                    using (SqlCommand cmdLookup = new SqlCommand("GetWarrantyLengthByDate", conn))
                    {
                        cmdLookup.CommandTimeout = CommandTimeOut;
                        cmdLookup.CommandType = CommandType.StoredProcedure;
                        cmdLookup.Parameters.AddWithValue("@WarrantyID", WarrantyID);
                        // The date is sent as given; DateTime.MinValue is not mapped to NULL here,
                        // unlike in UpdateWarrantyLength.
                        cmdLookup.Parameters.AddWithValue("@WarrantyDate", WarrantyDate);
                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                GetWarrantyLength.SetData(oReader);
                            }
                        }
                    }

                    return GetWarrantyLength;
                });
        }

        /// <summary>
        /// Returns every warranty length through GetAllWarrantyLengths, each row filled by
        /// WarrantyLength.SetData.
        /// </summary>
        public override WarrantyLengthList GetAllWarrantyLengths()
        {
            return m_oRetry.ExecuteWithRetry<WarrantyLengthList>((conn) =>
                {
                    WarrantyLengthList ReturnList = new WarrantyLengthList();
                    using (SqlCommand cmdLookup = new SqlCommand("GetAllWarrantyLengths", conn))
                    {
                        cmdLookup.CommandTimeout = CommandTimeOut;
                        cmdLookup.CommandType = CommandType.StoredProcedure;
                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                WarrantyLength AddWarrantyLength = new WarrantyLength();
                                AddWarrantyLength.SetData(oReader);
                                ReturnList.Add(AddWarrantyLength);
                            }
                        }
                    }
                    return ReturnList;
                });
        }

        public override WarrantyLengthList GetWarrantyLengthsForWarranty(int WarrantyID)
        {
            return m_oRetry.ExecuteWithRetry<WarrantyLengthList>((conn) =>
                {
                    WarrantyLengthList ReturnList = new WarrantyLengthList();
                    using (SqlCommand cmdLookup = new SqlCommand("GetWarrantyLengthsForWarranty", conn))
                    {
                        cmdLookup.CommandTimeout = CommandTimeOut;
                        cmdLookup.CommandType = CommandType.StoredProcedure;
                        cmdLookup.Parameters.AddWithValue("@WarrantyID", WarrantyID);
                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                WarrantyLength AddWarrantyLength = new WarrantyLength();
                                AddWarrantyLength.SetData(oReader);
                                ReturnList.Add(AddWarrantyLength);
                            }
                        }
                    }
                    return ReturnList;
                });
        }

        /// <summary>
        /// Adds or edits a warranty through AddEditWarranty and returns the integer the procedure
        /// selects, taken as the warranty's ID. The ID, name and code are always sent. The
        /// last-server-update call runs on the same connection and transaction, so it is committed
        /// or rolled back together with the warranty change.
        /// </summary>
        public override int UpdateWarranty(Warranty warranty)
        {
            return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
                {
                    int id = 0;
                    using (SqlCommand cmdUpdate = new SqlCommand("AddEditWarranty", conn, trans))
                    {
                        cmdUpdate.CommandTimeout = CommandTimeOut;
                        cmdUpdate.CommandType = CommandType.StoredProcedure;
                        cmdUpdate.Parameters.AddWithValue("@WarrantyID", warranty.ID);
                        cmdUpdate.Parameters.AddWithValue("@Name", warranty.Name);
                        cmdUpdate.Parameters.AddWithValue("@Code", warranty.Code);
                        // The two flags are sent only when true; when false the parameter is
                        // omitted and the procedure's handling of a missing parameter applies.
                        if (warranty.ForAllClients) cmdUpdate.Parameters.AddWithValue("@ForAllClients", warranty.ForAllClients);
                        if (warranty.Deleted) cmdUpdate.Parameters.AddWithValue("@Deleted", warranty.Deleted);

                        // ExecuteScalar returns the first column of the first row. Convert.ToInt32
                        // turns a null result, from no rows, into 0, while a DBNull value makes it
                        // throw.
                        id = Convert.ToInt32(cmdUpdate.ExecuteScalar());
                    }

                    UpdateUsersLastServerUpdate(conn, false, trans);

                    return id;

                });
        }

        /// <summary>
        /// Adds or edits a warranty length through AddEditWarrantyLength and returns the integer
        /// the procedure selects. The length, owning warranty ID and status are always sent.
        /// Deleted is sent only when true. The last-server-update call shares the transaction.
        /// </summary>
        public override int UpdateWarrantyLength(WarrantyLength warrantyLength)
        {
            return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
                {
                    int id = 0;
                    using (SqlCommand cmdUpdate = new SqlCommand("AddEditWarrantyLength", conn, trans))
                    {
                        cmdUpdate.CommandTimeout = CommandTimeOut;
                        cmdUpdate.CommandType = CommandType.StoredProcedure;
                        cmdUpdate.Parameters.AddWithValue("@WarrantyLengthID", warrantyLength.ID);
                        cmdUpdate.Parameters.AddWithValue("@WarrantyID", warrantyLength.WarrantyID);
                        cmdUpdate.Parameters.AddWithValue("@Length", warrantyLength.Length);
                        // The dates are always sent; an unset date (DateTime.MinValue, outside
                        // SQL datetime's range) is sent as NULL.
                        cmdUpdate.Parameters.AddWithValue("@StartDate", warrantyLength.StartDate != DateTime.MinValue ? (object)warrantyLength.StartDate : DBNull.Value);
                        cmdUpdate.Parameters.AddWithValue("@StopDate", warrantyLength.StopDate != DateTime.MinValue ? (object)warrantyLength.StopDate : DBNull.Value);
                        cmdUpdate.Parameters.AddWithValue("@Status", warrantyLength.Status);
                        if (warrantyLength.Deleted) cmdUpdate.Parameters.AddWithValue("@Deleted", warrantyLength.Deleted);

                        id = Convert.ToInt32(cmdUpdate.ExecuteScalar());
                    }

                    UpdateUsersLastServerUpdate(conn, false, trans);

                    return id;
                });
        }

        /// <summary>
        /// Deletes a warranty by ID via DeleteWarranty, then records the server update within the
        /// same transaction so neither is kept without the other.
        /// </summary>
        public override void DeleteWarranty(int WarrantyID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand cmdUpdate = new SqlCommand("DeleteWarranty", conn, trans))
                    {
                        cmdUpdate.CommandTimeout = CommandTimeOut;
                        cmdUpdate.CommandType = CommandType.StoredProcedure;
                        cmdUpdate.Parameters.AddWithValue("@WarrantyID", WarrantyID);

                        cmdUpdate.ExecuteNonQuery();
                    }

                    UpdateUsersLastServerUpdate(conn, false, trans);
                });
        }

        /// <summary>
        /// Deletes a warranty length by ID and records the server update in the same transaction.
        /// </summary>
        public override void DeleteWarrantyLength(int WarrantyLengthID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand cmdUpdate = new SqlCommand("DeleteWarrantyLength", conn, trans))
                    {
                        cmdUpdate.CommandTimeout = CommandTimeOut;
                        cmdUpdate.CommandType = CommandType.StoredProcedure;
                        cmdUpdate.Parameters.AddWithValue("@WarrantyLengthID", WarrantyLengthID);

                        cmdUpdate.ExecuteNonQuery();
                    }

                    UpdateUsersLastServerUpdate(conn, false, trans);
                });
        }

        /// <summary>
        /// Returns the warranty IDs linked to a client, taken from column 0 of each row, with NULL
        /// values skipped. The whole call, including the database round trip, runs under
        /// m_oLockObject, so calls made while holding that lock are serialised. No command timeout
        /// is set here, so the SqlCommand default applies.
        /// </summary>
        public override List<int> GetClientsToWarranties(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<List<int>>((conn) =>
                    {
                        List<int> ReturnList = new List<int>();
                        using (SqlCommand cmdLookup = new SqlCommand("GetClientsToWarranties", conn))
                        {
                            cmdLookup.CommandType = CommandType.StoredProcedure;

                            cmdLookup.Parameters.AddWithValue("@ClientID", ClientID);

                            using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                            {
                                while (oReader.Read())
                                {
                                    if (!oReader.IsDBNull(0))
                                    {
                                        ReturnList.Add(oReader.GetInt32(0));
                                    }
                                }
                            }
                        }

                        return ReturnList;
                    });
            }
        }

        /// <summary>
        /// Sets a client's warranty links to exactly lWarranties within the caller's transaction.
        /// All existing links are deleted first. A null or empty list therefore leaves the client
        /// with no links. Each ID in the list, including repeats, gets its own
        /// AddClientsToWarranties call.
        /// </summary>
        private void AddClientsToWarranties(Guid ClientID, List<int> lWarranties, SqlConnection conn, SqlTransaction trans)
        {
            DeleteClientsToWarranties(ClientID, conn, trans);

            if (lWarranties != null && lWarranties.Count > 0)
            {
                foreach (int id in lWarranties)
                {
                    using (SqlCommand cmdLookup = new SqlCommand("AddClientsToWarranties", conn, trans))
                    {
                        cmdLookup.CommandType = CommandType.StoredProcedure;

                        cmdLookup.Parameters.AddWithValue("@ClientID", ClientID);
                        cmdLookup.Parameters.AddWithValue("@WarrantyID", id);

                        cmdLookup.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Removes every warranty link for the client, using the caller's connection and
        /// transaction.
        /// </summary>
        private void DeleteClientsToWarranties(Guid ClientID, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand cmdLookup = new SqlCommand("DeleteClientsToWarranties", conn, trans))
            {
                cmdLookup.CommandType = CommandType.StoredProcedure;

                cmdLookup.Parameters.AddWithValue("@ClientID", ClientID);

                cmdLookup.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Loads warranties for every line item of a quote in one query and attaches each one to
        /// its line item through childLineMapping. The joins mean only rows whose warranty, line
        /// item and line item master all exist are returned, and the WHERE filter limits them to
        /// the quote. Rows are gathered into a list first, and they are attached to line items only
        /// after the reader is closed.
        /// </summary>
        private void LoadQuoteLineItemWarranties(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, LineItemWarranty>> lWarranties = new List<Tuple<Guid, LineItemWarranty>>();
            using (var lineitemwarrantylistcmd = conn.CreateCommand())
            {
                lineitemwarrantylistcmd.CommandText = @"SELECT LIW.WarrantyLengthID,LIW.WarrantyID,LIW.WarrantyStatus,LIW.Payable,LIW.Notes,LIW.ExpirationDate,W.Code,LI.LineItemID " +
                                                      "FROM LineItemWarranties LIW INNER JOIN Warranties W ON LIW.WarrantyID = W.WarrantyID INNER JOIN LineItems LI ON LI.LineItemID = LIW.LineItemID " +
                                                      "INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                                                      "WHERE LIM.QuoteID = @QuoteID";
                lineitemwarrantylistcmd.CommandTimeout = CommandTimeOut;
                lineitemwarrantylistcmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var sqlreader = lineitemwarrantylistcmd.ExecuteReader())
                {
                    while (sqlreader.Read())
                    {
                        // The direct cast requires LineItemID to be a non-NULL uniqueidentifier;
                        // any other value throws InvalidCastException.
                        var LineItemID = (Guid)sqlreader["LineItemID"];
                        var lineItemWarranty = new LineItemWarranty();
                        lineItemWarranty.SetData(sqlreader);
                        lWarranties.Add(new Tuple<Guid, LineItemWarranty>(LineItemID, lineItemWarranty));
                    }
                }
            }

            // A warranty whose line item ID is not a key in childLineMapping is silently dropped;
            // a matching one is added to that line item's Warranties collection, after any already
            // there.
            foreach (var lineitemwarranty in lWarranties)
            {
                LineItemMetaData metaData;
                if (childLineMapping.TryGetValue(lineitemwarranty.Item1, out metaData))
                    metaData.LineItemObject.Warranties.Add(lineitemwarranty.Item2);
            }
        }

        /// <summary>
        /// Appends the stored warranties of one line item to oLI.Warranties without clearing it
        /// first. Calling this twice on the same object therefore duplicates entries. The columns
        /// match those in LoadQuoteLineItemWarranties, apart from LineItemID, so the same
        /// LineItemWarranty.SetData fills both.
        /// </summary>
        private void LoadLineItemWarranties(clsLineItem oLI, SqlConnection pplusConn)
        {
            using (SqlCommand cmdLookupLineItemWarranty = pplusConn.CreateCommand())
            {
                cmdLookupLineItemWarranty.CommandText = "SELECT LIW.WarrantyLengthID,LIW.WarrantyID,LIW.WarrantyStatus,LIW.Payable,LIW.Notes,LIW.ExpirationDate," +
                                                        "W.Code FROM LineItemWarranties LIW INNER JOIN Warranties W ON LIW.WarrantyID = W.WarrantyID WHERE LIW.LineItemID = @LineItemID";
                cmdLookupLineItemWarranty.CommandTimeout = CommandTimeOut;

                cmdLookupLineItemWarranty.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);

                using (SqlDataReader oReaderLineItemWarranty = cmdLookupLineItemWarranty.ExecuteReader())
                {
                    while (oReaderLineItemWarranty.Read())
                    {
                        LineItemWarranty LIW = new LineItemWarranty();
                        LIW.SetData(oReaderLineItemWarranty);
                        oLI.Warranties.Add(LIW);
                    }
                }
            }
        }

        /// <summary>
        /// Replaces all stored warranties of the line item with oLI.Warranties, using the same
        /// delete-then-insert pattern as SaveLineItemTouchTimes. The variable first used for the
        /// delete is reassigned to a new SaveLineItemWarranties command on each pass, so every row
        /// is saved by its own command.
        /// </summary>
        private void SaveLineItemWarranties(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDeleteWarranties = new SqlCommand("DeleteLineItemWarranties", pplusConn, trans);
            cmdDeleteWarranties.CommandType = CommandType.StoredProcedure;

            cmdDeleteWarranties.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
            cmdDeleteWarranties.ExecuteNonQuery();

            foreach (ZALDETIA.CommonLibrary.LineItemWarranty LIW in oLI.Warranties)
            {
                cmdDeleteWarranties = new SqlCommand("SaveLineItemWarranties", pplusConn, trans);
                cmdDeleteWarranties.CommandType = CommandType.StoredProcedure;

                cmdDeleteWarranties.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                cmdDeleteWarranties.Parameters.AddWithValue("@WarrantyLengthID", LIW.WarrantyLengthID);
                cmdDeleteWarranties.Parameters.AddWithValue("@WarrantyID", LIW.WarrantyID);
                // Status is sent as its integer value. Payable is always sent.
                cmdDeleteWarranties.Parameters.AddWithValue("@Status", (int)LIW.Status);
                cmdDeleteWarranties.Parameters.AddWithValue("@Payable", LIW.Payable);
                // Notes is sent only when non-empty, and ExpirationDate only when it is not
                // DateTime.MinValue, which marks an unset date. Either one left out reaches the
                // procedure as a missing parameter.
                if (!String.IsNullOrEmpty(LIW.Notes)) cmdDeleteWarranties.Parameters.AddWithValue("@Notes", LIW.Notes);
                if (LIW.ExpirationDate != DateTime.MinValue) cmdDeleteWarranties.Parameters.AddWithValue("@ExpirationDate", LIW.ExpirationDate);

                cmdDeleteWarranties.ExecuteNonQuery();
            }
        }

        #endregion

        #region Integration Groups

        /// <summary>
        /// Returns the names in IntegrationGroups, sorted by the ORDER BY in the query, skipping
        /// NULL names. Empty strings are kept, unlike the empty-name filtering in
        /// GetSalesTerritories.
        /// </summary>
        public override List<String> GetIntegrationGroups()
        {
            return m_oRetry.ExecuteWithRetry<List<String>>((conn) =>
                {
                    List<string> lReturnList = new List<string>();

                    SqlCommand cmdLookup = new SqlCommand("SELECT GroupName FROM IntegrationGroups ORDER BY GroupName", conn);
                    cmdLookup.CommandType = CommandType.Text;
                    cmdLookup.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            if (oReader["GroupName"] != DBNull.Value)
                            {
                                lReturnList.Add(Convert.ToString(oReader["GroupName"]));
                            }
                        }
                    }
                    return lReturnList;
                });
        }

        #endregion

        #region Product Types

        /// <summary>
        /// Builds a ProductType from each row's ID and name, skipping rows whose Name is NULL.
        /// ProductTypeID is converted without a NULL check, so it must hold a value on every kept
        /// row.
        /// </summary>
        public override ProductTypeList GetProductTypes()
        {
            return m_oRetry.ExecuteWithRetry<ProductTypeList>((conn) =>
                {
                    ProductTypeList productTypeList = new ProductTypeList();

                    SqlCommand cmdLookup = new SqlCommand("GetAllProductTypes", conn);
                    cmdLookup.CommandType = CommandType.StoredProcedure;
                    cmdLookup.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            if (oReader["Name"] != DBNull.Value)
                                productTypeList.Add(new ProductType(Convert.ToInt32(oReader["ProductTypeID"]), Convert.ToString(oReader["Name"])));
                        }
                    }

                    return productTypeList;
                });
        }

        /// <summary>
        /// Deletes a product type and records the server update in the same transaction. The flag
        /// passed to UpdateUsersLastServerUpdate is true here and in SaveProductType, but false in
        /// the warranty writes.
        /// </summary>
        public override void DeleteProductType(int ProductTypeID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    SqlCommand cmdDelete = new SqlCommand("DeleteProductType", conn, trans);

                    // The parameter type is inferred from the int value, just as AddWithValue
                    // would do.
                    cmdDelete.Parameters.Add(new SqlParameter("@ProductTypeID", ProductTypeID));

                    cmdDelete.CommandType = CommandType.StoredProcedure;

                    cmdDelete.CommandTimeout = CommandTimeOut;

                    cmdDelete.ExecuteNonQuery();

                    UpdateUsersLastServerUpdate(conn, true, trans);
                });
        }

        /// <summary>
        /// Adds or edits a product type through AddEditProductType. Unlike UpdateWarranty, it
        /// ignores whatever the procedure returns, so the caller gets no new ID back.
        /// </summary>
        public override void SaveProductType(ProductType ProductType)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    SqlCommand cmdUpdate = new SqlCommand("AddEditProductType", conn, trans);
                    cmdUpdate.CommandTimeout = CommandTimeOut;
                    cmdUpdate.CommandType = CommandType.StoredProcedure;
                    cmdUpdate.Parameters.AddWithValue("@ProductTypeID", ProductType.ID);
                    cmdUpdate.Parameters.AddWithValue("@Name", ProductType.Name);

                    cmdUpdate.ExecuteNonQuery();

                    UpdateUsersLastServerUpdate(conn, true, trans);
                });
        }

        #endregion

        #region Sales Territory

        /// <summary>
        /// Returns sales territories sorted by name. Convert.ToString turns a NULL Name into
        /// String.Empty, so rows with a NULL or empty name are both skipped. A SalesTerritory is
        /// created for every row, but only those that pass the name check are filled and added to
        /// the list.
        /// </summary>
        public override SalesTerritoryList GetSalesTerritories()
        {
            return m_oRetry.ExecuteWithRetry<SalesTerritoryList>((conn) =>
                {
                    SalesTerritoryList STL = new SalesTerritoryList();

                    using (SqlCommand cmdLookup = new SqlCommand("SELECT ID, Name FROM SalesTerritories ORDER BY Name ASC", conn))
                    {
                        cmdLookup.CommandType = CommandType.Text;
                        cmdLookup.CommandTimeout = CommandTimeOut;

                        using (SqlDataReader oReader = cmdLookup.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                SalesTerritory ST = new SalesTerritory();
                                if (Convert.ToString(oReader["Name"]) != String.Empty)
                                {
                                    ST.ID = Convert.ToInt32(oReader["ID"]);
                                    ST.Name = Convert.ToString(oReader["Name"]);

                                    STL.Add(ST);
                                }

                            }
                        }
                    }

                    return STL;
                });
        } 

        #endregion
    }
}
