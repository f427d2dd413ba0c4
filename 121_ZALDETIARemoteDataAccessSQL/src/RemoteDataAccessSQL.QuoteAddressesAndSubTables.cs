using System;
using System.Collections;
using System.Data;
using ZALDETIA.RemoteDataAccessSQL;
using System.Data.SqlClient;
using System.Web;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// RemoteDataAccessSQL serves as an object to handle all database
    /// interactions (i.e. SELECT INSERT UPDATE ...) for the PreRIP
    /// System to prevent direct exposure of the database to the calling
    /// components.  It does this by creating a layer of abstractness that
    /// disassociates the callers from the underlying database schema.
    /// This also allows the demand on each of the servers as necessary on
    /// a per call basis.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Support Functions
        /// <summary>
        /// Removes every flag message row for the quote inside the caller's transaction, so it
        /// rolls back with that transaction.
        /// </summary>
        private void DeleteQuoteFlagMessage(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM QuoteFlagMessage where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes all order acknowledgement rows for the quote inside the caller's transaction.
        /// </summary>
        private void DeleteQuoteOrderAck(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM QuoteOrderAck where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes all shipping address rows for the quote inside the caller's transaction.
        /// </summary>
        private void DeleteQuoteQuoteShippingAddress(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM QuoteShippingAddress where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes every extra total-line pair for the quote. Run this before
        /// SaveQuoteTotalLinePKAttributes, because that method only inserts.
        /// </summary>
        private void DeleteQuoteTotalLinePKAttributes(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM QuotesToTotalExtraFields where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes every extra total-line pair for the test. Run this before
        /// SavePKTestTotalLinePKAttributes, because that method only inserts.
        /// </summary>
        private void DeletePKTestTotalLinePKAttributes(int pkTestID, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM PKTestToTotalExtraFields where PKTestID = @PKTestID", conn, trans);
            SqlParameter param = new SqlParameter("@PKTestID", SqlDbType.Int);
            param.Value = pkTestID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes the customer project rows for the quote inside the caller's transaction.
        /// </summary>
        private void DeleteQuoteCustomerProjectInfo(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM CustomerProjectInformation where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes the special order unit rows for the quote inside the caller's transaction.
        /// </summary>
        private void DeleteQuoteSpecialOrderUnit(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmdDel = new SqlCommand("delete FROM QuoteSpecialOrderUnit where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdDel.Parameters.Add(param);
            cmdDel.ExecuteNonQuery();
        }
        #endregion

        #region Quote

        public override void SaveQuoteOrderAck(string orderAck, Guid quoteID)
        {
            // Each call runs in its own transaction through the retry helper, so the whole save
            // can run more than once and has to be repeatable.
            m_oRetry.ExecuteWithRetry((conn, trans) => SaveQuoteOrderAck(orderAck, quoteID, conn, trans));
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the quote order ack passing the transaction on to the Sql statements.
        /// This is the specialized function that takes the order ack object as a string.
        /// </summary>
        /// <param name="orderAck"></param>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteOrderAck(string orderAck, Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            var cmdInsert = new SqlCommand("dbo.SaveQuoteOrderAck", pplusConn, trans);
            cmdInsert.CommandType = CommandType.StoredProcedure;
            cmdInsert.Parameters.AddWithValue("@QuoteID", quoteID);
            // The order acknowledgement is stored compressed; readers have to unzip the column
            // value.
            cmdInsert.Parameters.AddWithValue("@OrderAckComp", Zip.ZipData(orderAck));

            cmdInsert.ExecuteNonQuery();
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the quote flag message passing the transaction on to the Sql statements.
        /// This is the specialized function that takes the flag message object as a string.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteFlagMessage(string message, Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            DataSet ds;
            DataRow dr;
            bool editRow = false;

            SqlCommand cmdSel = new SqlCommand("Select ID, QuoteID, FlagMessageComp from QuoteFlagMessage where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdSel.Parameters.Add(param);
            cmdSel.CommandTimeout = CommandTimeOut;
            cmdSel.CommandType = CommandType.Text;

            SqlDataAdapter da = new SqlDataAdapter(cmdSel);
            ds = new DataSet();

            SqlCommandBuilder cb = new SqlCommandBuilder(da);
            // AddWithKey loads the primary key so the command builder can generate the UPDATE and
            // DELETE commands for an existing row.
            da.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

            da.Fill(ds, "QuoteFlagMessage");

            // Only the first row is edited when a quote already has one; any further rows for the
            // same quote are left untouched.
            if (ds.Tables[0].Rows.Count > 0)
            {
                editRow = true;
                dr = ds.Tables[0].Rows[0];
            }
            else
            {
                dr = ds.Tables[0].NewRow();
                dr["QuoteID"] = quoteID;
                editRow = false;
            }

            dr["FlagMessageComp"] = Zip.ZipData(message);

            // A new row has to be added to the table before Update, or the adapter has nothing to
            // insert.
            if (!editRow)
            {
                ds.Tables[0].Rows.Add(dr);
            }

            // Update issues an UPDATE for an edited row and an INSERT for a new one, both under
            // the caller's transaction.
            da.Update(ds, "QuoteFlagMessage");
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the quote opportunity passing the transaction on to the Sql statements.
        /// This is the specialized function that takes the opportunity object as a string.
        /// </summary>
        /// <param name="opportunity"></param>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="accountStatus"></param>
        /// <param name="opportunityID"></param>
        /// <param name="trans"></param>
        private void SaveQuoteOpportunity(string opportunity, Guid quoteID, SqlConnection pplusConn, string accountStatus, string opportunityID, SqlTransaction trans)
        {
            DataSet ds;
            DataRow dr;
            bool editRow = false;

            SqlCommand cmdSel = new SqlCommand("Select ID, QuoteID, OpportunityComp, AccountStatus, QuoteLinkDate from QuoteOpportunities where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdSel.Parameters.Add(param);
            cmdSel.CommandTimeout = CommandTimeOut;
            cmdSel.CommandType = CommandType.Text;

            SqlDataAdapter da = new SqlDataAdapter(cmdSel);
            ds = new DataSet();

            SqlCommandBuilder cb = new SqlCommandBuilder(da);
            // AddWithKey is needed so the builder can generate the UPDATE for an existing row.
            da.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

            da.Fill(ds, "QuoteOpportunities");

            // BUILD OPPORTUNITY OBJECT
            Opportunity dbOppObj = new Opportunity();

            if (ds.Tables[0].Rows.Count > 0)
            {
                editRow = true;
                dr = ds.Tables[0].Rows[0];

                // The stored opportunity is decompressed and deserialized only so its ID can be
                // compared with the incoming one below; for a new row the object stays default.
                dbOppObj.LoadSerialization(Zip.UnZipData((byte[])dr["OpportunityComp"]));
            }
            else
            {
                dr = ds.Tables[0].NewRow();
                dr["QuoteID"] = quoteID;
                editRow = false;
            }

            // Record date change if opp is changing
            if (dbOppObj.ID != opportunityID)
            {
                // Local server time, not UTC.
                dr["QuoteLinkDate"] = DateTime.Now;
            }

            // The payload and account status are overwritten on every save, whether or not the ID
            // changed.
            dr["OpportunityComp"] = Zip.ZipData(opportunity);
            dr["AccountStatus"] = accountStatus;

            if (!editRow)
            {
                ds.Tables[0].Rows.Add(dr);
            }

            da.Update(ds, "QuoteOpportunities");
        }

        public override void SaveQuoteCertification(string certification, Guid quoteID)
        {
            // Runs under the retry helper, so the stored procedure may be executed more than once
            // for one call.
            m_oRetry.ExecuteWithRetry((conn, trans) => SaveQuoteCertification(certification, quoteID, conn, trans));
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the quote certification passing the transaction on to the Sql statements.
        /// This is the specialized function that takes the certification object as a string.
        /// </summary>
        /// <param name="certification"></param>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteCertification(string certification, Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            var cmdInsert = new SqlCommand("dbo.SaveQuoteCertification", pplusConn, trans);
            cmdInsert.CommandType = CommandType.StoredProcedure;
            cmdInsert.Parameters.AddWithValue("@QuoteID", quoteID);
            // The certification is stored compressed; readers have to unzip it.
            cmdInsert.Parameters.AddWithValue("@CertificationComp", Zip.ZipData(certification));

            cmdInsert.ExecuteNonQuery();
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the quote additional fields passing the transaction on to the Sql statements.
        /// This is the specialized function that takes the additional fields object as a string.
        /// </summary>
        /// <param name="additionalFields"></param>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteAdditionalFields(string additionalFields, Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            DataSet ds;
            DataRow dr;
            bool editRow = false;

            SqlCommand cmdSel = new SqlCommand("Select ID, QuoteID, AdditionalFieldsComp from QuoteAdditionalFields where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = quoteID;
            cmdSel.Parameters.Add(param);
            cmdSel.CommandTimeout = CommandTimeOut;
            cmdSel.CommandType = CommandType.Text;

            SqlDataAdapter da = new SqlDataAdapter(cmdSel);
            ds = new DataSet();

            SqlCommandBuilder cb = new SqlCommandBuilder(da);
            // AddWithKey is needed so the builder can generate the UPDATE for an existing row.
            da.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

            da.Fill(ds, "QuoteAdditionalFields");

            // Upsert of one row per quote: the first matching row is overwritten, otherwise a new
            // row is inserted.
            if (ds.Tables[0].Rows.Count > 0)
            {
                editRow = true;
                dr = ds.Tables[0].Rows[0];
            }
            else
            {
                dr = ds.Tables[0].NewRow();
                dr["QuoteID"] = quoteID;
                editRow = false;
            }

            dr["AdditionalFieldsComp"] = Zip.ZipData(additionalFields);

            if (!editRow)
            {
                ds.Tables[0].Rows.Add(dr);
            }

            da.Update(ds, "QuoteAdditionalFields");
        }

        /// <summary>
        /// Load QuoteShippingInfo object.
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="fenmeroConn"></param>
        /// <returns></returns>
        private QuoteShippingInfo LoadQuoteShippingAddress(Guid quoteID, SqlConnection fenmeroConn)
        {
            var info = new QuoteShippingInfo();

            // This runs without a transaction, so it only sees committed data unless the
            // connection is already enlisted.
            using (var cmdSel = new SqlCommand("dbo.LoadQuoteShippingAddress", fenmeroConn))
            {
                cmdSel.CommandTimeout = CommandTimeOut;
                cmdSel.CommandType = CommandType.StoredProcedure;
                cmdSel.Parameters.AddWithValue("@QuoteID", quoteID);

                using (var reader = cmdSel.ExecuteReader())
                {
                    // Only the first row is read. When no row exists, an empty info object is
                    // returned rather than null.
                    if (reader.Read())
                    {
                        LoadCommonAddressInfo(reader, info);

                        // Each column is copied only when it is not DBNull, so fields stay at
                        // their default when the database holds NULL.
                        if (reader["CustomField1"] != DBNull.Value)
                        {
                            info.CustomField1 = Convert.ToString(reader["CustomField1"]);
                        }
                        if (reader["CustomField2"] != DBNull.Value)
                        {
                            info.CustomField2 = Convert.ToString(reader["CustomField2"]);
                        }
                        if (reader["CustomField3"] != DBNull.Value)
                        {
                            info.CustomField3 = Convert.ToString(reader["CustomField3"]);
                        }
                        if (reader["AddressOverride"] != DBNull.Value)
                        {
                            info.AddressOverride = Convert.ToBoolean(reader["AddressOverride"]);
                        }
                        if (reader["ClientShippingRecordID"] != DBNull.Value)
                        {
                            // A direct cast is used here, so the column has to hold a
                            // uniqueidentifier.
                            info.ClientShippingRecordID = (Guid)reader["ClientShippingRecordID"];
                        }
                        if (reader["Lot"] != DBNull.Value)
                        {
                            info.Lot = Convert.ToString(reader["Lot"]);
                        }
                    }
                }
            }

            return info;
        }

        /// <summary>
        /// Load QuoteBillingInfo object.
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="fenmeroConn"></param>
        /// <returns></returns>
        private QuoteBillingInfo LoadQuoteBillingAddress(Guid quoteID, SqlConnection fenmeroConn)
        {
            var info = new QuoteBillingInfo();

            // SELECT * means every column read below must exist in the table, or the indexer
            // throws.
            using (var cmdSel = new SqlCommand("SELECT * FROM dbo.QuoteBillingAddress " +
                                                "WHERE QuoteID = @QuoteID", fenmeroConn))
            {
                cmdSel.CommandTimeout = CommandTimeOut;
                cmdSel.Parameters.AddWithValue("@QuoteID", quoteID);

                using (var reader = cmdSel.ExecuteReader())
                {
                    // Only the first row is read. When no row exists, an empty billing object is
                    // returned.
                    if (reader.Read())
                    {
                        LoadCommonAddressInfo(reader, info);

                        if (reader["CustomField1"] != DBNull.Value)
                        {
                            info.CustomField1 = Convert.ToString(reader["CustomField1"]);
                        }
                        if (reader["CustomField2"] != DBNull.Value)
                        {
                            info.CustomField2 = Convert.ToString(reader["CustomField2"]);
                        }
                        if (reader["CustomField3"] != DBNull.Value)
                        {
                            info.CustomField3 = Convert.ToString(reader["CustomField3"]);
                        }
                        if (reader["AddressOverride"] != DBNull.Value)
                        {
                            info.AddressOverride = Convert.ToBoolean(reader["AddressOverride"]);
                        }
                        if (reader["Instructions"] != DBNull.Value)
                        {
                            info.Instructions = Convert.ToString(reader["Instructions"]);
                        }
                        if (reader["IntegrationID"] != DBNull.Value)
                        {
                            info.IntegrationID = Convert.ToString(reader["IntegrationID"]);
                        }
                    }
                }
            }

            return info;
        }

        /// <summary>
        /// Loads common address info from data reader into addressInfo.
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="addressInfo"></param>
        private void LoadCommonAddressInfo(SqlDataReader reader, AddressInfo addressInfo)
        {
            // NULL columns leave the matching property as it was. Every named column has to be
            // present in the result set, or the reader throws.
            if (reader["Name"] != DBNull.Value)
            {
                addressInfo.Name = Convert.ToString(reader["Name"]);
            }
            if (reader["Address1"] != DBNull.Value)
            {
                addressInfo.Address1 = Convert.ToString(reader["Address1"]);
            }
            if (reader["Address2"] != DBNull.Value)
            {
                addressInfo.Address2 = Convert.ToString(reader["Address2"]);
            }
            if (reader["Address3"] != DBNull.Value)
            {
                addressInfo.Address3 = Convert.ToString(reader["Address3"]);
            }
            if (reader["City"] != DBNull.Value)
            {
                addressInfo.City = Convert.ToString(reader["City"]);
            }
            if (reader["State"] != DBNull.Value)
            {
                addressInfo.State = Convert.ToString(reader["State"]);
            }
            if (reader["PostalCode"] != DBNull.Value)
            {
                addressInfo.PostalCode = Convert.ToString(reader["PostalCode"]);
            }
            if (reader["Country"] != DBNull.Value)
            {
                addressInfo.Country = Convert.ToString(reader["Country"]);
            }
            if (reader["County"] != DBNull.Value)
            {
                addressInfo.County = Convert.ToString(reader["County"]);
            }
            if (reader["Phone"] != DBNull.Value)
            {
                addressInfo.Phone = Convert.ToString(reader["Phone"]);
            }
            if (reader["MobilePhone"] != DBNull.Value)
            {
                addressInfo.MobilePhone = Convert.ToString(reader["MobilePhone"]);
            }
            if (reader["Fax"] != DBNull.Value)
            {
                addressInfo.Fax = Convert.ToString(reader["Fax"]);
            }
            if (reader["Email"] != DBNull.Value)
            {
                addressInfo.Email = Convert.ToString(reader["Email"]);
            }
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the quote total line extra data passing the transaction on to the Sql statements.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteTotalLinePKAttributes(clsQuotation quote, Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // The "where 1 = 0" filter returns no rows but still gives the adapter the table
            // schema, so every row added below is new and Update only inserts. Rows already stored
            // for this quote are never read here, so calling this twice without first deleting
            // them adds the same pairs again.
            SqlCommand cmdSel = new SqlCommand("Select * from QuotesToTotalExtraFields where 1 = 0", pplusConn, trans);
            cmdSel.CommandTimeout = CommandTimeOut;
            cmdSel.CommandType = CommandType.Text;

            SqlDataAdapter da = new SqlDataAdapter(cmdSel);
            DataSet ds = new DataSet();
            DataRow dr;
            bool editeRow = false;

            SqlCommandBuilder cb = new SqlCommandBuilder(da);

            da.Fill(ds, "QuotesToTotalExtraFields");
            // Because of the empty select this count is always zero, so the flag is always set and
            // the insert command is always built before Update.
            if (ds.Tables[0].Rows.Count == 0)
            {
                editeRow = true;
            }

            // Pairs whose name or value is null or empty are skipped; no row is written for them.
            // A list of three pairs where one has an empty value stores two rows.
            foreach (clsNameValue lineItem in ((ArrayList)quote.LinePKAttributes))
            {
                if (!string.IsNullOrEmpty(lineItem.Name) && !string.IsNullOrEmpty(lineItem.Value))
                {
                    dr = ds.Tables[0].NewRow();
                    dr["QuoteID"] = quoteID;
                    dr["Name"] = lineItem.Name;
                    dr["Value"] = lineItem.Value;
                    ds.Tables[0].Rows.Add(dr);
                }
            }

            // When no pair survives the filter, Update is not called and nothing is written.
            if (ds.Tables[0].Rows.Count > 0)
            {
                if (editeRow)
                {
                    // Asking the builder for the insert command up front makes it read the table
                    // schema through the select command, which carries the caller's transaction.
                    cb.GetInsertCommand();
                }

                da.Update(ds, "QuotesToTotalExtraFields");
            }
        }

        /// <summary>
        /// This signature is required because it needs to share the transaction from the calling method.
        /// It calles the central function to save the pk test total line extra data passing the transaction on to the Sql statements.
        /// </summary>
        /// <param name="pkTest"></param>
        /// <param name="pkTestID"></param>
        /// <param name="conn"></param>
        /// <param name="trans"></param>
        private void SavePKTestTotalLinePKAttributes(PKTest pkTest, int pkTestID, SqlConnection conn, SqlTransaction trans)
        {
            // Same pattern as the quote version: the empty select gives the schema only, so Update
            // only inserts and existing rows for this test are left in place.
            SqlCommand cmdCurrentSelect = new SqlCommand("Select * from PKTestToTotalExtraFields where 1 = 0", conn, trans);
            cmdCurrentSelect.CommandTimeout = CommandTimeOut;
            cmdCurrentSelect.CommandType = CommandType.Text;

            SqlDataAdapter da = new SqlDataAdapter(cmdCurrentSelect);
            DataSet ds = new DataSet();
            DataRow dr;
            bool isInsert = false;

            SqlCommandBuilder cb = new SqlCommandBuilder(da);

            da.Fill(ds, "PKTestToTotalExtraFields");
            if (ds.Tables[0].Rows.Count == 0)
            {
                isInsert = true;
            }

            // Pairs with a null or empty name or value are skipped.
            foreach (clsNameValue lineItem in ((ArrayList)pkTest.LinePKAttributes))
            {
                if (!string.IsNullOrEmpty(lineItem.Name) && !string.IsNullOrEmpty(lineItem.Value))
                {
                    dr = ds.Tables[0].NewRow();
                    dr["PKTestID"] = pkTestID;
                    dr["Name"] = lineItem.Name;
                    dr["Value"] = lineItem.Value;
                    ds.Tables[0].Rows.Add(dr);
                }
            }

            // No rows means no round trip to the database.
            if (ds.Tables[0].Rows.Count > 0)
            {
                if (isInsert)
                {
                    cb.GetInsertCommand();
                }

                da.Update(ds, "PKTestToTotalExtraFields");
            }
        }
        #endregion
    }
}
