/*
 * Reads and writes quote and line-item data on SQL Server: EDI strings, managed accessories at
 * quote and line level, line discounts, warranty line details, quote-to-user-and-machine links,
 * quote numbers, promotion names, invoice report choices, currencies, and the database side of
 * cancelling a line. Public overrides run their work inside a delegate passed to m_oRetry or
 * m_oRetryNoEnlist, which supplies the connection and sometimes a transaction. Private helpers
 * take the caller's connection and transaction, so their writes belong to the caller's unit of
 * work. Quote-wide loaders first read every row for the quote into a list and close the reader,
 * then attach the values to line items through childLineMapping, keyed by LineItemID. Saves of
 * accessories and discounts delete the existing rows and insert the current set in the same
 * transaction.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Text;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using System.Web.Hosting;
using System.Web;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Data.Common;
using System.Linq;
using ZALDETIA.CommonLibrary.Inventory;
using Newtonsoft.Json;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region LineItem EDIString

        /// <summary>
        /// Loads the EDI strings for every line item in a quote with one query, rather than one
        /// query per line. Results go into a list first, so the reader is closed before any line
        /// item object is touched.
        /// </summary>
        private void LoadQuoteEDIString(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, string>> lineItemEdiStringList = null;
            using (SqlCommand command = conn.CreateCommand())
            {
                // The joins reach QuoteID through LineItems to LineItemMaster, because
                // LineItemEDIStrings only stores LineItemID.
                command.CommandText = "SELECT LIEDIS.LineItemID,LIEDIS.EDIString FROM LineItemEDIStrings LIEDIS INNER JOIN LineItems LI ON LIEDIS.LineItemID = LI.LineItemID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                command.Parameters.AddWithValue("@QuoteID", QuoteID);
                lineItemEdiStringList = new List<Tuple<Guid, string>>();
                using (SqlDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid lineItemID = (Guid)reader["LineItemID"];
                        object o = reader["EDIString"];
                        // A NULL EDIString becomes an empty string, so every matched line item
                        // gets a non-null value.
                        string editString = (o == DBNull.Value) ? string.Empty : o.ToString();
                        lineItemEdiStringList.Add(new Tuple<Guid, string>(lineItemID, editString));
                    }
                }
            }

            // Rows whose LineItemID is not a key in childLineMapping are dropped without error.
            foreach (Tuple<Guid, string> pair in lineItemEdiStringList)
            {
                LineItemMetaData info;
                if (childLineMapping.TryGetValue(pair.Item1, out info))
                {
                    info.LineItemObject.EDIString = pair.Item2;
                }
            }
        }

        /// <summary>
        /// Reads one line item's EDI string through the LoadLineItemEDIString procedure on the
        /// caller's connection, with no transaction. If several rows come back, the last non-NULL
        /// value wins. With no rows, or only NULL values, the result is an empty string.
        /// </summary>
        private string LoadEDIString(Guid lineItemID, SqlConnection connection)
        {
            string sEDIstring = string.Empty;
            using (SqlCommand myTempCommand = new SqlCommand("LoadLineItemEDIString", connection))
            {
                myTempCommand.CommandType = CommandType.StoredProcedure;
                myTempCommand.Parameters.AddWithValue("@LineItemID", lineItemID);

                using (SqlDataReader myReader = myTempCommand.ExecuteReader())
                {
                    while (myReader.Read())
                    {
                        if (myReader["EDIString"] != DBNull.Value)
                        {
                            sEDIstring = (string)myReader["EDIString"].ToString();
                        }
                    }

                    myReader.Close();
                }
            }
            return sEDIstring;
        }

        #endregion

        #region IDataAccess Members


        /// <summary>
        /// Builds one QuoteWarrantyLineItemInfo per row returned by GetAllLinesForWarrantyInfo. A
        /// column is assigned only when it is not NULL, so NULL columns leave the object's default
        /// value. The direct casts require the columns to come back as int, Guid or string exactly,
        /// or an InvalidCastException is thrown.
        /// </summary>
        public override QuoteWarrantyLineItemInfoList GetAllLinesForWarrantyInfo(Guid quoteID)
        {
            return m_oRetry.ExecuteWithRetry<QuoteWarrantyLineItemInfoList>(delegate(SqlConnection conn)
            {
                QuoteWarrantyLineItemInfoList retVal = new QuoteWarrantyLineItemInfoList();

                using (SqlCommand myCommand = new SqlCommand("GetAllLinesForWarrantyInfo", conn))
                {
                    myCommand.CommandType = CommandType.StoredProcedure;
                    myCommand.Parameters.AddWithValue("@QuoteID", quoteID);

                    using (SqlDataReader myReader = myCommand.ExecuteReader())
                    {
                        while (myReader.Read())
                        {
                            QuoteWarrantyLineItemInfo info = new QuoteWarrantyLineItemInfo();
                            if (myReader["LineNumber"] != DBNull.Value)
                            {
                                info.LineNumber = (int)myReader["LineNumber"];
                            }

                            if (myReader["LineItemID"] != DBNull.Value)
                            {
                                info.LineItemID = (Guid)myReader["LineItemID"];
                            }

                            if (myReader["LIMItemID"] != DBNull.Value)
                            {
                                info.LIMItemID = (Int32)myReader["LIMItemID"];
                            }

                            if (myReader["LIMLineNumber"] != DBNull.Value)
                            {
                                info.LIMLineNumber = (Int32)myReader["LIMLineNumber"];
                            }

                            if (myReader["Description"] != DBNull.Value)
                            {
                                info.Description = (string)myReader["Description"];
                            }

                            if (myReader["Series"] != DBNull.Value)
                            {
                                info.Series = (string)myReader["Series"];
                            }

                            if (myReader["Category1"] != DBNull.Value)
                            {
                                info.Category1 = (string)myReader["Category1"];
                            }

                            // The Field7 and Field8 columns are mapped to the ExtraField7 and
                            // ExtraField8 properties.
                            if (myReader["Field7"] != DBNull.Value)
                            {
                                info.ExtraField7 = (string)myReader["Field7"];
                            }

                            if (myReader["Field8"] != DBNull.Value)
                            {
                                info.ExtraField8 = (string)myReader["Field8"];
                            }
                            if (myReader["LineItemMasterID"] != DBNull.Value)
                            {
                                info.LineItemMasterID = (Guid)myReader["LineItemMasterID"];
                            }
                            if (myReader["ReorderFlag"] != DBNull.Value)
                            {
                                // Convert.ToBoolean accepts a bit column as well as a numeric one,
                                // unlike the direct casts above.
                                info.ReorderFlag = Convert.ToBoolean(myReader["ReorderFlag"]);
                            }
                            retVal.Add(info);
                        }
                    }
                }
                return retVal;
            });
        }
        #region Managed Accessories

        /// <summary>
        /// Replaces all managed accessory rows for a quote, but only when the quote is flagged
        /// dirty; otherwise it returns without touching the database. The flag is cleared before
        /// any write. Both the delete and the insert run in the caller's transaction.
        /// </summary>
        private void SaveQuoteAccessoriesManaged(clsQuotation Quote, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (!Quote.ManagedAccessoriesDirty)
            {
                return;
            }
            Quote.ManagedAccessoriesDirty = false;
            // The delete statement comes from ManagedAccessory.DeleteCommandString and is bound by
            // the @QuoteID parameter added below.
            SqlCommand command = new SqlCommand(ManagedAccessory.DeleteCommandString(), pplusConn, trans);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = Quote.QuotationID;
            command.Parameters.Add(param);
            command.ExecuteNonQuery();
            
            // With an empty list the quote simply ends with no accessory rows after the delete.
            if (Quote.ManagedAccessories.Count > 0)
            {
                SqlCommand myCommand = new SqlCommand(ManagedAccessory.CommandString(true), pplusConn, trans);
                param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                param.Value = Quote.QuotationID;
                myCommand.Parameters.Add(param);
                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.CommandType = CommandType.Text;

                // Fill gives the DataSet the table schema that NewRow needs, and AddWithKey
                // includes key information. SqlCommandBuilder can then generate the INSERT that
                // Update issues for the added rows.
                SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                DataSet ds = new DataSet();

                // The builder is never referenced again, but constructing it ties it to myAdapter
                // so the adapter gets generated commands.
                SqlCommandBuilder sb = new SqlCommandBuilder(myAdapter);
                myAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                myAdapter.Fill(ds, "QuotesAccessoryManagement");

                foreach (ManagedAccessory oManagItem in Quote.ManagedAccessories)
                {
                    DataRow r = ds.Tables[0].NewRow();
                    // FillQuoteDataRow copies the accessory's own fields into the row. QuoteID is
                    // then set from the quote so every row belongs to it.
                    oManagItem.FillQuoteDataRow(ref r);
                    r["QuoteID"] = Quote.QuotationID;
                    ds.Tables[0].Rows.Add(r);
                }

                // Update sends an insert for each row in the Added state, using the adapter's
                // command, which runs on pplusConn inside trans.
                myAdapter.Update(ds, "QuotesAccessoryManagement");
            }
        }
        #endregion

        #region Master Quote Info


        /// <summary>
        /// Links a quote to a machine and a user through AddQuoteToUserAndMachine, inside a
        /// transaction supplied by m_oRetry.
        /// </summary>
        public override void AddQuoteToUserAndMachine(Guid quoteID, DateTime quoteLastModified, Guid machineID, Guid userID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand myCommand = CreateCommand(conn, "AddQuoteToUserAndMachine", CommandType.StoredProcedure, trans))
                {
                    myCommand.Parameters.AddWithValue("@QuoteID", quoteID);
                    myCommand.Parameters.AddWithValue("@MachineID", machineID);
                    myCommand.Parameters.AddWithValue("@UserID", userID);
                    // DateTime.MinValue means "no date". In that case the @QuoteLastModified
                    // parameter is not sent at all.
                    if (quoteLastModified != DateTime.MinValue)
                    {
                        myCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
                    }
                    try
                    {
                        myCommand.ExecuteNonQuery();
                    }
                    catch (SqlException e)
                    {
                        // On a first SQL error 2627, the same command with the same parameters is
                        // run once more. A 2627 on that second run is ignored. Any other error
                        // number, on either run, is rethrown with throw so the original stack is
                        // kept.
                        if (e.Number == 2627)
                        {
                            // Key already exists, updated quote date
                            try
                            {
                                myCommand.ExecuteNonQuery();
                            }
                            catch (SqlException e1)
                            {
                                if (e1.Number != 2627)
                                {
                                    throw;
                                }
                            }
                        }
                        else
                        {
                            throw;
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Fetches the next quote number from getNextQuoteNumber through ExecuteScalar, which reads
        /// the first column of the first row. No row (null) or a NULL value both give an empty
        /// string. Any other value is turned into text with ToString, so a numeric 1005 becomes
        /// "1005".
        /// </summary>
        public string GetNextQuoteNumber()
        {
            return m_oRetry.ExecuteWithRetry<string>(delegate(SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand command = new SqlCommand("getNextQuoteNumber", conn, trans))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;

                    object retval = command.ExecuteScalar();

                    if (retval != null && retval != DBNull.Value)
                    {
                        return retval.ToString();
                    }
                }
                return string.Empty;
            });
        }
        #endregion

        #region LineItem

        /// <summary>
        /// Returns the integer LineItemIDInt for a line item, but only once the
        /// CheckpointZeroThousandth deferred conversion reports as completed; before that it
        /// returns null. Precondition: the LineItems row must exist and its LineItemIDInt must be
        /// non-NULL. The column is read right after Read() without checking its result, and
        /// Convert.ToInt64 throws on DBNull.
        /// </summary>
        private Int64? GetLineItemIDInt(Guid lineItemID, SqlConnection conn, SqlTransaction trans)
        {
            Int64? lineItemIdInt = null;
            if (HasDeferredConversionCompleted(DeferredConversion.CheckpointZeroThousandth, conn, trans))
            {
                using (SqlCommand command = new SqlCommand("SELECT LineItemIDInt FROM LineItems WHERE LineItemID = @LineItemID", conn, trans))
                {
                    command.CommandType = CommandType.Text;
                    command.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier).Value = lineItemID;
                    using (SqlDataReader myReader = command.ExecuteReader())
                    {
                        myReader.Read();
                        lineItemIdInt = Convert.ToInt64(myReader["LineItemIDInt"]);
                    }
                }
            }
            return lineItemIdInt;
        }

        /// <summary>
        /// Runs two procedures in the caller's transaction, in this order. ReOrderDataToInventory
        /// is called with the cancel-line transaction source, then UpdateManufacturingStatus sets
        /// the status to Canceled. The in-memory ManufacturingStatus is changed only after both
        /// calls succeed, so the object matches the database.
        /// </summary>
        private void UpdateInventoryAndStatusForCanceledLine(clsLineItem lineItem, SqlConnection cpConn, SqlTransaction trans)
        {
            // The inventory return and status change apply only in a Calnovio environment;
            // elsewhere the line item is left untouched.
            if (ApplicationDatabaseSchema.IsCalnovioEnvironment(cpConn, ref m_IsCalnovioEnvironment, trans))
            {
                using (SqlCommand command = new SqlCommand("ReOrderDataToInventory", cpConn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    CreateParams(command, "@LineItemID", SqlDbType.UniqueIdentifier, lineItem.LineItemID);
                    CreateParams(command, "@TransactionSource", SqlDbType.Int, TransactionSourceConstant.Model.CancelLine);
                    command.ExecuteNonQuery();
                }

                using (SqlCommand command = new SqlCommand("UpdateManufacturingStatus", cpConn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    CreateParams(command, "@LineItemID", SqlDbType.UniqueIdentifier, lineItem.LineItemID);
                    CreateParams(command, "@ManufacturingStatus", SqlDbType.Int, (int)ManufacturingStatus.Canceled);
                    command.ExecuteNonQuery();
                }

                lineItem.ManufacturingStatus = (int)ManufacturingStatus.Canceled;
            }
        }

        /// <summary>
        /// Asks CanResetReturnLimOnSourceLIM whether the source line item master's return marker
        /// may be cleared after this line is cancelled.
        /// </summary>
        private void UpdateReturnLIMForCanceledLine(clsLineItemMaster oLIM, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("CanResetReturnLimOnSourceLIM", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@LineItemMasterID", oLIM.LineItemMasterID);
            // If the procedure returns no rows, ExecuteScalar gives null and
            // Convert.ToBoolean(null) yields false, so nothing is reset.
            bool canResetSourceLIM = Convert.ToBoolean(myCommand.ExecuteScalar());
            //depending on the result, we need to reset the source LIM's
            if (canResetSourceLIM && oLIM.SourceLineItemMaster != Guid.Empty)
            {
                // The source master is reloaded by ID, its ReturnLIM is set to None, and it is
                // saved back with AddSmartLineItemMaster under the quote that owns the source
                // master, which is looked up here. That quote may differ from the cancelled line's
                // quote.
                clsLineItemMaster sourceLIM = LoadLineItemMaster(oLIM.SourceLineItemMaster);
                sourceLIM.ReturnLIM = ReturnLIMTypes.None;
                Guid quoteID = GetQuoteIDFromLineItemMaster(sourceLIM.LineItemMasterID);
                AddSmartLineItemMaster(quoteID, sourceLIM);
            }
        }

        #endregion LineItem

        #region Promotion
        /// <summary>
        /// Returns the first column of the first row from GetPromotionName, using the caller's
        /// connection and transaction. No row, or a NULL name, gives an empty string. Any extra
        /// rows are never read.
        /// </summary>
        public override string GetPromotionName(int PromotionID, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("GetPromotionName", conn, trans);

            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@PromotionID", PromotionID);
            using (SqlDataReader myReader = myCommand.ExecuteReader())
            {
                if (myReader.Read() && !myReader.IsDBNull(0))
                {
                    return myReader.GetString(0);
                }
                else
                    return string.Empty;
            }
        }
        /// <summary>
        /// Runs the overload above through m_oRetryNoEnlist, which supplies the connection and
        /// transaction.
        /// </summary>
        public override string GetPromotionName(int PromotionID)
        {
            return m_oRetryNoEnlist.ExecuteWithRetry<string>(delegate(SqlConnection conn, SqlTransaction trans)
            {
                return GetPromotionName(PromotionID, conn, trans);
            });
        }
        #endregion Promotion

        #region Reports
        /// <summary>
        /// Maps each report's ReportID, as text, to its Name, and reports through defaultReport
        /// which ID is flagged as the invoice default.
        /// </summary>
        public override Dictionary<string, string> GetInvoiceReports(ref string defaultReport)
        {
            // A ref parameter cannot be captured by an anonymous method. The default is therefore
            // collected in this local and copied to defaultReport after ExecuteWithRetry returns.
            string defaultReportTemp = string.Empty;
            
                Dictionary<string, string> retVal = this.m_oRetry.ExecuteWithRetry<Dictionary<string, string>>(delegate(SqlConnection conn)
                {
                    Dictionary<string, string> myArray = new Dictionary<string, string>();
                    using (SqlCommand myCommand = new SqlCommand("GetAllMPInvoiceReports", conn))
                    {
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        using (SqlDataReader myReader = myCommand.ExecuteReader())
                        {
                            while (myReader.Read())
                            {
                                if (myReader["Name"] != DBNull.Value)
                                {
                                    // Dictionary.Add throws ArgumentException if two rows share a
                                    // ReportID. Rows with a NULL Name stay out of the map but can
                                    // still be picked as the default.
                                    myArray.Add(myReader["ReportID"].ToString(), myReader["Name"].ToString());
                                }
                                if (myReader["IsDefaultInvoiceReport"] != DBNull.Value)
                                {
                                    // If several rows have IsDefaultInvoiceReport equal to 1, the
                                    // last one read wins. If none do, defaultReport ends as an
                                    // empty string.
                                    if (Convert.ToInt32(myReader["IsDefaultInvoiceReport"]) == 1)
                                    {
                                        defaultReportTemp = myReader["ReportID"].ToString();
                                    }
                                }
                            }
                        }
                    }
                    return myArray;
                });
                defaultReport = defaultReportTemp;
                return retVal;
           
        }

        /// <summary>
        /// Returns the invoice report ID assigned to a client, as text. If several non-NULL rows
        /// come back, the last one wins. With none, the result is an empty string.
        /// </summary>
        public override string GetClientToMPInvoiceReport(Guid clientID)
        {
            return this.m_oRetry.ExecuteWithRetry<string>(delegate(SqlConnection conn)
            {
                string result = string.Empty;
                using (SqlCommand myCommand = new SqlCommand("GetClientToMPInvoiceReport", conn))
                {
                    myCommand.CommandType = CommandType.StoredProcedure;
                    myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    myCommand.Parameters.AddWithValue("@ClientID", clientID);
                    using (SqlDataReader myReader = myCommand.ExecuteReader())
                    {
                        while (myReader.Read())
                        {
                            if (myReader["MPInvoiceReportID"] != DBNull.Value)
                            {
                                result = myReader["MPInvoiceReportID"].ToString();
                            }
                        }
                    }
                }
                return result;
            });
        }
        /// <summary>
        /// Saves a client's invoice report choice.
        /// </summary>
        public override void UpdateClientToMPInvoiceReport(Guid clientID, string reportID)
        {
            this.m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand myCommand = new SqlCommand("UpdateClientToMPInvoiceReport", conn, trans))
                {
                    CreateParams(myCommand, "@ClientID", SqlDbType.UniqueIdentifier, clientID);
                    // The report ID arrives as text and is converted before the procedure runs.
                    // "12" becomes 12, a null string becomes 0, and non-numeric text throws
                    // FormatException, so nothing is executed.
                    CreateParams(myCommand, "@ReportID", SqlDbType.Int, Convert.ToInt32(reportID));
                    myCommand.CommandType = CommandType.StoredProcedure;
                    myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    myCommand.ExecuteNonQuery();
                }
            });
        }
        #endregion Reports

        #region Currency

        /// <summary>
        /// Maps CurrencyID to CurrencyName and returns the default currency's ID through
        /// defaultCurrencyID. The value is staged in a local for the same ref-capture reason as
        /// GetInvoiceReports.
        /// </summary>
        public override Dictionary<int, string> GetCurrencies(ref int defaultCurrencyID)
        {
            int defaultCurrencyIDTemp = 0;
           
                Dictionary<int, string> retVal = this.m_oRetry.ExecuteWithRetry<Dictionary<int, string>>(delegate(SqlConnection conn)
                {
                    Dictionary<int, string> dictionary = new Dictionary<int, string>();
                    using (SqlCommand myCommand = new SqlCommand("GetCurrencies", conn))
                    {
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        using (SqlDataReader myReader = myCommand.ExecuteReader())
                        {
                            while (myReader.Read())
                            {
                                // A row missing either its ID or its name is skipped entirely,
                                // including its default flag. If no usable row is flagged as
                                // default, defaultCurrencyID comes back as 0. A repeated
                                // CurrencyID makes Dictionary.Add throw.
                                if (myReader["CurrencyID"] != DBNull.Value && myReader["CurrencyName"] != DBNull.Value)
                                {
                                    dictionary.Add(Convert.ToInt32(myReader["CurrencyID"]), myReader["CurrencyName"].ToString());
                                    if (myReader["IsDefaultCurrency"] != DBNull.Value && Convert.ToBoolean(myReader["IsDefaultCurrency"]) == true)
                                        defaultCurrencyIDTemp = Convert.ToInt32(myReader["CurrencyID"]);
                                }
                            }
                        }
                    }
                    return dictionary;
                });
                defaultCurrencyID = defaultCurrencyIDTemp;
                return retVal;
            
        }

        #endregion

        #region Line Item Accessory Management
        /// <summary>
        /// Replaces a line item's accessory-management rows in the caller's transaction. The
        /// existing rows are deleted, then one row per distinct code is inserted through a stored
        /// procedure.
        /// </summary>
        private void UpdateLineItemManagedAccessories(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            //first delete the items we need to update
            DeleteLineItemManagedAccessories(oLI.LineItemID, pplusConn, trans);

            // The condition 1=0 returns no rows, so Fill only gives the DataSet the table's
            // columns for NewRow.
            SqlCommand myCommand = new SqlCommand("Select * from LineItemAccessoryManagement where 1=0", pplusConn, trans);
            myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            myCommand.CommandType = CommandType.Text;

            SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
            DataSet ds = new DataSet();

            SqlCommandBuilder sb = new SqlCommandBuilder(myAdapter);
            myAdapter.Fill(ds, "LineItemAccessoryManagement");
            // An UpdateBatchSize of 0 lets the adapter send all inserts in batches as large as the
            // server can take, instead of one round trip per row.
            myAdapter.UpdateBatchSize = 0;

            // The explicit InsertCommand is used for every added row in place of the builder's
            // generated INSERT, so each row calls dbo.UpdateLineItemManagedAccessories.
            myAdapter.InsertCommand = new SqlCommand("dbo.UpdateLineItemManagedAccessories", pplusConn, trans);
            myAdapter.InsertCommand.CommandType = CommandType.StoredProcedure;
            // Batched updates accept only UpdatedRowSource None or OutputParameters. Without this
            // setting, the Update call with batch size 0 would throw.
            myAdapter.InsertCommand.UpdatedRowSource = UpdateRowSource.None;
            // Each parameter names its source column, so the adapter fills the values from the
            // DataRow for each inserted row.
            myAdapter.InsertCommand.Parameters.AddRange(new SqlParameter[] {
                new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier, 8, "LineItemID"),
                new SqlParameter("@ManagedAccessoryCode", SqlDbType.VarChar, 50, "ManagedAccessoryCode"),
                new SqlParameter("@PackageSeparate", SqlDbType.Bit, 1, "PackageSeparate"),
                new SqlParameter("@LockOutServiceFlag", SqlDbType.Bit, 1, "LockOutServiceFlag"),
                new SqlParameter("@Type", SqlDbType.TinyInt, 1, "Type")});

            DataRow r;

            List<string> codesAdded = new List<string>();
            // When external information is present, only those entries are written, as type
            // External, and ManagedAccessoryCodeList is ignored. Otherwise the plain codes are
            // written as type Internal, with both flags false.
            if (oLI.ManagedAccessoryInformationList != null && oLI.ManagedAccessoryInformationList.Count > 0)
            {
                
                foreach (LineItemManagedAccessoryInformation item in oLI.ManagedAccessoryInformationList)
                {
                    // Duplicate codes are skipped and the first occurrence wins. For codes A, B,
                    // A, two rows are written: A and B.
                    if (codesAdded.Contains(item.ManagedAccessoryCode) == false)
                    {
                        r = ds.Tables[0].NewRow();
                        r["LineItemID"] = oLI.LineItemID;
                        r["ManagedAccessoryCode"] = item.ManagedAccessoryCode;
                        r["PackageSeparate"] = item.PackageSeparate;
                        r["LockOutServiceFlag"] = item.LockOutServiceFlag;
                        r["Type"] = Convert.ToInt32(AccessoryManagementType.External);
                        ds.Tables[0].Rows.Add(r);
                        codesAdded.Add(item.ManagedAccessoryCode);
                    }
                }
            }
            else
            {
                //now update the Datatable with any internal acessories
                foreach (string strManagedAccessoryCode in oLI.ManagedAccessoryCodeList)
                {
                    if (codesAdded.Contains(strManagedAccessoryCode) == false)
                    {
                        r = ds.Tables[0].NewRow();
                        r["LineItemID"] = oLI.LineItemID;
                        r["ManagedAccessoryCode"] = strManagedAccessoryCode;
                        r["PackageSeparate"] = false;
                        r["LockOutServiceFlag"] = false;
                        r["Type"] = Convert.ToInt32(AccessoryManagementType.Internal);
                        ds.Tables[0].Rows.Add(r);
                        codesAdded.Add(strManagedAccessoryCode);
                    }
                }
            }

            // Each Added row becomes one call of the insert procedure, within trans.
            myAdapter.Update(ds, "LineItemAccessoryManagement");
        }

        /// <summary>
        /// Removes all accessory-management rows of one line item through
        /// dbo.DeleteLineItemManagedAccessories, in the caller's transaction. It runs before
        /// UpdateLineItemManagedAccessories re-inserts the current set.
        /// </summary>
        private void DeleteLineItemManagedAccessories(Guid LineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("dbo.DeleteLineItemManagedAccessories", pplusConn, trans);
            myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@LineItemID", LineItemID);
            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Loads accessory-management rows for every line item in a quote with one query, then
        /// distributes them to the line items in childLineMapping.
        /// </summary>
        private void LoadQuoteLineItemManagedAccessoriesInformation(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, string, LineItemManagedAccessoryInformation>> lineItemResults = new List<Tuple<Guid, String, LineItemManagedAccessoryInformation>>();
            using (SqlCommand command = conn.CreateCommand())
            {
                // The column list is formatted with the "LIAM." prefix, and LI.LineItemID is
                // appended after it. The accessory columns therefore keep the ordinals 0 to 3 that
                // ReadManagedAccessory reads by position.
                command.CommandText = "SELECT " + String.Format(LINE_ITEM_ACCESSORY_MANAGEMENT_COLUMNS, "LIAM.") + ",LI.LineItemID FROM LineItemAccessoryManagement LIAM" +
                        " INNER JOIN LineItems LI ON LI.LineItemID = LIAM.LineItemID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID" +
                        " WHERE LIM.QuoteID = @QuoteID";
                command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                command.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid lineItemID = (Guid)reader["LineItemID"];

                        String codeToAddToList;
                        LineItemManagedAccessoryInformation oNextInfo;
                        ReadManagedAccessory(reader, out codeToAddToList, out oNextInfo);

                        // A row whose Type is neither Internal, External nor NULL yields nothing
                        // and is dropped.
                        if (codeToAddToList != null || oNextInfo != null)
                        {
                            lineItemResults.Add(new Tuple<Guid, String, LineItemManagedAccessoryInformation>(lineItemID, codeToAddToList, oNextInfo));
                        }
                    }
                }
            }

            foreach (Tuple<Guid, String, LineItemManagedAccessoryInformation> result in lineItemResults)
            {
                LineItemMetaData info;
                if (childLineMapping.TryGetValue(result.Item1, out info))
                {
                    clsLineItem childLI = info.LineItemObject;
                    // Values are appended to the line item's existing lists, which must already be
                    // non-null. A line with no rows keeps its lists unchanged.
                    if (result.Item2 != null)
                    {
                        childLI.ManagedAccessoryCodeList.Add(result.Item2);
                    }
                    if (result.Item3 != null)
                    {
                        childLI.ManagedAccessoryInformationList.Add(result.Item3);
                    }
                }
            }
        }

        /// <summary>
        /// Loads accessory rows for a single line item and replaces both of its lists. Unlike the
        /// quote-wide loader, it does not append. With no rows, both lists become empty rather than
        /// staying as they were.
        /// </summary>
        private void LoadLineItemManagedAccessoriesInformation(clsLineItem LI, SqlConnection pplusConn)
        {
            List<string> oCodeList = new List<string>();
            LineItemManagedAccessoryInformationList oInfoList = new LineItemManagedAccessoryInformationList();
            string strSqlQuery = "SELECT " + String.Format(LINE_ITEM_ACCESSORY_MANAGEMENT_COLUMNS, string.Empty) + " FROM LineItemAccessoryManagement WHERE LineItemID = @LineItemID";
            using (SqlCommand myCommand = new SqlCommand(strSqlQuery, pplusConn))
            {
                myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                myCommand.Parameters.AddWithValue("@LineItemID", LI.LineItemID);
                using (SqlDataReader myReader = myCommand.ExecuteReader())
                {
                    String codeToAddToList;
                    LineItemManagedAccessoryInformation oNextInfo;
                    while (myReader.Read())
                    {
                        ReadManagedAccessory(myReader, out codeToAddToList, out oNextInfo);

                        if (codeToAddToList != null)
                        {
                            oCodeList.Add(codeToAddToList);
                        }

                        if (oNextInfo != null)
                        {
                            oInfoList.Add(oNextInfo);
                        }
                    }

                    LI.ManagedAccessoryCodeList = oCodeList;
                    LI.ManagedAccessoryInformationList = oInfoList;
                }
            }
        }

        /// <summary>
        /// Turns one accessory row into an internal code, an external information object, or both.
        /// Column positions are fixed: 0 is the code, 1 is PackageSeparate, 2 is Type, and 3 is
        /// LockOutServiceFlag.
        /// </summary>
        private void ReadManagedAccessory(SqlDataReader myReader, out String codeToAddToList, out LineItemManagedAccessoryInformation oNextInfo)
        {
            codeToAddToList = null;
            oNextInfo = null;

            string strManagedAccessoryCode = myReader[0].ToString();

            object value = myReader[2];
            bool isInternal;
            bool isExternal;
            // A NULL Type counts as both kinds, so the same code appears in the code list and in
            // the information list.
            if (value == DBNull.Value)
            {
                isInternal = true;
                isExternal = true;
            }
            else
            {
                // Any other value matches at most one kind. A value equal to neither enum member
                // leaves both outputs null.
                int accType = Convert.ToInt32(value);
                isInternal = (accType == (int)AccessoryManagementType.Internal);
                isExternal = (accType == (int)AccessoryManagementType.External);
            }


            if (isInternal)
            {
                codeToAddToList = strManagedAccessoryCode;
            }
            if (isExternal)
            {
                oNextInfo = new LineItemManagedAccessoryInformation();
                oNextInfo.ManagedAccessoryCode = strManagedAccessoryCode;

                value = myReader[1];
                // A NULL flag reads as false.
                oNextInfo.PackageSeparate = (value != DBNull.Value && Convert.ToBoolean(value));

                value = myReader[3];
                oNextInfo.LockOutServiceFlag = (value != DBNull.Value && Convert.ToBoolean(value));
            }
        }

        #endregion

        #region Discounts
        /// <summary>
        /// Rewrites a line item's discounts in the caller's transaction. The old rows are deleted,
        /// then one dbo.AddLineItemDiscount call is made per discount, in list order. An empty
        /// Discounts list leaves the line with no discounts.
        /// </summary>
        private void UpdateDiscounts(clsLineItem oLI, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            SqlCommand myCommand;
            Int32 iCount = 0;
            DeleteLineItemDiscounts(oLI.LineItemID, pplusConn, trans);
            myCommand = new SqlCommand("dbo.AddLineItemDiscount", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            foreach (clsNameValueVisible oTempDisc in oLI.Discounts)
            {
                // Each discount gets a new ID. @DiscountOrder is its position, so a three-discount
                // list is stored with orders 0, 1 and 2.
                myCommand.Parameters.AddWithValue("@ID", Guid.NewGuid());
                myCommand.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                myCommand.Parameters.AddWithValue("@DiscountName", oTempDisc.Name);
                myCommand.Parameters.AddWithValue("@DiscountValue", Convert.ToSingle(oTempDisc.Value));
                myCommand.Parameters.AddWithValue("@DiscountVisible", oTempDisc.Visible);
                myCommand.Parameters.AddWithValue("@DiscountOrder", iCount);
                myCommand.Parameters.AddWithValue("@DiscountCustom", oTempDisc.Custom);
                myCommand.Parameters.AddWithValue("@DiscountOverRide", oTempDisc.Override);
                myCommand.Parameters.AddWithValue("@ModOverrideType", Convert.ToInt32(oTempDisc.ModOverrideType));

                // An empty OriginalValue falls back to Value, so the stored original always has a
                // number. OriginalValue must not be null, because its Length is read.
                if (oTempDisc.OriginalValue.Length > 0)
                    myCommand.Parameters.AddWithValue("@DiscountOriginalValue", Convert.ToSingle(oTempDisc.OriginalValue));
                else
                    myCommand.Parameters.AddWithValue("@DiscountOriginalValue", Convert.ToSingle(oTempDisc.Value));

                // SequenceID, Grouper and PromotionID are sent only when they are set: a
                // non-negative sequence, a non-empty grouper, and a non-zero promotion. Otherwise
                // the procedure receives no such parameter.
                if (oTempDisc.SequenceID >= 0)
                    myCommand.Parameters.AddWithValue("@SequenceID", oTempDisc.SequenceID);

                if (oTempDisc.Grouper != null && oTempDisc.Grouper.Length != 0)
                    myCommand.Parameters.AddWithValue("@Grouper", oTempDisc.Grouper);
                if (oTempDisc.PromotionID != 0)
                    myCommand.Parameters.AddWithValue("@PromotionID", oTempDisc.PromotionID);

                myCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);

                myCommand.ExecuteNonQuery();
                iCount++;
                // One command object is reused for all discounts. Clearing the parameters stops
                // the previous discount's values, including the optional ones, from carrying into
                // the next call.
                myCommand.Parameters.Clear();
            }
        }

        /// <summary>
        /// Removes a line item's discount codes through dbo.DeleteLineItemDiscountCodes, within the
        /// caller's transaction.
        /// </summary>
        private void DeleteLineItemDiscountCodes(Guid LineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("dbo.DeleteLineItemDiscountCodes", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@LineItemID", LineItemID);
            myCommand.ExecuteNonQuery();
        }
        #endregion
        #endregion IDataAccess Members
    }
}
