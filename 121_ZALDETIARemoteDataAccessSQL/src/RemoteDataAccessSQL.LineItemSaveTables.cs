/*
 * Writes a quote's and its line items' rows in several side tables over a connection and
 * transaction the caller supplies, and copies drawing-hash data from the database back onto line
 * objects already in memory. Most save paths go through a small dispatcher that checks whether the
 * object carries data and then calls either an upsert or a delete for that table. The upserts fill
 * a DataSet through a SqlDataAdapter whose commands come from a SqlCommandBuilder, edit the first
 * returned row or add a new one, and call Update. The load methods read every row for a quote into
 * a list, close the reader, and only then match rows to objects through dictionaries keyed by ID,
 * skipping rows with no match.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using System.Data.SqlClient;
using System.Data;
using ZALDETIA.StockUnitDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {

        /// <summary>
        /// Upserts the QuoteSpecialOrderUnit row for QuoteID from the quote's special-order
        /// properties. If the select returns several rows, only the first is edited; if it returns
        /// none, a new row keyed by QuoteID is inserted. Flags and status values are stored through
        /// Convert.ToInt32, so a bool becomes 1 or 0.
        /// </summary>
        private void SaveQuoteSpecialOrderUnit(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, System.Data.SqlClient.SqlConnection pplusConn, Guid QuoteID, System.Data.SqlClient.SqlTransaction trans)
        {
            DataSet ds = null;
            DataRow dr = null;
            bool update = false;

            // The command is enlisted in the caller's transaction; SqlClient refuses to run a
            // command on a connection with a pending local transaction unless that transaction is
            // assigned.
            SqlCommand myCommand = new SqlCommand("Select * from QuoteSpecialOrderUnit where QuoteID = @QuoteID", pplusConn, trans);
            SqlParameter perameter = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            perameter.Value = QuoteID;
            myCommand.Parameters.Add(perameter);

            myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            myCommand.CommandType = CommandType.Text;

            SqlDataAdapter adapter = new SqlDataAdapter(myCommand);
            ds = new DataSet();
            // Creating the builder attaches it to the adapter, which is what lets adapter.Update
            // generate the INSERT or UPDATE for the row changed below.
            SqlCommandBuilder cb = new SqlCommandBuilder(adapter);
            // AddWithKey loads the primary-key schema, which the builder needs to write an
            // UPDATE's WHERE clause, and gives the table its columns even when no row comes back,
            // so NewRow works on an empty result.
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "QuoteSpecialOrderUnit");

            // Example: one existing row means update is true and that row is edited in place; zero
            // rows means a detached new row that must be added before Update.
            if (ds.Tables[0].Rows.Count > 0)
            {
                update = true;
                dr = ds.Tables[0].Rows[0];
            }
            else
            {
                dr = ds.Tables[0].NewRow();
                dr["QuoteID"] = QuoteID;
                update = false;
            }

            // Each property is converted to an int before being stored; true is written as 1 and
            // false as 0.
            dr["SpecialOrderApproval"] = System.Convert.ToInt32(oQuote.SpecialOrderApproval);
            // Notes are compressed with Zip.ZipData before storage; null or zero-length notes
            // become NULL, so a reader has to treat NULL as no notes.
            if (oQuote.SpecialOrderApprovalNotes != null && oQuote.SpecialOrderApprovalNotes.Length > 0)
            {
                dr["SpecialOrderApprovalNotes"] = ZALDETIA.CommonLibrary.Zip.ZipData(oQuote.SpecialOrderApprovalNotes);
            }
            else
            {
                dr["SpecialOrderApprovalNotes"] = System.DBNull.Value;
            }
            // Attachment bytes are stored as given, without the compression used for notes and the
            // extra-fields XML.
            if (oQuote.SpecialOrderAttachmentData != null && oQuote.SpecialOrderAttachmentData.Length > 0)
            {
                dr["SpecialOrderAttachmentData"] = oQuote.SpecialOrderAttachmentData;
            }
            else
            {
                dr["SpecialOrderAttachmentData"] = System.DBNull.Value;
            }
            if (oQuote.SpecialOrderAttachmentFileName != null && oQuote.SpecialOrderAttachmentFileName.Length > 0)
            {
                dr["SpecialOrderAttachmentFileName"] = oQuote.SpecialOrderAttachmentFileName;
            }
            else
            {
                dr["SpecialOrderAttachmentFileName"] = System.DBNull.Value;
            }
            // Extra-fields XML is compressed like the notes; an empty value is written as NULL.
            if (oQuote.SpecialOrderExtraFieldsXml != null && oQuote.SpecialOrderExtraFieldsXml.Length > 0)
            {
                dr["SpecialOrderExtraFieldsXml"] = ZALDETIA.CommonLibrary.Zip.ZipData(oQuote.SpecialOrderExtraFieldsXml);
            }
            else
            {
                dr["SpecialOrderExtraFieldsXml"] = System.DBNull.Value;
            }
            dr["SpecialOrderProcessComplete"] = System.Convert.ToInt32(oQuote.SpecialOrderProcessComplete);
            dr["SpecialOrderQuote"] = System.Convert.ToInt32(oQuote.SpecialOrderQuote);
            dr["SpecialOrderQuoteSoft"] = System.Convert.ToInt32(oQuote.SpecialOrderQuoteSoft);
            dr["SpecialOrderStatusID"] = System.Convert.ToInt32(oQuote.SpecialOrderStatusID);
            dr["SpecialOrderWorkStatus"] = System.Convert.ToInt32(oQuote.SpecialOrderWorkStatus);
            dr["SpecialOrderUserRequestedReview"] = System.Convert.ToInt32(oQuote.SpecialOrderUserRequestedReview);
            dr["SpecialOrderQuantityReapproval"] = System.Convert.ToInt32(oQuote.SpecialOrderQuantityReapproval);

            // DateTime.MinValue serves as the unset marker for the expiry date and is written as
            // NULL.
            if (oQuote.SpecialOrderExpireDate != DateTime.MinValue)
            {
                dr["SpecialOrderExpireDate"] = oQuote.SpecialOrderExpireDate;
            }
            else
            {
                dr["SpecialOrderExpireDate"] = DBNull.Value;
            }

            // Only a new row needs adding; an existing row is already in the table and is marked
            // Modified by the assignments above.
            if (update == false)
            {
                ds.Tables[0].Rows.Add(dr);
            }
            // Update sends one INSERT or one UPDATE, depending on the row's state, inside the
            // caller's transaction.
            adapter.Update(ds, "QuoteSpecialOrderUnit");
        }



        /// <summary>
        /// Saves the side tables of one line item master in a fixed order, all in the same
        /// transaction. The special-order unit and the drawing image are each either upserted or
        /// deleted. Reorder details, associated product groups and the SKU identifier are written
        /// only when present; when they are absent, this method neither writes nor removes anything
        /// for them.
        /// </summary>
        private void SaveLineItemMasterSchemaVersionTwoTables(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, System.Data.SqlClient.SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {

            
            SaveLineItemMasterSpecialOrderUnit(oLIM, pplusConn, trans);

            SaveLineItemMasterUnitDrawingImage(oLIM, pplusConn, quoteLastModified, trans);

            SaveLineItemMasterTouchQuoteTabletInformation(oLIM, pplusConn, trans);

            SaveLineItemMasterTouchQuoteTakeoffData(oLIM, pplusConn, trans);

            SaveLineItemMaster360LineInformation(oLIM, pplusConn, trans);

            SaveLineItemMasterMyBuildInformation(oLIM, pplusConn, trans);

            // Reorder details are saved under the master's ID only when the object is non-null.
            if(oLIM.ReorderDetails != null)
            {
                LineItemMasterReorderDetailsSave(oLIM.ReorderDetails, oLIM.LineItemMasterID, pplusConn, trans);
            }
            

            // A null or empty group list skips the save, so stored groups are left as they are.
            if (oLIM.AssociatedProductGroups != null && oLIM.AssociatedProductGroups.Count > 0)
            {
                SaveLIMAssociatedProductGroups(oLIM, pplusConn, trans);
            }

            // An empty or null SKU identifier skips the upsert and leaves any stored mapping
            // unchanged.
            if (!String.IsNullOrEmpty(oLIM.SKUIdentifier))
            {
                SaveLineItemMasterSKUIdentifier(oLIM, pplusConn, trans);
            }
        }


        private void SaveLineItemMasterSKUIdentifier(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, SqlConnection pplusConn, SqlTransaction trans)
        {
            // A single batch updates the mapping row if one exists for the master and inserts it
            // otherwise, so the method can be called on every save without checking first.
            string cmdText = @"IF EXISTS (SELECT LineItemMasterID FROM LineItemMasterToSKUIdentifier WHERE LineItemMasterID = @limID)
                           BEGIN
                              UPDATE LineItemMasterToSKUIdentifier
                              SET SKUIdentifier = @SKUIdentifier
                              WHERE LineItemMasterID = @limID
                           END
                           ELSE
                           BEGIN
                              INSERT INTO LineItemMasterToSKUIdentifier
                              (LineItemMasterID, SKUIdentifier)
                              VALUES
                              (@limID, @SKUIdentifier)
                           END";

            // The using block disposes the command once the batch has run.
            using (SqlCommand cmd = new SqlCommand(cmdText, pplusConn, trans))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("limID", lim.LineItemMasterID);
                cmd.Parameters.AddWithValue("SKUIdentifier", lim.SKUIdentifier);
                cmd.ExecuteNonQuery();
            }
        }


        /// <summary>
        /// A master with an image gets its drawing row upserted; a master without one has every
        /// drawing row for its ID deleted.
        /// </summary>
        private void SaveLineItemMasterUnitDrawingImage(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, System.Data.SqlClient.SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            if (oLIM.GetImage() != null)
            {
                SaveLineItemMasterUnitDrawingImage(oLIM, pplusConn, oLIM.LineItemMasterID, quoteLastModified, trans);
            }
            else
            {
                DeleteLineItemMasterUnitDrawingImage(oLIM.LineItemMasterID, pplusConn, trans);
            }
        }

        /// <summary>
        /// A non-empty native special drawing is upserted; a null or zero-length one removes the
        /// master's special-order unit rows.
        /// </summary>
        private void SaveLineItemMasterSpecialOrderUnit(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oLIM.SpecialUnitDrawingNative != null && oLIM.SpecialUnitDrawingNative.Length > 0)
            {
                SaveLineItemMasterSpecialOrderUnitInformation(oLIM, pplusConn, trans);
            }
            else
            {
                DeleteLineItemMasterSpecialOrderUnit(oLIM.LineItemMasterID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Deletes all special-order unit rows for the master; when none exist, zero rows are
        /// affected and no error is raised.
        /// </summary>
        private void DeleteLineItemMasterSpecialOrderUnit(Guid lineItemMasterID, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("delete FROM LineItemMasterSpecialOrderUnit where LineItemMasterID = @LineItemMasterID", pplusConn, trans);
            SqlParameter perameter = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
            perameter.Value = lineItemMasterID;
            myCommand.Parameters.Add(perameter);

            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Removes every drawing image row for the master; this is the branch taken when GetImage
        /// returns null.
        /// </summary>
        private void DeleteLineItemMasterUnitDrawingImage(Guid lineItemMasterID, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("delete FROM LineItemMasterUnitDrawingImage where LineItemMasterID = @LineItemMasterID", pplusConn, trans);
            SqlParameter perameter = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
            perameter.Value = lineItemMasterID;
            myCommand.Parameters.Add(perameter);

            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Upserts the LineItemMasterUnitDrawingImage row for lineItemMasterID, encoding the
        /// master's image as PNG and compressing it. The explicit lineItemMasterID is used both for
        /// the lookup and for a new row's key, so it should equal oLIM.LineItemMasterID.
        /// </summary>
        private void SaveLineItemMasterUnitDrawingImage(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, System.Data.SqlClient.SqlConnection pplusConn, Guid lineItemMasterID, DateTime quoteLastModified, System.Data.SqlClient.SqlTransaction trans)
        {

            DataSet ds = null;

            DataRow dr = null;
            bool update = false;


            // The select lists ID with the other columns; with AddWithKey this gives the builder
            // the key it needs to update the row.
            SqlCommand myCommand = new SqlCommand("Select ID, LineItemMasterID, UnitDrawingImage, QuoteLastModified from LineItemMasterUnitDrawingImage where LineItemMasterID = @LineItemMasterID", pplusConn, trans);
            SqlParameter perameter = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
            perameter.Value =lineItemMasterID; 
            myCommand.Parameters.Add(perameter);
            
            myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            myCommand.CommandType = CommandType.Text;
           
            SqlDataAdapter adapter = new SqlDataAdapter(myCommand);
            ds = new DataSet();
            SqlCommandBuilder cb = new SqlCommandBuilder(adapter);
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "LineItemMasterUnitDrawingImage");

            // Example: with an existing row, the image and timestamp are overwritten; with none, a
            // row keyed by lineItemMasterID is created.
            if (ds.Tables[0].Rows.Count > 0)
            {
                update = true;
                dr = ds.Tables[0].Rows[0];
            }
            else
            {
                dr = ds.Tables[0].NewRow();

                dr["LineItemMasterID"] = lineItemMasterID;
                update = false;
            }
            
           
            // When no image is present, UnitDrawingImage keeps its stored value on an update, or
            // stays NULL on a new row.
            if (oLIM.GetImage() != null)
            {
                // The image is saved as PNG into memory, and the whole stream is copied into a
                // byte array sized to the stream length before compression.
                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                oLIM.GetImage().Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                byte[] bdata = new byte[ms.Length];
                // Saving leaves the stream position at the end; without rewinding, Read would
                // return no bytes and the array would stay all zeros.
                ms.Position = 0;
                ms.Read(bdata, 0, (int)ms.Length);
                dr["UnitDrawingImage"] = ZALDETIA.CommonLibrary.Zip.ZipData(bdata);
                
            }

            // The quote's last-modified time is stamped on every save, whether or not a new image
            // was written.
            dr["QuoteLastModified"] = quoteLastModified;
            if (update == false)
            {
                ds.Tables[0].Rows.Add(dr);
            }
            // Sends the INSERT or UPDATE for the single row through the generated commands.
            adapter.Update(ds, "LineItemMasterUnitDrawingImage");
        }


        /// <summary>
        /// Saves the line item special order unit information.
        /// </summary>
        /// <param name="oMaster">The line item master.</param>
        private void SaveLineItemMasterSpecialOrderUnitInformation(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oMaster, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            // Upserts the master's LineItemMasterSpecialOrderUnit row in the same fill-edit-update
            // way as the drawing image. The native drawing bytes are written as given into
            // SpecialUnitDrawingComp, and SpecialUnitDrawingSet is converted to an int.
            DataSet ds = null;
            DataRow dr = null;
            bool update = false;

            
            // The select includes ID so that, with AddWithKey, the builder can produce an UPDATE
            // keyed on it.
            SqlCommand myCommand = new SqlCommand("Select ID, LineItemMasterID, SpecialUnitDrawingComp,SpecialUnitDrawingSet from LineItemMasterSpecialOrderUnit where LineItemMasterID = @LineItemMasterID", pplusConn, trans);
            SqlParameter perameter = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
            perameter.Value = oMaster.LineItemMasterID;
            myCommand.Parameters.Add(perameter);
            
            myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            myCommand.CommandType = CommandType.Text;

            SqlDataAdapter adapter = new SqlDataAdapter(myCommand);
            ds = new DataSet();
            SqlCommandBuilder cb = new SqlCommandBuilder(adapter);
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "LineItemMasterSpecialOrderUnit");
            
            // An existing row is edited; otherwise a new row is created and keyed by the master
            // ID.
            if (ds.Tables[0].Rows.Count > 0)
            {
                update = true;
                dr = ds.Tables[0].Rows[0];
            }
            else
            {
                dr = ds.Tables[0].NewRow();

                dr["LineItemMasterID"] = oMaster.LineItemMasterID;
                update = false;
            }



            // Through the dispatcher this branch always has data; the NULL branch only runs when
            // the method is called directly with an empty drawing.
            if (oMaster.SpecialUnitDrawingNative != null && oMaster.SpecialUnitDrawingNative.Length > 0)
            {
                dr["SpecialUnitDrawingComp"] = oMaster.SpecialUnitDrawingNative;
            }
            else
            {
                dr["SpecialUnitDrawingComp"] = DBNull.Value;
            }

            dr["SpecialUnitDrawingSet"] = Convert.ToInt32(oMaster.SpecialUnitDrawingSet);
            

            if (update == false)
            {
                ds.Tables[0].Rows.Add(dr);
            }
            adapter.Update(ds, "LineItemMasterSpecialOrderUnit");
        }


        #region Line Item Save Methods

        /// <summary>
        /// Saves five line-item side tables in order: colours, integration data, limitations,
        /// special-order unit, then drawing image. Each helper either upserts or deletes, so
        /// running this on every save keeps the tables in step with the object.
        /// </summary>
        private void SaveLineItemSchemaVersionTwoTables(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            SaveLineItemsColor(oLI, pplusConn, trans);
            SaveLineItemsIntegrationData(oLI, pplusConn, trans);
            SaveLineItemsLimitations(oLI, pplusConn, quoteLastModified, trans);
            SaveLineItemsSpecialOrderUnit(oLI, pplusConn, trans);
            SaveLineItemsUnitDrawingImage(oLI, pplusConn, quoteLastModified, trans);
        }

        /// <summary>
        /// Runs the line item's other save helpers in sequence on the same transaction.
        /// Installation charges are passed with the line ID and fixed remaining arguments: false,
        /// two empty Guids and an empty string.
        /// </summary>
        private void SaveLineItemSchemaIndependentFunctions(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            SaveLineItemProductGroupDates(oLI, pplusConn, trans);
            SaveLineItemSpecialOrderAttachment(oLI, pplusConn, trans);
            SaveLineItemsTaxes(oLI, pplusConn, trans);
            SaveLineItemsNotes(oLI, pplusConn, trans);
            SaveLineItemAdditionalDrawings(oLI, pplusConn, trans);
            SaveLineItemTouchTimes(oLI, pplusConn, trans);
            SaveLineItemWarranties(oLI, pplusConn, trans);
            
            SaveLineLevelInstallationCharges(oLI.LineItemID, oLI.InstallationCharges, false, Guid.Empty, string.Empty, Guid.Empty, pplusConn, trans);
            SaveLineItemRetentions(oLI, pplusConn, trans);
            SaveLineItemHeldItems(oLI, pplusConn, trans);
            SaveLineItemTwoStepCompanyDiscounts(oLI, pplusConn, trans);
        }
        
        /// <summary>
        /// Replaces the line item's product-group dates: the existing dates are always deleted
        /// first, then saved again only if at least one date is set.
        /// </summary>
        private void SaveLineItemProductGroupDates(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand = new SqlCommand("dbo.DeleteLineItemDates", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
            myCommand.ExecuteNonQuery();

            // With all six dates at DateTime.MinValue the line ends up with no stored dates,
            // because the delete above has already run.
            if (oLI.StartQuoteDate == DateTime.MinValue && oLI.StartOrderDate == DateTime.MinValue &&
                 oLI.StartShipDate == DateTime.MinValue && oLI.StopQuoteDate == DateTime.MinValue &&
                oLI.StopOrderDate == DateTime.MinValue && oLI.StopShipDate == DateTime.MinValue)
                return;

            // Only dates that are set become parameters. Example: with just StartQuoteDate set,
            // the procedure gets @LineItemID and @StartQuoteDate, and the other five take whatever
            // defaults the procedure declares.
            myCommand = new SqlCommand("dbo.SaveLineItemProductGroupDates", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
            if (oLI.StartQuoteDate != DateTime.MinValue)
                myCommand.Parameters.AddWithValue("@StartQuoteDate", GetValidSQLDateTime(oLI.StartQuoteDate));
            if (oLI.StartOrderDate != DateTime.MinValue)
                myCommand.Parameters.AddWithValue("@StartOrderDate", GetValidSQLDateTime(oLI.StartOrderDate));
            if (oLI.StartShipDate != DateTime.MinValue)
                myCommand.Parameters.AddWithValue("@StartShipDate", GetValidSQLDateTime(oLI.StartShipDate));
            if (oLI.StopQuoteDate != DateTime.MinValue)
                myCommand.Parameters.AddWithValue("@StopQuoteDate", GetValidSQLDateTime(oLI.StopQuoteDate));
            if (oLI.StopOrderDate != DateTime.MinValue)
                myCommand.Parameters.AddWithValue("@StopOrderDate", GetValidSQLDateTime(oLI.StopOrderDate));
            if (oLI.StopShipDate != DateTime.MinValue)
                myCommand.Parameters.AddWithValue("@StopShipDate", GetValidSQLDateTime(oLI.StopShipDate));
            myCommand.ExecuteNonQuery();
        }


        /// <summary>
        /// A null or empty colour list deletes the line's stored colours instead of saving.
        /// </summary>
        private void SaveLineItemsColor(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oLI.LineColors != null && oLI.LineColors.Count > 0)
            {
                SaveLineItemsColor(oLI.LineColors, oLI.LineItemID, pplusConn, trans);
            }
            else
            {
                DeleteLineItemsColor(oLI.LineItemID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Integration data is saved only when the array is non-empty; otherwise the line's stored
        /// integration data is removed.
        /// </summary>
        private void SaveLineItemsIntegrationData(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oLI.IntegrationData != null && oLI.IntegrationData.Length > 0)
            {
                SaveLineItemsIntegrationData(oLI.IntegrationData, oLI.LineItemID, pplusConn, trans);
            }
            else
            {
                DeleteLineItemsIntegrationData(oLI.LineItemID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Only a null LimitationsNative leads to a delete; an empty array still goes to the save
        /// overload.
        /// </summary>
        private void SaveLineItemsLimitations(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            if (oLI.LimitationsNative != null)
            {
                SaveLineItemsLimitations(oLI.LimitationsNative, oLI.LineItemID, pplusConn, quoteLastModified, trans);
            }
            else
            {
                DeleteLineItemsLimitations(oLI.LineItemID, pplusConn, trans);
            }
        }

        /// <summary>
        /// HasSpecialOrderData decides between the upsert and removing the line's special-order
        /// unit rows.
        /// </summary>
        private void SaveLineItemsSpecialOrderUnit(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oLI.HasSpecialOrderData())
            {
                SaveLineItemsSpecialOrderUnit(oLI, pplusConn, oLI.LineItemID, trans);
            }
            else
            {
                DeleteLineItemsSpecialOrderUnit(oLI.LineItemID, pplusConn, trans);
            }
        }

        #endregion

        #region Applty Line Item Properties Normalized

        /// <summary>
        /// Loads additional drawings for every master in the quote and appends them to the masters'
        /// AdditionalDrawings lists. Returns true only when at least one row matched a master in
        /// lineMapping. Rows are read into a list first, so the reader is closed before any object
        /// is changed.
        /// </summary>
        private bool LoadQuoteLineItemMasterAdditionalDrawings(SqlConnection conn, Guid quoteId,
            Dictionary<Guid, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster> lineMapping)
        {
            bool listsPopulated = false;



            List<Tuple<Guid, ZALDETIA.CommonLibrary.Quotation.LineItemDrawing>> addDrawing = new List<Tuple<Guid, ZALDETIA.CommonLibrary.Quotation.LineItemDrawing>>();

            using (SqlCommand myCommand = conn.CreateCommand())
            {

                // The join on LineItemMaster limits the rows to masters of the given quote, since
                // the drawings table is keyed only by master ID.
                myCommand.CommandText = "Select LIMAD.LineItemMasterID," +
                                                 "LIMAD.DrawingSection," +
                                                 "LIMAD.DisplayName," +
                                                 "LIMAD.PrimaryDrawing," +
                                                 "LIMAD.UnitDrawingComp," +
                                                 "LIMAD.UnitDrawingHashCode," +
                                                 "LIMAD.UnitDrawingHashCodeCheckDigit," +
                                                 "LIMAD.SpecialUnitDrawingComp," +
                                                 "LIMAD.SpecialUnitDrawingSet," +
                                                 "LIMAD.Windows from LineItemMasterAdditionalDrawings LIMAD INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMAD.LineItemMasterID where LIM.QuoteID = @QuoteID";
                myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                myCommand.Parameters.AddWithValue("@QuoteID", quoteId);

                // Each row becomes one drawing built by ReadAdditionalDrawing, paired with its
                // master ID for matching after the reader is closed.
                using (SqlDataReader reader = myCommand.ExecuteReader())
                {

                    while (reader.Read())
                    {
                        Guid lineItemMasterId = (Guid) reader["LineItemMasterID"];

                        bool nullEntry;
                        var newDrawing = this.ReadAdditionalDrawing(reader, out nullEntry);
                        addDrawing.Add(new Tuple<Guid, ZALDETIA.CommonLibrary.Quotation.LineItemDrawing>(lineItemMasterId, newDrawing));
                    }
                }
            }

            // Drawings are appended without clearing first, so the lists should start empty to
            // avoid duplicates; a master ID missing from lineMapping is skipped.
            foreach (var addDraw in addDrawing)
            {
                var value = addDraw.Item2;
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItem;

                if (lineMapping.TryGetValue(addDraw.Item1, out lineItem))
                {
                    lineItem.AdditionalDrawings.Add(value);
                    listsPopulated = true;
                }
            }

            return listsPopulated;
        }

        /// <summary>
        /// Copies unit drawing hash data onto the quote's line items. The inner joins return only
        /// lines whose hash code and check digit match a UnitDrawingHashes row, so other lines keep
        /// their current values.
        /// </summary>
        private void LoadQuoteLineItemHashDrawings(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, string, int, byte[]>> lineHashDatas = new List<Tuple<Guid, string, int, byte[]>>();

            using (SqlCommand myCommand = conn.CreateCommand())
            {

                myCommand.CommandText = "SELECT LI.LineItemID,LI.UnitDrawingHashCode,LI.UnitDrawingHashCodeCheckDigit,UDH.UnitDrawingComp FROM LineItems LI INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID INNER JOIN UnitDrawingHashes UDH ON LI.UnitDrawingHashCode = UDH.HashCode AND LI.UnitDrawingHashCodeCheckDigit = UDH.CheckSum WHERE LIM.QuoteID = @QuoteID";
                myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                myCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader reader = myCommand.ExecuteReader())
                {
                    // The casts expect non-null columns; a NULL UnitDrawingComp arrives as DBNull,
                    // which cannot be cast to byte[].
                    while (reader.Read())
                    {
                        var lineItemId = (Guid) reader["LineItemID"];
                        var hashcode = (string) reader["UnitDrawingHashCode"];
                        var checkdigit = (int) reader["UnitDrawingHashCodeCheckDigit"];
                        var compressedhash = (byte[]) reader["UnitDrawingComp"];

                        lineHashDatas.Add(new Tuple<Guid, string, int, byte[]>(lineItemId, hashcode, checkdigit, compressedhash));
                    }
                }
            }

            // The mapping holds LineItemMetaData containers, so the line object is reached through
            // LineItemObject; IDs not in the mapping are ignored.
            foreach (Tuple<Guid, string, int, byte[]> tup in lineHashDatas)
            {
                LineItemMetaData container;

                if (childLineMapping.TryGetValue(tup.Item1, out container))
                {
                    ZALDETIA.CommonLibrary.Quotation.clsLineItem item = container.LineItemObject;

                    item.UnitDrawingHashCode = tup.Item2;
                    item.UnitDrawingHashCheckDigit = tup.Item3;
                    item.SerializedDrawingPrimesNative = tup.Item4;
                }
            }
        }

        /// <summary>
        /// Does the same hash load for line item masters: master ID, hash code, check digit and
        /// compressed drawing, matched through lineMapping.
        /// </summary>
        private void LoadQuoteLineItemMasterHashDrawings(SqlConnection conn, Guid QuoteID, Dictionary<Guid, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster> lineMapping)
        {
            List<Tuple<Guid, string, int, byte[]>> lineHashDatas = new List<Tuple<Guid, string, int, byte[]>>();

            using (SqlCommand myCommand = conn.CreateCommand())
            {

                myCommand.CommandText = "SELECT LIM.LineItemMasterID,LIM.UnitDrawingHashCode,LIM.UnitDrawingHashCodeCheckDigit,UDH.UnitDrawingComp FROM LineItemMaster LIM INNER JOIN UnitDrawingHashes UDH ON LIM.UnitDrawingHashCode = UDH.HashCode AND LIM.UnitDrawingHashCodeCheckDigit = UDH.CheckSum WHERE LIM.QuoteID = @QuoteID";
                myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                myCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader reader = myCommand.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var lineMasterId = (Guid) reader["LineItemMasterID"];
                        var hashcode = (string) reader["UnitDrawingHashCode"];
                        var checkdigit = (int) reader["UnitDrawingHashCodeCheckDigit"];
                        var compressedhash = (byte[]) reader["UnitDrawingComp"];

                        lineHashDatas.Add(new Tuple<Guid, string, int, byte[]>(lineMasterId, hashcode, checkdigit, compressedhash));
                    }
                }
            }

            // Matched masters receive the hash code, check digit and the compressed drawing bytes;
            // unmatched IDs are skipped.
            foreach (Tuple<Guid, string, int, byte[]> tup in lineHashDatas)
            {
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster item;

                if (lineMapping.TryGetValue(tup.Item1, out item))
                {
                    item.UnitDrawingHashCode = tup.Item2;
                    item.UnitDrawingHashCheckDigit = tup.Item3;
                    item.SerializedDrawingPrimesNative = tup.Item4;
                }
            }
        }

        /// <summary>
        /// Fills hash data into masters' additional drawings, matching first by master ID and then
        /// by DrawingSection. It only updates drawings already in AdditionalDrawings, so it has to
        /// run after LoadQuoteLineItemMasterAdditionalDrawings, or the inner loop finds nothing.
        /// </summary>
        private void LoadQuoteLineItemMasterAdditionalDrawingHashDrawings(SqlConnection conn, Guid QuoteID, Dictionary<Guid, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster> lineMapping)
        {
            List<Tuple<Guid, int, string, int, byte[]>> lineHashDatas = new List<Tuple<Guid, int, string, int, byte[]>>();

            using (SqlCommand myCommand = conn.CreateCommand())
            {

                myCommand.CommandText = "SELECT LIMAD.LineItemMasterID,LIMAD.DrawingSection,LIMAD.UnitDrawingHashCode,LIMAD.UnitDrawingHashCodeCheckDigit,UDH.UnitDrawingComp FROM LineItemMasterAdditionalDrawings LIMAD INNER JOIN UnitDrawingHashes UDH ON LIMAD.UnitDrawingHashCode = UDH.HashCode AND LIMAD.UnitDrawingHashCodeCheckDigit = UDH.CheckSum INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMAD.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                myCommand.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                myCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader reader = myCommand.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var lineMasterId = (Guid) reader["LineItemMasterID"];
                        var section = (int) reader["DrawingSection"];
                        var hashcode = (string) reader["UnitDrawingHashCode"];
                        var checkdigit = (int) reader["UnitDrawingHashCodeCheckDigit"];
                        var compressedhash = (byte[]) reader["UnitDrawingComp"];

                        lineHashDatas.Add(new Tuple<Guid, int, string, int, byte[]>(lineMasterId, section, hashcode, checkdigit, compressedhash));
                    }
                }
            }

            // Each row updates at most one drawing. Example: a master with drawings in sections 1
            // and 2 and a row for section 2 updates only the second; if two drawings shared a
            // section, only the first would change.
            foreach (var tup in lineHashDatas)
            {
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster item;

                if (lineMapping.TryGetValue(tup.Item1, out item))
                {
                    foreach (var add in item.AdditionalDrawings)
                    {
                        if (add.DrawingSection == tup.Item2)
                        {
                            add.UnitDrawingHashCode = tup.Item3;
                            add.UnitDrawingHashCheckDigit = tup.Item4;
                            add.SerializedDrawingPrimesNative = tup.Item5;
                            break;
                        }
                    }
                }
            }
        }

        #endregion

    }
}
