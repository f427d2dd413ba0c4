/*
 * Reads and writes held item types, per-line held items and retentions, client and order-type
 * retention settings, and a handful of user, client, locale and sales-rep lookups against SQL
 * Server. Each public method puts its database work in a delegate handed to
 * m_oRetry.ExecuteWithRetry, which supplies the connection and, for the two-argument form, a
 * transaction. The private Load and Save helpers take a connection (and transaction) from their
 * caller, so they join whatever unit of work that caller opened. Row mapping is shared through
 * ReadLineItemHeldItem and ReadLineItemRetention, which serve both the single-line and the
 * whole-quote loads. Saves write the ID each stored procedure returns back onto the object.
 */
using Encryption = WeltaRia.WebCommon.Encryption;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Linq;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using System.Timers;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Implementation of the IDataAccess interface for SQL Server.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Adds the given list of held items to the database.
        /// </summary>
        /// <param name="lHeldItems"></param>
        public override bool SaveHeldItemTypes(HeldItemTypeList lHeldItems)
        {
            // The whole batch runs in one retried transaction, so either every held item type is
            // saved or none is, and the last-update stamp moves with them.
            // Each attempt starts from the IDs the objects had before the first attempt.
            List<int> lOriginalIDs = new List<int>();
            // Snapshot taken once, outside the delegate, so the values the caller passed in are
            // kept even after the loop below overwrites HeldItemTypeID.
            foreach (HeldItemType oItem in lHeldItems)
            {
                lOriginalIDs.Add(oItem.HeldItemTypeID);
            }
            // The delegate returns true on every path that finishes; no path inside it yields
            // false.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                // iIndex walks lHeldItems in the same order the snapshot loop did, so item n gets
                // back the nth saved ID.
                int iIndex = 0;
                foreach (HeldItemType oHeldItemType in lHeldItems)
                {
                    // Example: items with IDs 0 and 7; a run sets the first to 15 from
                    // ExecuteScalar. If the delegate runs again, this line puts 0 back, so that
                    // run sends no @HeldItemTypeID for it instead of 15.
                    oHeldItemType.HeldItemTypeID = lOriginalIDs[iIndex++];
                    SqlCommand cmdSave = new SqlCommand("SaveHeldItemType", conn, trans);
                    cmdSave.CommandType = CommandType.StoredProcedure;
                    cmdSave.CommandTimeout = CommandTimeOut;

                    // An ID of zero or less is treated as new: the @HeldItemTypeID parameter is
                    // left off entirely.
                    if (oHeldItemType.HeldItemTypeID > 0)
                    {
                        cmdSave.Parameters.AddWithValue("@HeldItemTypeID", oHeldItemType.HeldItemTypeID);
                    }

                    cmdSave.Parameters.AddWithValue("@Name", oHeldItemType.Name);

                    // Only the inactive case is sent; an active item sends no @Inactive, leaving
                    // the procedure's default.
                    if (!oHeldItemType.Active)
                    {
                        cmdSave.Parameters.AddWithValue("@Inactive", true);
                    }

                    // The procedure's scalar result becomes the item's ID; the cast throws if it
                    // returns NULL or a non-int.
                    oHeldItemType.HeldItemTypeID = (int)cmdSave.ExecuteScalar();
                }

                // Runs after every item in the batch is written, inside the same transaction.
                UpdateUsersLastServerUpdate(conn, true, trans);
                return true;
            });
        }

        /// <summary>
        /// Loads the held items of every line item on a quote in one query and attaches each to its
        /// line through childLineMapping, keyed by LineItemID.
        /// </summary>
        private void LoadQuoteLineItemHeldItems(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, LineItemHeldItem>> results = new List<Tuple<Guid, LineItemHeldItem>>();
            using (SqlCommand cmd = conn.CreateCommand())
            {
                // The joins through LineItems and LineItemMaster reach the quote; the join to
                // HeldItemTypes adds the type Name that ReadLineItemHeldItem expects in each row.
                cmd.CommandText = "SELECT LIHI.*,HIT.Name FROM LineItemHeldItems LIHI " +
                            "INNER JOIN HeldItemTypes HIT ON HIT.HeldItemTypeID = LIHI.HeldItemTypeID " +
                            "INNER JOIN LineItems LI ON LI.LineItemID = LIHI.LineItemID " +
                            "INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                            "WHERE LIM.QuoteID = @QuoteID " +
                            "ORDER BY LIHI.HeldItemTypeID";

                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    // All rows are collected into results first; nothing touches the line items
                    // until the reader and command are disposed.
                    while (reader.Read())
                    {
                        Guid LineItemID = (Guid)reader["LineItemID"];
                        results.Add(new Tuple<Guid, LineItemHeldItem>(LineItemID, ReadLineItemHeldItem(reader)));
                    }
                }
            }
            foreach (var tuple in results)
            {
                LineItemMetaData lli;
                // Rows whose LineItemID is not in the mapping are silently dropped.
                if (childLineMapping.TryGetValue(tuple.Item1, out lli))
                {
                    lli.LineItemObject.HeldItems.Add(tuple.Item2);
                }
            }
        }

        /// <summary>
        /// Single-line counterpart of LoadQuoteLineItemHeldItems: same columns and order, filtered
        /// by one LineItemID, appended straight onto oLI.HeldItems.
        /// </summary>
        private void LoadLineItemHeldItems(clsLineItem oLI, SqlConnection pplusConn)
        {
            using (SqlCommand cmd = pplusConn.CreateCommand())
            {
                cmd.CommandText = "SELECT LIHI.*,HIT.Name FROM LineItemHeldItems LIHI " +
                            "INNER JOIN HeldItemTypes HIT ON HIT.HeldItemTypeID = LIHI.HeldItemTypeID " +
                            "INNER JOIN LineItems LI ON LI.LineItemID = LIHI.LineItemID " +
                            "WHERE LI.LineItemID = @LineItemID " +
                            "ORDER BY LIHI.HeldItemTypeID";

                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        oLI.HeldItems.Add(ReadLineItemHeldItem(reader));
                    }
                }
            }
        }

        /// <summary>
        /// Maps the current reader row to a LineItemHeldItem; the row must carry
        /// LineItemHeldItemID, HeldItemTypeID and Name, which are read with no null check.
        /// </summary>
        private LineItemHeldItem ReadLineItemHeldItem(SqlDataReader reader)
        {
            LineItemHeldItem lineItemHeldItem = new LineItemHeldItem();

            lineItemHeldItem.LineItemHeldItemID = Convert.ToInt32(reader["LineItemHeldItemID"]);
            lineItemHeldItem.HeldItemTypeID = Convert.ToInt32(reader["HeldItemTypeID"]);
            lineItemHeldItem.Name = reader["Name"].ToString();

            // A NULL Selected becomes an explicit false.
            if (reader["Selected"] != System.DBNull.Value)
            {
                lineItemHeldItem.Selected = Convert.ToBoolean(reader["Selected"]);
            }
            else
            {
                lineItemHeldItem.Selected = false;
            }

            // DeliveryMethod, TiedToRetention, Status and AppointmentID are left as the new object
            // holds them when the column is NULL. Any stored integer is cast to the enum, whether
            // or not it names a defined member.
            if (reader["DeliveryMethod"] != System.DBNull.Value)
            {
                lineItemHeldItem.DeliveryMethod = (HeldItemDeliveryMethods)Convert.ToInt32(reader["DeliveryMethod"]);
            }
            if (reader["TiedToRetention"] != System.DBNull.Value)
            {
                lineItemHeldItem.TiedToRetention = Convert.ToBoolean(reader["TiedToRetention"]);
            }
            if (reader["Status"] != System.DBNull.Value)
            {
                lineItemHeldItem.Status = (HeldItemStatuses)Convert.ToInt32(reader["Status"]);
            }
            if (reader["AppointmentID"] != System.DBNull.Value)
            {
                lineItemHeldItem.AppointmentID = Convert.ToInt32(reader["AppointmentID"]);
            }

            return lineItemHeldItem;
        }

        /// <summary>
        /// Writes each held item of the line in the caller's transaction and stores the returned ID
        /// on it; items are inserted or updated, never deleted here.
        /// </summary>
        private void SaveLineItemHeldItems(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            foreach (LineItemHeldItem oLIHI in oLI.HeldItems)
            {
                SqlCommand cmdSave = new SqlCommand("SaveLineItemHeldItem", pplusConn, trans);
                cmdSave.CommandType = CommandType.StoredProcedure;
                cmdSave.CommandTimeout = CommandTimeOut;

                if (oLIHI.LineItemHeldItemID > 0)
                {
                    cmdSave.Parameters.AddWithValue("@LineItemHeldItemID", oLIHI.LineItemHeldItemID);
                }

                cmdSave.Parameters.AddWithValue("@HeldItemTypeID", oLIHI.HeldItemTypeID);
                cmdSave.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);

                // False, zero or non-positive values are not sent at all, so for Selected,
                // DeliveryMethod, TiedToRetention, Status and AppointmentID the procedure's own
                // parameter defaults apply.
                if (oLIHI.Selected)
                {
                    cmdSave.Parameters.AddWithValue("@Selected", oLIHI.Selected);
                }
                if (oLIHI.DeliveryMethod != 0)
                {
                    cmdSave.Parameters.AddWithValue("@DeliveryMethod", (int)oLIHI.DeliveryMethod);
                }
                if (oLIHI.TiedToRetention)
                {
                    cmdSave.Parameters.AddWithValue("@TiedToRetention", oLIHI.TiedToRetention);
                }
                if (oLIHI.Status != 0)
                {
                    cmdSave.Parameters.AddWithValue("@Status", (int)oLIHI.Status);
                }
                if (oLIHI.AppointmentID > 0)
                {
                    cmdSave.Parameters.AddWithValue("@AppointmentID", oLIHI.AppointmentID);
                }

                // The scalar result is cast to int and becomes the item's ID, so a new item picks
                // up the key the procedure returns.
                oLIHI.LineItemHeldItemID = (int)cmdSave.ExecuteScalar();
            }
        }

        /// <summary>
        /// Get the default retention settings for this client.
        /// </summary>
        public override void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan,
                                                        out HeldItemDeliveryMethods eDeliveryMethod)
        {
            // The values go through locals because C# does not let an anonymous method assign out
            // parameters; they are copied out after the delegate returns.
            int iRetentionBillDateTimespantemp = 0;
            HeldItemDeliveryMethods eDeliveryMethodtemp = 0;
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                // Reset at the start of each run so that a run which stops partway leaves nothing
                // stale for the next.
                iRetentionBillDateTimespantemp = 0;
                eDeliveryMethodtemp = 0;
                string sSQLText = "SELECT RetentionBillDateTimespan, DefaultHeldItemDeliveryMethod FROM Clients " +
                                    "WHERE ClientID = @ClientID";

                // No CommandTimeout is set here, so the SqlCommand default applies rather than the
                // class-wide CommandTimeOut.
                SqlCommand cmdLoad = new SqlCommand(sSQLText, conn);

                cmdLoad.Parameters.Add(new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier)).Value = gClientID;
                cmdLoad.CommandType = CommandType.Text;

                using (SqlDataReader readerSized = cmdLoad.ExecuteReader())
                {
                    // Only the first matching row is read; with no row, both outputs stay 0.
                    if (readerSized.Read())
                    {
                        if (readerSized["RetentionBillDateTimespan"] != System.DBNull.Value)
                        {
                            iRetentionBillDateTimespantemp = Convert.ToInt32(readerSized["RetentionBillDateTimespan"]);
                        }
                        if (readerSized["DefaultHeldItemDeliveryMethod"] != System.DBNull.Value)
                        {
                            // Example: a stored value of 2 is cast to HeldItemDeliveryMethods as 2
                            // whether or not the enum defines it.
                            eDeliveryMethodtemp = (HeldItemDeliveryMethods)Convert.ToInt32(readerSized["DefaultHeldItemDeliveryMethod"]);
                        }
                    }
                }
            });
            iRetentionBillDateTimespan = iRetentionBillDateTimespantemp;
            eDeliveryMethod = eDeliveryMethodtemp;
        }

        /// <summary>
        /// Get the default retention percent for this client.
        /// </summary>
        public override float GetDefaultRetentionPct(Guid gClientID)
        {
            // Returns 0 when the client has no row or the column is NULL.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                float fRet = 0;
                string sSQLText = "SELECT DefaultRetentionPct FROM Clients " +
                                  "WHERE ClientID = @ClientID";
                SqlCommand cmdLoad = new SqlCommand(sSQLText, conn);

                cmdLoad.CommandType = CommandType.Text;
                cmdLoad.Parameters.AddWithValue("@ClientID", gClientID);

                using (SqlDataReader readerSized = cmdLoad.ExecuteReader())
                {
                    if (readerSized.Read())
                    {
                        if (readerSized["DefaultRetentionPct"] != System.DBNull.Value)
                        {
                            fRet = Convert.ToSingle(readerSized["DefaultRetentionPct"]);
                        }
                    }
                }

                return fRet;
            });
        }

        /// <summary>
        /// Get wether or not this client requires us to track a rentention for each invoice after 
        /// the project is complete.
        /// </summary>
        public override bool DoesClientRequireRetention(Guid gClientID)
        {
            // Returns false when the client has no row or RequiresRetention is NULL; only the
            // first row is looked at.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                bool bRet = false;
                string sSQLText = "SELECT RequiresRetention FROM Clients " +
                                  "WHERE ClientID = @ClientID";
                SqlCommand cmdLoad = new SqlCommand(sSQLText, conn);

                cmdLoad.CommandType = CommandType.Text;
                cmdLoad.Parameters.AddWithValue("@ClientID", gClientID);

                using (SqlDataReader readerSized = cmdLoad.ExecuteReader())
                {
                    if (readerSized.Read())
                    {
                        if (readerSized["RequiresRetention"] != System.DBNull.Value)
                        {
                            bRet = Convert.ToBoolean(readerSized["RequiresRetention"]);
                        }
                    }
                }
                return bRet;
            });
        }

        /// <summary>
        /// Get wether or not this Order Tyoe requires us to track a rentention for each invoice after 
        /// the project is complete.
        /// </summary>
        public override bool DoesOrderTypeRequireRetention(int iOrderTypeID)
        {
            // Same lookup as DoesClientRequireRetention but against OrderTypes by ID; a missing
            // row or NULL yields false.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                bool bRet = false;
                string sSQLText = "SELECT RequiresRetention FROM OrderTypes " +
                                  "WHERE ID = @ID";
                SqlCommand cmdLoad = new SqlCommand(sSQLText, conn);

                cmdLoad.CommandType = CommandType.Text;
                cmdLoad.Parameters.AddWithValue("@ID", iOrderTypeID);

                using (SqlDataReader readerSized = cmdLoad.ExecuteReader())
                {
                    if (readerSized.Read())
                    {
                        if (readerSized["RequiresRetention"] != System.DBNull.Value)
                        {
                            bRet = Convert.ToBoolean(readerSized["RequiresRetention"]);
                        }
                    }
                }
                return bRet;
            });
        }

        /// <summary>
        /// Syncs the line's retentions in the caller's transaction: entries not marked Deleted are
        /// inserted or updated, marked ones are deleted by ID.
        /// </summary>
        private void SaveLineItemRetentions(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            foreach (LineItemRetention oLIR in oLI.Retentions)
            {
                if (!oLIR.Deleted)
                {
                    SqlCommand cmdSave = new SqlCommand("SaveLineItemRetention", pplusConn, trans);
                    cmdSave.CommandType = CommandType.StoredProcedure;
                    cmdSave.CommandTimeout = CommandTimeOut;

                    if (oLIR.LineItemRetentionID > 0)
                    {
                        cmdSave.Parameters.AddWithValue("@RetentionID", oLIR.LineItemRetentionID);
                    }

                    cmdSave.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                    // Percentage is always sent; the other fields are sent only when set
                    // (non-empty Guid, positive Quantity or RetentionValue), else the procedure
                    // defaults apply.
                    cmdSave.Parameters.AddWithValue("@RetentionPercentage", oLIR.Percentage);
                    if (oLIR.OptionQuoteID != Guid.Empty)
                    {
                        cmdSave.Parameters.AddWithValue("@OptionQuoteID", oLIR.OptionQuoteID);
                    }
                    if (oLIR.Quantity > 0)
                    {
                        cmdSave.Parameters.AddWithValue("@LineItemQuantity", oLIR.Quantity);
                    }
                    if (oLIR.InvoiceID != Guid.Empty)
                    {
                        cmdSave.Parameters.AddWithValue("@InvoiceID", oLIR.InvoiceID);
                    }
                    if (oLIR.RetentionValue > 0)
                    {
                        cmdSave.Parameters.AddWithValue("@RetentionValue", oLIR.RetentionValue);
                    }

                    oLIR.LineItemRetentionID = (int)cmdSave.ExecuteScalar();
                }
                else
                {
                    // The delete uses the entry's current ID and leaves the object in
                    // oLI.Retentions; the list itself is not changed here.
                    SqlCommand cmdDelete = new SqlCommand("DELETE FROM LineItemRetentions WHERE RetentionID = @RetentionID", pplusConn, trans);
                    cmdDelete.Parameters.AddWithValue("@RetentionID", oLIR.LineItemRetentionID);
                    cmdDelete.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Quote-wide retention load, mirroring LoadQuoteLineItemHeldItems: all rows for the
        /// quote's line items are read first, then attached by LineItemID. No ORDER BY, so per-line
        /// order is whatever the server returns.
        /// </summary>
        private void LoadQuoteLineItemRetentions(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, LineItemRetention>> results = new List<Tuple<Guid, LineItemRetention>>();
            using (SqlCommand cmd = conn.CreateCommand())
            {
                cmd.CommandText = "SELECT LIR.* FROM LineItemRetentions LIR " +
                            "INNER JOIN LineItems LI ON LI.LineItemID = LIR.LineItemID " +
                            "INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                            "WHERE LIM.QuoteID = @QuoteID";
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid LineItemID = (Guid)reader["LineItemID"];
                        results.Add(new Tuple<Guid, LineItemRetention>(LineItemID, ReadLineItemRetention(reader)));
                    }
                }
            }
            foreach (var tuple in results)
            {
                LineItemMetaData lli;
                // Rows for a LineItemID missing from the mapping are skipped.
                if (childLineMapping.TryGetValue(tuple.Item1, out lli))
                {
                    lli.LineItemObject.Retentions.Add(tuple.Item2);
                }
            }
        }

        /// <summary>
        /// Appends every retention row of one line item to oLI.Retentions; existing entries in the
        /// list are kept, not cleared.
        /// </summary>
        private void LoadLineItemRetentions(clsLineItem oLI, SqlConnection pplusConn)
        {
            SqlCommand cmd = new SqlCommand("SELECT * FROM LineItemRetentions WHERE LineItemID = @LineItemID", pplusConn);

            cmd.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);

            cmd.CommandTimeout = CommandTimeOut;
            using (SqlDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    oLI.Retentions.Add(ReadLineItemRetention(reader));
                }
            }
        }

        /// <summary>
        /// RetentionID and RetentionPercentage are read without a null check; the remaining four
        /// columns are copied only when non-NULL.
        /// </summary>
        private LineItemRetention ReadLineItemRetention(SqlDataReader reader)
        {
            LineItemRetention lineItemRetention = new LineItemRetention();

            lineItemRetention.LineItemRetentionID = Convert.ToInt32(reader["RetentionID"]);
            lineItemRetention.Percentage = Convert.ToSingle(reader["RetentionPercentage"]);
            if (reader["OptionQuoteID"] != System.DBNull.Value)
            {
                // The Guid is rebuilt from the column's string form.
                lineItemRetention.OptionQuoteID = new Guid(reader["OptionQuoteID"].ToString());
            }
            if (reader["LineItemQuantity"] != System.DBNull.Value)
            {
                lineItemRetention.Quantity = Convert.ToSingle(reader["LineItemQuantity"]);
            }
            if (reader["InvoiceID"] != System.DBNull.Value)
            {
                lineItemRetention.InvoiceID = new Guid(reader["InvoiceID"].ToString());
            }
            if (reader["RetentionValue"] != System.DBNull.Value)
            {
                lineItemRetention.RetentionValue = Convert.ToDouble(reader["RetentionValue"]);
            }

            return lineItemRetention;
        }

        /// <summary>
        /// Looks up the user's salt and, within the same transaction, stores the new password's
        /// hashed bytes through the ResetPassword procedure.
        /// </summary>
        public void ResetPassword(string sUser, string sNewPwd)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                Encryption.Data oEncryptPwd = null;

                using (SqlCommand cmdLoad = new SqlCommand("Select Salt from users where UserName = @User", conn, trans))
                {
                    cmdLoad.CommandType = CommandType.Text;
                    cmdLoad.CommandTimeout = CommandTimeOut;
                    cmdLoad.Parameters.AddWithValue("@User", sUser);

                    using (SqlDataReader reader = cmdLoad.ExecuteReader())
                    {
                        // If no user row exists or its Salt is NULL, oEncryptPwd stays null and no
                        // update is sent; the method gives no sign of this.
                        if (reader.Read() && reader["Salt"] != System.DBNull.Value)
                        {
                            // The stored salt and the plain new password go into the library hash;
                            // only the resulting Bytes reach the database.
                            oEncryptPwd = Encryption.Hash.HashCenterPointUserPassword((byte[])reader["Salt"], sNewPwd);
                        }
                        reader.Close();
                    }
                }

                //update the password in the database
                if (oEncryptPwd != null)
                {
                    using (SqlCommand cmdSave = new SqlCommand("ResetPassword", conn, trans))
                    {
                        cmdSave.CommandType = CommandType.StoredProcedure;
                        cmdSave.CommandTimeout = CommandTimeOut;
                        cmdSave.Parameters.AddWithValue("@User", sUser);
                        cmdSave.Parameters.AddWithValue("@NewPwd", oEncryptPwd.Bytes);

                        cmdSave.ExecuteNonQuery();
                    }
                }
            });
        }

        public bool AddToRestoreQuoteQueue(Guid quoteID, Guid userID, Guid machineID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {

                using (SqlCommand cmdInsert = new SqlCommand("AddToRestoreQueue", conn, trans))
                {
                    cmdInsert.CommandType = CommandType.StoredProcedure;

                    cmdInsert.Parameters.AddWithValue("@ID", Guid.NewGuid());
                    cmdInsert.Parameters.AddWithValue("@QuoteID", quoteID);
                    cmdInsert.Parameters.AddWithValue("@UserID", userID);
                    cmdInsert.Parameters.AddWithValue("@MachineID", machineID);

                    cmdInsert.ExecuteNonQuery();
                }

                return true;
            });
        }

        /// <summary>
        /// This method returns a client data list based on the contact information passed in.
        /// </summary>
        /// <param name="ContactInfo"></param>
        public override ClientDataList GetClientListForContactInfo(ClientsStruct ContactInfo)
        {
            // Every contact field is passed to the search procedure, and each returned row becomes
            // one ClientData in result order; an empty result gives an empty list, not null.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                ClientDataList retCltList = new ClientDataList();

                SqlCommand cmdReadSched = new SqlCommand("LoadClientsForNameOrAddressOrPhone", conn);

                cmdReadSched.CommandType = CommandType.StoredProcedure;
                cmdReadSched.CommandTimeout = CommandTimeOut;   // Set the command timeout because the procedure is somewhat unoptimized.

                cmdReadSched.Parameters.AddWithValue("@BillName", ContactInfo.GenName);
                cmdReadSched.Parameters.AddWithValue("@BillPhone", ContactInfo.GenPhone);
                cmdReadSched.Parameters.AddWithValue("@BillAddress", ContactInfo.GenAddress);
                cmdReadSched.Parameters.AddWithValue("@BillCity", ContactInfo.GenCity);
                cmdReadSched.Parameters.AddWithValue("@BillState", ContactInfo.GenState);
                cmdReadSched.Parameters.AddWithValue("@BillZip", ContactInfo.GenZip);

                using (SqlDataReader readerCltSched = cmdReadSched.ExecuteReader())
                {
                    while (readerCltSched.Read())
                    {
                        ClientData objClt = new ClientData();

                        // ClientID is parsed from its string form, so a NULL here would fail the
                        // Guid parse; the other columns become "" when NULL via ToString.
                        objClt.ClientID = new Guid(readerCltSched["ClientID"].ToString());
                        objClt.ClientName = readerCltSched["ClientName"].ToString();
                        objClt.BillName = readerCltSched["BillName"].ToString();
                        objClt.BillAddress1 = readerCltSched["BillAddress1"].ToString();
                        objClt.BillCity = readerCltSched["BillCity"].ToString();
                        objClt.BillState = readerCltSched["BillState"].ToString();
                        objClt.BillZip = readerCltSched["BillZip"].ToString();
                        objClt.BillPhone = readerCltSched["BillPhone"].ToString();
                        objClt.Email = readerCltSched["Email"].ToString();

                        retCltList.Add(objClt);
                    }
                }

                return retCltList;
            });
        }

        /// <summary>
        /// Public entry that wraps the private variant in its own transaction.
        /// </summary>
        public void InsertUsersToClientsRecord(Guid UserID, Guid ClientID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                InsertUsersToClientsRecordP(UserID, ClientID, conn, trans);
            });
        }

        /// <summary>
        /// Takes the connection and transaction as arguments so a caller already holding them can
        /// add the record within its own unit of work.
        /// </summary>
        private void InsertUsersToClientsRecordP(Guid UserID, Guid ClientID, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand cmdDelete = new SqlCommand("InsertUsersToClientsRecord", conn, trans);

            cmdDelete.CommandType = CommandType.StoredProcedure;
            cmdDelete.CommandTimeout = CommandTimeOut;   // Set the command timeout because the procedure is somewhat unoptimized.

            cmdDelete.Parameters.AddWithValue("@UserID", UserID);
            cmdDelete.Parameters.AddWithValue("@ClientID", ClientID);

            cmdDelete.ExecuteNonQuery();
        }

        /// <summary>
        ///     Retrieve all the FENMEROCultures, including both standard and custom, sorted by LocaleID
        /// </summary>
        public override FENMEROCultureList GetLocalizations()
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                FENMEROCultureList fenmeroCultures = new FENMEROCultureList();

                using (SqlCommand cmd = new SqlCommand("dbo.GetLocalizations", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        // Columns are read by position: 0 is the locale ID, 1 the custom flag, 2
                        // the parent locale ID.
                        while (rdr.Read())
                        {
                            // Need to account for NULL values and return false from the DB as false (NULL != false)
                            bool isCustom = false;
                            int? parentLocaleID = null;

                            //LocaleId is guaranteed to be non-null as it is the key.  So don't worry about it.
                            if (!rdr.IsDBNull(1))
                                isCustom = Convert.ToBoolean(rdr.GetInt32(1));
                            if (!rdr.IsDBNull(2))
                                parentLocaleID = rdr.GetInt32(2);

                            fenmeroCultures.Add(new FENMEROCulture(rdr.GetInt32(0), isCustom, parentLocaleID));
                        }
                    }
                }

                return fenmeroCultures;
            });
        }

        /// <summary>
        /// True when the procedure returns at least one row; the row's contents are never examined,
        /// so even a row holding 0 counts as true.
        /// </summary>
        public override bool QuoteTaskHasAppointments(int taskID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                bool returnValue = false;                
                using (SqlCommand cmd = new SqlCommand("dbo.QuoteTaskHasAppointments", conn)
                {
                    CommandType = CommandType.StoredProcedure,                
                    CommandTimeout = CommandTimeOut,
                    Parameters = { 
                        {"@TaskID", SqlDbType.Int}
                    }
                })
                {
                    cmd.Parameters["@TaskID"].Value = taskID;

                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        returnValue = rdr.Read();
                    }
                }                

                return returnValue;                
            });
        }

        /// <summary>
        ///     Gets the CompanyLicensing SalesRepID by the SalesRepCode
        /// </summary>
        /// <param name="SalesRepCode"></param>
        /// <returns>Success - The Guid of the SalesRepCode -or- Failure Guid.Empty (read: Guid was not initialized)</returns>
        public override Guid GetSalesRepID(string SalesRepCode)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                Guid OutputGuid = Guid.Empty;   //Failure Value
                SqlCommand cmdLoad = new SqlCommand("GetSalesRepID", conn)
                                     {
                                         CommandType = CommandType.StoredProcedure
                                     };
                // Only the first row is read; a missing row or NULL SalesRepID leaves Guid.Empty.
                cmdLoad.Parameters.AddWithValue("SalesRepCode", SalesRepCode);

                using (SqlDataReader readerRep = cmdLoad.ExecuteReader())
                {
                    if (readerRep.Read())
                    {
                        if (readerRep["SalesRepID"] != System.DBNull.Value)
                        {
                            OutputGuid = new Guid(readerRep["SalesRepID"].ToString());
                        }
                    }
                }

                return OutputGuid;
            });
        }

        /// <summary>
        /// Gives the sales-rep name and ID linked to a user, using the same local-then-copy pattern
        /// as GetClientRetentionDefaults because out parameters cannot be set inside the delegate.
        /// </summary>
        public void GetSalesRepInfoForUser(Guid UserID, out string SalesRepName, out Guid SalesRepID)
        {
            string SalesRepNametemp = string.Empty;
            Guid SalesRepIDtemp = Guid.Empty;
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                SalesRepIDtemp = Guid.Empty;
                SalesRepNametemp = string.Empty;
                string sSQLText = "SELECT SalesRepID, RepName FROM SalesRep WHERE UserID = @UserID";

                using (SqlCommand cmdLoad = new SqlCommand(sSQLText, conn))
                {
                    cmdLoad.Parameters.AddWithValue("@UserID", UserID);

                    using (SqlDataReader reader = cmdLoad.ExecuteReader())
                    {
                        // Only the first matching row is used; with no row, the outputs are
                        // string.Empty and Guid.Empty.
                        if (reader.Read())
                        {
                            if (reader["SalesRepID"] != System.DBNull.Value)
                            {
                                SalesRepIDtemp = new Guid(reader["SalesRepID"].ToString());
                            }

                            if (reader["RepName"] != System.DBNull.Value)
                            {
                                SalesRepNametemp = reader["RepName"].ToString();
                            }
                        }
                    }
                }
            });
            SalesRepName = SalesRepNametemp;
            SalesRepID = SalesRepIDtemp;
        }

        /// <summary>
        /// Loops through the result set column names and puts them into a 
        /// dictionary with just the column names being the key and a boolean.
        /// True means the Reader has the column.
        /// </summary>
        /// <param name="reader"></param>
        private Dictionary<string, bool> GetColumnNamesFromDataReader(SqlDataReader reader)
        {
            Dictionary<string, bool> ColumnInfo = new Dictionary<string, bool>();

            foreach (DataRow rw in reader.GetSchemaTable().Rows)
            {
                // Null or DBNull names are skipped, and a repeated column name keeps only its
                // first entry instead of making Add throw. Keys use the default case-sensitive
                // string comparer.
                if ((rw["ColumnName"] != null) && (rw["ColumnName"] != System.DBNull.Value) && (ColumnInfo.ContainsKey((string)rw["ColumnName"]) == false))
                {
                    ColumnInfo.Add((string)rw["ColumnName"], true);
                }
            }

            return ColumnInfo;
        }

        /// <summary>
        /// Runs the numbering procedure inside a transaction and returns its scalar as text.
        /// </summary>
        public override string GetNextChildQuoteNumber(Guid gQuoteID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction tran)
            {
                string nextchild = string.Empty;
                using (SqlCommand cmd = new SqlCommand("dbo.GetNextChildQuoteNumber", conn, tran))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@QuoteID", gQuoteID);
                    // Convert.ToString turns a null or DBNull scalar into an empty string, so no
                    // result yields "" rather than null.
                    nextchild = Convert.ToString(cmd.ExecuteScalar());
                }
                return nextchild;
            });
        }

        public override void UpdateTerminalServerLoginFlag(Guid userID, bool terminalLogin)
        {
            // The SQL text is built once and reused by each run of the delegate.
            string sSQLText = "UPDATE Users SET LastLoginTerminalServer = @LastLoginTerminalServer" +
                             " WHERE UserID = @UserID";

            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                SqlCommand cmdUpdate = new SqlCommand(sSQLText, conn, trans);
                cmdUpdate.CommandType = CommandType.Text;
                // The bool is sent as 1 or 0.
                cmdUpdate.Parameters.AddWithValue("@LastLoginTerminalServer", terminalLogin ? 1 : 0);
                cmdUpdate.Parameters.AddWithValue("@UserID", userID);
                cmdUpdate.ExecuteNonQuery();
            });
        }

        public override DeferredConversionDataList GetDeferredConversionData()
        {
            // A non-null cached list is returned at once without touching the database; otherwise
            // the connection-taking overload does the load inside a transaction.
            if (m_lDeferredConversionData != null)
            {
                return m_lDeferredConversionData;
            }
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                return GetDeferredConversionData(conn, trans);
            });
        }
    }
}
