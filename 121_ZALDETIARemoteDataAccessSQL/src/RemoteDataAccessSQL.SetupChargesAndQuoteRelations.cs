/*
 * Keeps a quote's insurance charges, setup charges with their line-item links, parent and child
 * quote links and manually applied customer price items in step with the in-memory quote, and
 * reads or updates line item master hash codes, sent-to-backend flags and the server time. The
 * charge savers share one pattern: they load the quote's existing rows through a SqlDataAdapter
 * with a SqlCommandBuilder, overwrite rows that match an item in a working copy of the list, drop
 * rows with no match, add rows for what is left, then call Update. The quote-link and
 * line-item-link savers instead delete all existing rows first and insert the current set. The
 * public overrides wrap their work in m_oRetry or m_oRetryNoEnlist, which hand over the connection
 * (and transaction). The private helpers take an open connection and transaction from their
 * caller, so they run inside whatever transaction that caller holds.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Matches database rows to charges by ChargeID within one quote. Existing rows with a
        /// match are updated, rows with no match are deleted, and charges with no row are inserted.
        /// All of this happens in a single da.Update on the caller's connection and transaction.
        /// </summary>
        public void SaveQuoteInsuranceCharges(clsQuotation QuoteData, SqlConnection pplusConn, SqlTransaction trans)
        {
            // A null quote or null list returns without touching the database. An empty but
            // non-null list reaches the loop and marks every stored row for this quote as deleted.
            if (QuoteData == null || QuoteData.InsuranceCharges == null)
                return;

            // Matched charges are removed from this copy. Whatever is still in it after the first
            // loop is therefore the set of charges to insert, and the quote's own list is left
            // unchanged.
            ZALDETIA.CommonLibrary.Quotation.InsuranceChargeList Charges = QuoteData.InsuranceCharges.Clone();// Clone the insurance charges then use the clone to avoid problems with multiple calls while we fill lists

            using (SqlDataAdapter da = new SqlDataAdapter())
            {
                da.SelectCommand = new SqlCommand("Select * from QuoteInsuranceCharges where QuoteID = @QuoteID", pplusConn, trans);
                SqlParameter QuoteIDParameter = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                QuoteIDParameter.Value = QuoteData.QuotationID;
                da.SelectCommand.Parameters.Add(QuoteIDParameter);

                // The builder derives the INSERT, UPDATE and DELETE commands from the SELECT. For
                // that, the selected table must expose a primary key or unique column.
                using (SqlCommandBuilder cmd = new SqlCommandBuilder(da)) //automatically generate command for update/insert
                //create an in memory table to use the data adapter fill/update methods
                using (DataTable table = new DataTable())
                {
                    //fill the data table
                    da.Fill(table);

                    // Update the existing records first
                    foreach (DataRow row in table.Rows)
                    {
                        // ChargeID is converted on every comparison, so a NULL ChargeID in the
                        // database would throw here. If the list holds two charges with the same
                        // ChargeID, Find returns the first one. The second stays in Charges and is
                        // inserted as a new row.
                        ZALDETIA.CommonLibrary.Quotation.InsuranceCharge charge = Charges.Find(delegate(ZALDETIA.CommonLibrary.Quotation.InsuranceCharge charge2) { return charge2.ChargeID == Convert.ToInt32(row["ChargeID"]); });

                        // A match overwrites the row, giving it the Modified state. No match calls
                        // row.Delete(), which only marks a row loaded by Fill as Deleted, so
                        // enumerating table.Rows can continue. The DELETE is then issued by
                        // da.Update.
                        if (charge != null)
                        {
                            charge.FillData(row);
                            Charges.Remove(charge);
                        }
                        else // Remove the charge from the table
                            row.Delete();
                    }

                    // Now add the rest of the charges
                    foreach (ZALDETIA.CommonLibrary.Quotation.InsuranceCharge charge in Charges)
                    {
                        // Rows.Add() with no values appends a blank row in the Added state.
                        // QuoteID is set on it so the generated INSERT ties the charge to this
                        // quote.
                        DataRow row = table.Rows.Add();
                        row["QuoteID"] = QuoteData.QuotationID;
                        charge.FillData(row);
                    }

                    //update table
                    da.Update(table);
                }
            }
        }

        /// <summary>
        /// Save the setup charges for the quote
        /// </summary>
        /// <param name="alList"></param>
        /// <param name="QuoteID"></param>
        public override void SaveSetupCharges(ZALDETIA.CommonLibrary.Quotation.SetupChargeList alList, System.Guid QuoteID)
        {
            // The private overload does the work on the connection and transaction the retry
            // object supplies. Setup charge rows, deletes of missing charges and line-item links
            // therefore all share one transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) => SaveSetupCharges(alList, QuoteID, conn, trans));
        }

        /// <summary>
        /// Matches stored setup charges to the list by Name, not by SetupChargeID. A matched row is
        /// rewritten from the list item, including its SetupChargeID. A stored row with no match is
        /// removed at once through DeleteSetupCharge. List items with no row become new rows. Every
        /// kept or new charge has its line-item links rewritten.
        /// </summary>
        private void SaveSetupCharges(ZALDETIA.CommonLibrary.Quotation.SetupChargeList alList, System.Guid QuoteID, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand oSetupCharge = new SqlCommand("Select * from QuoteSetupCharges where QuoteID = @QuoteID", conn, trans);

            SqlParameter ParamQuoteID;
            ParamQuoteID = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            ParamQuoteID.Value = QuoteID;
            oSetupCharge.Parameters.Add(ParamQuoteID);

            oSetupCharge.CommandTimeout = CommandTimeOut;
            oSetupCharge.CommandType = CommandType.Text;

            //Load Dataset
            SqlDataAdapter myAdapter = new SqlDataAdapter(oSetupCharge);
            DataSet myDataSet = new DataSet();

            SqlCommandBuilder builder = new SqlCommandBuilder(myAdapter);
            // AddWithKey brings the table's primary key into the DataTable schema during Fill.
            myAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            myAdapter.Fill(myDataSet, "QuoteSetupCharges");

            //start by removing the Setup charges from the DataTable if they are not found in the list
            ZALDETIA.CommonLibrary.Quotation.SetupChargeList tempList = new ZALDETIA.CommonLibrary.Quotation.SetupChargeList();
            // A separate list is used so that removing matched charges leaves the caller's alList
            // intact. The charges still in tempList after the loop are the new ones.
            tempList.AddRange(alList);

            // Rows for unmatched charges are deleted by a separate command, not through
            // row.Delete(). They stay Unchanged in the DataTable, so the final myAdapter.Update
            // does not touch them.
            foreach (DataRow myDataRow in myDataSet.Tables[0].Rows)
            {
                // If two stored rows share a Name and the list has one charge with that Name, the
                // first row matches and removes the charge from tempList. The second row then
                // finds no match and is deleted.
                if (tempList.HasCharge(myDataRow["Name"].ToString()))
                {
                    ZALDETIA.CommonLibrary.Quotation.SetupCharge s = tempList[myDataRow["Name"].ToString()];
                    // Writing every column puts the row in the Modified state, so the final Update
                    // writes it back even when nothing changed.
                    FillSetupChargeRow(s, QuoteID, myDataRow);
                    tempList.Remove(s);
                    //Save setupChargesToLineItems just in case it's different from that which are stored
                    SaveSetupChargeToLineItems(s.SetupChargeID, s.LineItems, conn, trans);
                }
                else
                    DeleteSetupCharge(new System.Guid(myDataRow["SetupChargeID"].ToString()), conn, trans);
            }

            //now save the other ones that are new
            foreach (ZALDETIA.CommonLibrary.Quotation.SetupCharge s in tempList)
            {

                DataRow myDataRow;
                // Its line-item links are written right away with ExecuteNonQuery. The setup
                // charge row itself is inserted only when myAdapter.Update runs after this loop.
                myDataRow = myDataSet.Tables[0].NewRow();
                FillSetupChargeRow(s, QuoteID, myDataRow);
                myDataSet.Tables[0].Rows.Add(myDataRow);
                SaveSetupChargeToLineItems(s.SetupChargeID, s.LineItems, conn, trans);
            }

            //do the insert then?
            myAdapter.Update(myDataSet, "QuoteSetupCharges");


        }

        /// <summary>
        /// Copies a setup charge into a QuoteSetupCharges row. Booleans are stored as 0 or 1
        /// through Convert.ToInt32, and enum-typed values are stored as their int value.
        /// </summary>
        private void FillSetupChargeRow(ZALDETIA.CommonLibrary.Quotation.SetupCharge q, System.Guid QuoteID, DataRow myDataRow)
        {
            myDataRow["SetupChargeID"] = q.SetupChargeID;
            myDataRow["QuoteID"] = QuoteID;
            myDataRow["Name"] = q.Name;
            // A null or whitespace-only Description is not written. An existing row keeps its
            // stored description, and a new row leaves the column unset.
            if (q.Description != null && q.Description.Trim().Length > 0)
                myDataRow["Description"] = q.Description;
            myDataRow["ListPrice"] = q.ListPrice;
            myDataRow["DealerPrice"] = q.DealerPrice;
            myDataRow["CustomerPrice"] = q.CustomerPrice;
            myDataRow["MarkupPct"] = q.MarkupPct;
            myDataRow["MarkupAmt"] = q.MarkupAmt;
            myDataRow["DealerMarkupPct"] = q.DealerMarkupPct;
            myDataRow["DealerMarkupAmt"] = q.DealerMarkupAmt;
            myDataRow["FreightCharge"] = q.FreightCharge;
            myDataRow["FreightPct"] = q.FreightPct;
            myDataRow["LaborBucketAmt"] = q.LaborBucketAmt;
            myDataRow["LaborBucketPct"] = q.LaborBucketPct;
            // For example, LaborTaxable true is stored as 1 and false as 0. The same applies to
            // FreightTaxable, OverrideDealerPrice and Custom.
            myDataRow["LaborTaxable"] = Convert.ToInt32(q.LaborTaxable);
            myDataRow["FreightTaxable"] = Convert.ToInt32(q.FreightTaxable);

            myDataRow["TwoStepMarkupPct"] = q.TwoStepMarkupPct;
            myDataRow["TwoStepMarkupAmt"] = q.TwoStepMarkupAmt;
            myDataRow["TwoStepPrice"] = q.TwoStepPrice;
            myDataRow["Tax1"] = q.Tax1;
            myDataRow["Tax2"] = q.Tax2;
            myDataRow["Tax3"] = q.Tax3;
            myDataRow["Tax4"] = q.Tax4;
            myDataRow["OriginalDealerPrice"] = q.OriginalDealerPrice;
            myDataRow["OverrideDealerPrice"] = Convert.ToInt32(q.OverrideDealerPrice);

            myDataRow["Custom"] = Convert.ToInt32(q.Custom);
            myDataRow["DealerFreight"] = q.DealerFreight;
            myDataRow["DealerHandling"] = q.DealerHandling;
            myDataRow["DealerMisc"] = q.DealerMisc;
            myDataRow["CustomSetupChargeID"] = q.CustomSetupChargeID;
            myDataRow["CustomSetupChargeType"] = (int)q.CustomSetupChargeType;
            myDataRow["CustomSetupChargeEdited"] = q.CustomSetupChargeEdited;
            myDataRow["DealerFreightTaxable"] = (int)q.DealerFreightTaxable;
            myDataRow["DealerHandlingTaxable"] = (int)q.DealerHandlingTaxable;
            myDataRow["DealerMiscTaxable"] = (int)q.DealerMiscTaxable;
            myDataRow["DealerTaxable"] = (int)q.DealerTaxable;
            myDataRow["SurtaxAmount"] = q.TotalSurtaxAmt;
            myDataRow["BrandID"] = q.BrandID;
            myDataRow["ProductCode"] = q.ProductCode;
            // An empty Guid means no dealer vendor and is stored as NULL rather than as the
            // all-zero Guid.
            if (q.DealerVendorID == Guid.Empty)
                myDataRow["DealerVendorID"] = DBNull.Value;
            else
                myDataRow["DealerVendorID"] = q.DealerVendorID;
        }

        /// <summary>
        /// Replaces all line-item links of one setup charge. It deletes every stored link and then
        /// inserts one row per item in alLines. An empty list leaves the charge with no links.
        /// </summary>
        private void SaveSetupChargeToLineItems(System.Guid SetupChargeID,
                                                ZALDETIA.CommonLibrary.Quotation.SetupChargeLineItemList alLines, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand oCommand;
            SqlDataAdapter myAdapter;
            DataSet myDataSet;
            DataRow myDataRow;

            //delete the previous saved records
            oCommand = new SqlCommand("delete from QuoteSetupChargesToLineItems where setupchargeid = @SetupChargeID", conn, trans);
            oCommand.Parameters.Add("@SetupChargeID", SqlDbType.UniqueIdentifier).Value = SetupChargeID;

            oCommand.ExecuteNonQuery();


            // The WHERE 1=0 query returns no rows but still gives the DataTable its columns. The
            // command builder can then generate the INSERT.
            myAdapter = new SqlDataAdapter(new SqlCommand("Select * from QuoteSetupChargesToLineItems where 1=0", conn, trans) {
                CommandTimeout = CommandTimeOut,
                CommandType = CommandType.Text
            });
            myDataSet = new DataSet();

            SqlCommandBuilder builder = new SqlCommandBuilder(myAdapter);
            myAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            myAdapter.Fill(myDataSet, "QuoteSetupChargesToLineItems");

            foreach (ZALDETIA.CommonLibrary.Quotation.SetupChargeLineItem s in alLines)
            {

                myDataRow = myDataSet.Tables[0].NewRow();
                myDataRow["SetupChargeID"] = SetupChargeID;
                myDataRow["LineItemID"] = s.LineItemID;
                myDataSet.Tables[0].Rows.Add(myDataRow);
                // Update runs once per item. Each call sends only rows still in the Added state,
                // and rows that succeed are accepted, so earlier rows are not inserted twice.
                myAdapter.Update(myDataSet, "QuoteSetupChargesToLineItems");
            }
        }

        /// <summary>
        /// Makes the stored child links match oQD.ChildQuotes. Every link where this quote is the
        /// parent is deleted first, so children dropped from the list disappear. The current list
        /// is then inserted.
        /// </summary>
        private void UpdateQuoteChildren(clsQuotation oQD, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            //remove the existing children of this quote
            DeleteExistingQuoteChildren(oQD.QuotationID, pplusConn, trans);

            //add all the quotes as children
            if (oQD.ChildQuotes.Count != 0)
                AddQuotesToQuotes(oQD.ChildQuotes, pplusConn, quoteLastModified, trans);



        }


        /// <summary>
        /// Removes every quotestoquotes row in which the given quote is the parent.
        /// UpdateQuoteChildren relies on this before it re-inserts children.
        /// </summary>
        private void DeleteExistingQuoteChildren(System.Guid ParentID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand oRelationshipCommand = new SqlCommand("delete from quotestoquotes where parentquoteid = @ParentQuoteID",
                pplusConn, trans);

            SqlParameter oParam = new SqlParameter("@ParentQuoteID", SqlDbType.UniqueIdentifier);
            oParam.Value = ParentID;
            oRelationshipCommand.Parameters.Add(oParam);

            oRelationshipCommand.CommandTimeout = CommandTimeOut;
            oRelationshipCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes every quotestoquotes row in which the given quote is the child.
        /// UpdateQuoteParents calls this before re-adding the parent links.
        /// </summary>
        private void DeleteExistingQuoteParents(System.Guid ChildID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand oRelationshipCommand = new SqlCommand("delete from quotestoquotes where childquoteid = @ChildQuoteID", pplusConn, trans);

            SqlParameter oParam = new SqlParameter("@ChildQuoteID", SqlDbType.UniqueIdentifier);
            oParam.Value = ChildID;
            oRelationshipCommand.Parameters.Add(oParam);

            oRelationshipCommand.CommandTimeout = CommandTimeOut;
            oRelationshipCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Mirrors UpdateQuoteChildren from the child side. The quote is detached from all parents,
        /// then linked to each entry of ParentQuotes.
        /// </summary>
        private void UpdateQuoteParents(clsQuotation oQD, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            //make sure the quote is not the child of any other quote divisions
            DeleteExistingQuoteParents(oQD.QuotationID, pplusConn, trans);

            //add all the quotes as parents
            if (oQD.ParentQuotes.Count != 0)
            {
                AddQuotesToQuotes(oQD.ParentQuotes, pplusConn, quoteLastModified, trans);
            }
        }

        /// <summary>
        /// Updates the price items for a quote.  Checks to see what is currently in the Quote
        /// and only add ones there are different.
        /// 
        /// Added because temporary quote (un-committed quotes) are not sent back to the backend
        /// so manual items added to them are temporary.  And when retrieved will not persist.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="oQD"></param>
        private void UpdatePriceItems(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Holds the stored CustomerPriceItemIDs as strings. Both passes below compare them
            // with the ID.ToString() of the quote's items.
            List<string> itemIds = new List<string>();

            // Get those that exist in database
            using (var da = new SqlCommand("select * from QuoteManualCustomerPriceItems where quoteid = @QuoteID", pplusConn, trans))
            {
                var quoteIdParam = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                quoteIdParam.Value = oQD.QuotationID;
                da.Parameters.Add(quoteIdParam);
                da.CommandTimeout = CommandTimeOut;
                using (var dr = da.ExecuteReader())
                {
                    // Reading stops at the first row whose first column is NULL, and any rows
                    // after it are not collected.
                    while (dr.Read() && !dr.IsDBNull(0))
                    {
                        itemIds.Add(Convert.ToString(dr["CustomerPriceItemID"]));
                    }

                    dr.Close();
                }
            }

            // Check if any items not already applied
            foreach (var cpItem in oQD.CustomerPriceItems)
            {
                // An item counts as stored when its ID string equals a collected ID string.
                var dataItem = itemIds.FirstOrDefault(i => i == cpItem.ID.ToString());

                // Only manually applied items that are not stored yet are inserted. Each one gets
                // a fresh Guid as its row ID.
                if (dataItem == null && cpItem.ManuallyApplied)
                {
                    using (var command = new SqlCommand("AddQuoteManualCustomerPriceItem", pplusConn, trans))
                    {
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add("@ID", SqlDbType.UniqueIdentifier);
                        command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        command.Parameters.Add("@CustomerPriceItemID", SqlDbType.Int);

                        command.Parameters["@ID"].Value = Guid.NewGuid();
                        command.Parameters["@QuoteID"].Value = oQD.QuotationID;
                        command.Parameters["@CustomerPriceItemID"].Value = cpItem.ID;
                        command.ExecuteNonQuery();
                    }
                }
            }

            // Remove any items Removed
            foreach (var item in itemIds)
            {
                // Example: stored IDs are 5 and 7, and the quote has 5 manual, 7 not manual and 9
                // manual. The first pass inserts 9, and this pass deletes 7 because it is no
                // longer manual. Stored 5 is left alone.
                var dataItem = oQD.CustomerPriceItems.FirstOrDefault(cpi => cpi.ID.ToString() == item);

                var customerPriceItem = dataItem;

                if (customerPriceItem == null || customerPriceItem.ManuallyApplied == false)
                {
                    using (var dc = new SqlCommand("delete from QuoteManualCustomerPriceItems where quoteid = @QuoteID and CustomerPriceItemID = @CustomerPriceItemID", pplusConn, trans))
                    {
                        dc.CommandType = CommandType.Text;
                        dc.CommandTimeout = CommandTimeOut;
                        dc.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = oQD.QuotationID;
                        dc.Parameters.Add("@CustomerPriceItemID", SqlDbType.Int);

                        // The delete is limited to this quote's link. The
                        // stored string is converted back to the int it was read from.
                        dc.Parameters["@CustomerPriceItemID"].Value = Convert.ToInt32(item);

                        dc.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Adds the quotes to quotes.
        /// </summary>
        /// <param name="relationships">The relationships.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        /// <param name="quoteLastModified">The quote last modified.</param>
        /// <param name="trans">The trans.</param>
        private void AddQuotesToQuotes(ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList relationships, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            // One command and one parameter set are reused for all relationships, and only the
            // values change per row. @QuoteLastModified is set once and sent with every call.
            using (SqlCommand rm = new SqlCommand("AddQuoteToQuote", pplusConn, trans))
            {
                rm.CommandType = CommandType.StoredProcedure;
                rm.Parameters.Add("@ParentQuoteID", SqlDbType.UniqueIdentifier);
                rm.Parameters.Add("@ChildQuoteID", SqlDbType.UniqueIdentifier);
                rm.Parameters.Add("@Comment", SqlDbType.Text);
                rm.Parameters.Add("@ParentQuoteNumber", SqlDbType.VarChar);
                rm.Parameters.Add("@ChildQuoteNumber", SqlDbType.VarChar);
                rm.Parameters.Add("@SortOrder", SqlDbType.Int);
                rm.Parameters.Add("@QuoteLastModified", SqlDbType.SmallDateTime).Value = quoteLastModified;

                //Add the relationships
                List<string> quoteAdded = new List<string>();
                // The key for skipping duplicates is the parent and child Guid strings joined
                // together. Each Guid string has a fixed length, so two different pairs cannot
                // produce the same key.
                foreach (QuoteRelationShip oRelationship in relationships)
                {
                    //make sure the relationship isn't already added
                    if (!quoteAdded.Contains(oRelationship.ParentID.ToString() + oRelationship.ChildID.ToString()))
                    {
                        quoteAdded.Add(oRelationship.ParentID.ToString() + oRelationship.ChildID.ToString());

                        rm.Parameters["@ParentQuoteID"].Value = oRelationship.ParentID;
                        rm.Parameters["@ChildQuoteID"].Value = oRelationship.ChildID;
                        // Null and empty comments and quote numbers are all sent as DBNull.
                        if (string.IsNullOrEmpty(oRelationship.Comment))
                            rm.Parameters["@Comment"].Value = DBNull.Value;
                        else
                            rm.Parameters["@Comment"].Value = oRelationship.Comment;
                        if (string.IsNullOrEmpty(oRelationship.ParentQuoteNumber))
                            rm.Parameters["@ParentQuoteNumber"].Value = DBNull.Value;
                        else
                            rm.Parameters["@ParentQuoteNumber"].Value = oRelationship.ParentQuoteNumber;
                        if (string.IsNullOrEmpty(oRelationship.ChildQuoteNumber))
                            rm.Parameters["@ChildQuoteNumber"].Value = DBNull.Value;
                        else
                            rm.Parameters["@ChildQuoteNumber"].Value = oRelationship.ChildQuoteNumber;
                        // SortOrderPosition is passed on unchanged as the link's sort order.
                        rm.Parameters["@SortOrder"].Value = oRelationship.SortOrderPosition;
                        rm.ExecuteNonQuery();
                    }
                }
            }
        }


        /// <summary>
        /// Updates the last modified date for a quote
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="quoteLastModified"></param>
        public override void UpdateQuoteLastModified(System.Guid quoteID, DateTime quoteLastModified)
        {
            // DateTime.MinValue means no date was given. A given date is sent as SmallDateTime,
            // which has minute precision and a much narrower range than DateTime, so a value
            // outside that range fails when sent.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = CreateCommand(conn, "UpdateQuoteLastModified", CommandType.StoredProcedure, trans))
                {
                    cmd.Parameters.AddWithValue("@QuoteID", quoteID);

                    // Only send the last modified if it was specified
                    if (quoteLastModified != DateTime.MinValue)
                        cmd.Parameters.Add("@LastModified", SqlDbType.SmallDateTime).Value = quoteLastModified;

                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// The selected column name comes from the enum value's text, formatted into the SQL. The
        /// query runs on a connection with no transaction.
        /// </summary>
        public override string GetLineItemMasterHashCode(LineItemMasterHashCodeTypes type, System.Guid LineItemMasterID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                string hashCode = string.Empty;

                // Write the command
                using (SqlCommand cmd = new SqlCommand(string.Format("Select {0} from LineItemMaster where LineItemMasterID = @LineItemMasterID", type), conn))
                {
                    SqlParameter param = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                    param.Value = LineItemMasterID;
                    cmd.Parameters.Add(param);
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // No matching row, or a NULL value, leaves the result as an empty string.
                        if (reader.Read() && !reader.IsDBNull(0))
                            hashCode = reader.GetString(0);
                    }
                }

                return hashCode;
            });
        }

        /// <summary>
        /// Sets integrationhashcode to NULL on every line item master row belonging to the quote,
        /// inside the retry object's transaction.
        /// </summary>
        public override void UpdateLineItemMasterIntegrationHashCodeToNullForQuote(System.Guid quoteID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Write the command
                using (SqlCommand cmd = new SqlCommand("update lineitemmaster set integrationhashcode = null where quoteid = @quoteID", conn, trans))
                {
                    var quoteIDParam = new SqlParameter("@quoteID", SqlDbType.UniqueIdentifier);
                    quoteIDParam.Value = quoteID;
                    cmd.Parameters.Add(quoteIDParam);
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Sets senttobackendsystem on every line item whose line item master belongs to the quote.
        /// The subquery joins lineitems to lineitemmaster and quotes to find them. The flag is
        /// stored as 1 for true and 0 for false.
        /// </summary>
        public override void UpdateLineItemMasterSentToBackendSystemForQuote(System.Guid quoteID, bool sentToBackendSystem)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Write the command
                StringBuilder query = new StringBuilder();
                query.AppendLine("update lineitems ");
                query.AppendLine("set senttobackendsystem = @SentToBackendSystem ");
                query.AppendLine("where lineitemid in (select lineitemid from lineitems ");
                query.AppendLine("inner join lineitemmaster on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid ");
                query.AppendLine("inner join quotes on quotes.quoteid = lineitemmaster.quoteid ");
                query.AppendLine("where quotes.quoteid = @quoteID) ");
                using (SqlCommand cmd = new SqlCommand(query.ToString(), conn, trans))
                {
                    cmd.Parameters.AddWithValue("@SentToBackendSystem", Convert.ToInt32(sentToBackendSystem));
                    cmd.Parameters.AddWithValue("@quoteID", quoteID);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        public WeltaRia.WebCommon.LineItemMasterHashCode GetLineItemMasterHashCode(System.Guid LineItemMasterID)
        {
            // Runs through m_oRetryNoEnlist and passes no transaction to the overload below.
            return m_oRetryNoEnlist.ExecuteWithRetry(conn => GetLineItemMasterHashCode(LineItemMasterID, conn));
        }

        /// <summary>
        /// Reads the three hash columns of one line item master. With no matching row, the returned
        /// object is freshly constructed with nothing set. A NULL column leaves its property unset.
        /// The column HashCodeLineItemNumbers is copied into the HashCodeLineNumbers property.
        /// </summary>
        public WeltaRia.WebCommon.LineItemMasterHashCode GetLineItemMasterHashCode(System.Guid LineItemMasterID, SqlConnection pplusConn)
        {
            // Create a new lineitem master object
            WeltaRia.WebCommon.LineItemMasterHashCode hashCode = new WeltaRia.WebCommon.LineItemMasterHashCode();

            // Write the command
            using (SqlCommand cmd = new SqlCommand("Select LineItemMasterID, HashCode, HashCodeNoLineItemNumbers, HashCodeLineItemNumbers from LineItemMaster " +
                                                   "where LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                SqlParameter param = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                param.Value = LineItemMasterID;
                cmd.Parameters.Add(param);
                cmd.CommandType = CommandType.Text;
                cmd.CommandTimeout = CommandTimeOut;
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        hashCode.LineItemMasterID = reader.GetGuid(0);
                        if (!reader.IsDBNull(1))
                            hashCode.HashCode = reader.GetString(1);
                        if (!reader.IsDBNull(2))
                            hashCode.HashCodeNoLineItemNumbers = reader.GetString(2);
                        if (!reader.IsDBNull(3))
                            hashCode.HashCodeLineNumbers = reader.GetString(3);

                    }
                }
            }
            return hashCode;
        }

        /// <summary>
        /// Same result shape as the overload above, but it comes from a stored procedure whose
        /// first three columns are read by position. LineItemMasterID is taken from the argument,
        /// not from the result.
        /// </summary>
        public override WeltaRia.WebCommon.LineItemMasterHashCode GetHashCodeEntryForLineItemMaster(System.Guid LineItemMasterID)
        {
            return m_oRetryNoEnlist.ExecuteWithRetry((conn) =>
            {
                WeltaRia.WebCommon.LineItemMasterHashCode hashCode = new WeltaRia.WebCommon.LineItemMasterHashCode();

                using (SqlCommand cmd = new SqlCommand("GetLineItemMasterHashCodeEntry", conn))
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@LineItemMasterID", LineItemMasterID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            hashCode.LineItemMasterID = LineItemMasterID;
                            if (!reader.IsDBNull(0))
                                hashCode.HashCode = reader.GetString(0);
                            if (!reader.IsDBNull(1))
                                hashCode.HashCodeNoLineItemNumbers = reader.GetString(1);
                            if (!reader.IsDBNull(2))
                                hashCode.HashCodeLineNumbers = reader.GetString(2);

                        }
                    }
                }

                return hashCode;
            });
        }

        /// <summary>
        /// Builds one entry per line item master of the quote, with the same NULL handling as the
        /// single-row read. A quote with no line item masters gives an empty list.
        /// </summary>
        public override WeltaRia.WebCommon.LineItemMasterHashCodeList GetHashCodesForQuote(System.Guid QuoteID)
        {
            return m_oRetryNoEnlist.ExecuteWithRetry((conn) =>
            {
                // Create a new lineitem master hashcode list
                WeltaRia.WebCommon.LineItemMasterHashCodeList hashCodes = new WeltaRia.WebCommon.LineItemMasterHashCodeList();

                // Write the command
                using (SqlCommand cmd = new SqlCommand("Select LineItemMasterID, HashCode, HashCodeNoLineItemNumbers, HashCodeLineItemNumbers from LineItemMaster " +
                                                       "where QuoteID = @QuoteID", conn))
                {
                    SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    param.Value = QuoteID;
                    cmd.Parameters.Add(param);
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            WeltaRia.WebCommon.LineItemMasterHashCode hashCode = new WeltaRia.WebCommon.LineItemMasterHashCode();

                            hashCode.LineItemMasterID = reader.GetGuid(0);
                            if (!reader.IsDBNull(1))
                                hashCode.HashCode = reader.GetString(1);
                            if (!reader.IsDBNull(2))
                                hashCode.HashCodeNoLineItemNumbers = reader.GetString(2);
                            if (!reader.IsDBNull(3))
                                hashCode.HashCodeLineNumbers = reader.GetString(3);

                            hashCodes.Add(hashCode);
                        }
                    }
                }

                return hashCodes;
            });
        }

        public override DateTime GetServerTime()
        {
            // The connection is passed through the overload chain, which ends with a null
            // transaction.
            return m_oRetry.ExecuteWithRetry(conn => GetServerTime(conn));
        }

        public DateTime GetServerTime(SqlConnection pplusConn)
        {
            return GetServerTime(pplusConn, null);
        }

        public DateTime GetServerTime(SqlConnection pplusConn, SqlTransaction trans)
        {
            // If the procedure returns no rows, DateTime.MaxValue is returned. If it returns
            // several rows, the last row's value wins.
            DateTime serverTime = DateTime.MaxValue;

            // Write the command
            using (SqlCommand cmd = new SqlCommand("GetServerTime", pplusConn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = CommandTimeOut;
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        serverTime = reader.GetDateTime(0);
                    }
                }
            }

            return serverTime;
        }
    }
}
