/*
 * Saves and loads line-item data in SQL Server for quotes. Special-order details and unit drawing
 * images are upserted through a DataAdapter, and notes and PO line items go through stored
 * procedures. Each save method runs on the connection and transaction the caller passes in, so its
 * writes commit or roll back with that transaction. PO line items are loaded either for a whole
 * quote or for a single line item. Both load paths share ReadPOLineItem, so every query feeding it
 * must return columns in its ordinal order. The attribute-history XML before and after a
 * configuration change is built or fetched. Several hash lookups are forwarded to
 * m_oUnitConfigurationDataAccess or run through m_oRetry.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text;
using System.Windows.Forms;
using FENMERO.ParadigmSqlRetry.SqlServer;
using FENMERO.UnitConfigurationDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using Newtonsoft.Json;
#endregion


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Save Unit Functions

        /// <summary>
        /// Writes the special-order fields of oLI to the LineItemsSpecialOrderUnit row for
        /// lineItemID, and inserts that row when it is absent. It fills a DataSet from the table,
        /// edits the first matching row or a new one, and lets SqlCommandBuilder generate the
        /// INSERT or UPDATE when Update runs. Nothing is committed here; the caller's transaction
        /// decides.
        /// </summary>
        private void SaveLineItemsSpecialOrderUnit(clsLineItem oLI, SqlConnection pplusConn, Guid lineItemID, SqlTransaction trans)
        {
            DataSet pplusDSet;
            DataRow pplusdRow;
            bool existingID = false;
            // Selecting every column gives the DataSet the table's full schema. Each column name
            // assigned below must exist there, or the DataRow indexer throws.
            SqlCommand pplusCommand = new SqlCommand("Select * from LineItemsSpecialOrderUnit where LineItemID = @LineItemID", pplusConn, trans);
            SqlParameter parIDl = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
            parIDl.Value = lineItemID;
            pplusCommand.Parameters.Add(parIDl);
            pplusCommand.CommandTimeout = CommandTimeOut;
            pplusCommand.CommandType = CommandType.Text;
            SqlDataAdapter pplusAdapter = new SqlDataAdapter(pplusCommand);
            pplusDSet = new DataSet();
            SqlCommandBuilder pplusCommandBuilder = new SqlCommandBuilder(pplusAdapter);
            // AddWithKey loads the primary key into the schema. SqlCommandBuilder needs key
            // information to build the WHERE clause of its UPDATE, so without it Update on an
            // existing row fails.
            pplusAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            pplusAdapter.Fill(pplusDSet, "LineItemsSpecialOrderUnit");
            // Only Rows[0] is edited when rows match; any further rows with the same LineItemID
            // are left as they are.
            if (pplusDSet.Tables[0].Rows.Count > 0)
            {
                existingID = true;
                pplusdRow = pplusDSet.Tables[0].Rows[0];
            }
            else
            {
                // NewRow gives a detached row with the table's schema. It becomes an INSERT only
                // when it is added to the table at the end, after every column has been filled.
                pplusdRow = pplusDSet.Tables[0].NewRow();
                pplusdRow["LineItemID"] = lineItemID;
                existingID = false;
            }
            // Because of Trim, a whitespace-only document such as "   " is stored as NULL here.
            // The internal notes below use IsNullOrEmpty, so "   " there is zipped and stored.
            if (oLI.SpecialOrderChangesDocument != null && oLI.SpecialOrderChangesDocument.Trim().Length > 0)
            {
                pplusdRow["SpecialOrderChangesDocumentComp"] = Zip.ZipData(oLI.SpecialOrderChangesDocument);
            }
            else
            {
                pplusdRow["SpecialOrderChangesDocumentComp"] = DBNull.Value;
            }
            if (!string.IsNullOrEmpty(oLI.SpecialOrderChangesInternalNotes))
            {
                pplusdRow["SpecialOrderChangesInternalNotesComp"] = Zip.ZipData(oLI.SpecialOrderChangesInternalNotes);
            }
            else
            {
                pplusdRow["SpecialOrderChangesInternalNotesComp"] = DBNull.Value;
            }
            // Flags and enum-like values are stored as integers through Convert.ToInt32; for a
            // bool, true becomes 1 and false becomes 0.
            pplusdRow["SpecialOrderApproval"] = Convert.ToInt32(oLI.SpecialOrderApproval);
            // DateTime.MinValue marks an unset date and is stored as NULL. Each date column below
            // follows the same rule.
            if (oLI.SpecialOrderExpireDate != DateTime.MinValue)
            {
                pplusdRow["SpecialOrderExpireDate"] = oLI.SpecialOrderExpireDate;
            }
            else
            {
                pplusdRow["SpecialOrderExpireDate"] = DBNull.Value;
            }
            pplusdRow["SpecialOrderCanCopy"] = Convert.ToInt32(oLI.SpecialOrderCanCopy);
            // Integration data, BOM, routing, the not-approved changes and the extra-fields XML
            // are all compressed with Zip.ZipData before storage. A null or zero-length value is
            // stored as NULL instead.
            if (oLI.SpecialOrderIntegrationData != null && oLI.SpecialOrderIntegrationData.Length > 0)
            {
                pplusdRow["SpecialOrderIntegrationDataComp"] = Zip.ZipData(oLI.SpecialOrderIntegrationData);
            }
            else
            {
                pplusdRow["SpecialOrderIntegrationDataComp"] = DBNull.Value;
            }
            // The native drawing bytes go into the Comp column as given, with no ZipData call
            // here, unlike the text fields around it.
            if (oLI.SpecialUnitDrawingNative != null && oLI.SpecialUnitDrawingNative.Length > 0)
            {
                pplusdRow["SpecialUnitDrawingComp"] = oLI.SpecialUnitDrawingNative;
            }
            else
            {
                pplusdRow["SpecialUnitDrawingComp"] = DBNull.Value;
            }
            if (oLI.SpecialOrderBOM != null && oLI.SpecialOrderBOM.Length > 0)
            {
                pplusdRow["SpecialOrderBOMComp"] = Zip.ZipData(oLI.SpecialOrderBOM);
            }
            else
            {
                pplusdRow["SpecialOrderBOMComp"] = DBNull.Value;
            }
            if (oLI.SpecialOrderRouting != null && oLI.SpecialOrderRouting.Length > 0)
            {
                pplusdRow["SpecialOrderRoutingComp"] = Zip.ZipData(oLI.SpecialOrderRouting);
            }
            else
            {
                pplusdRow["SpecialOrderRoutingComp"] = DBNull.Value;
            }
            if (oLI.SpecialOrderApprovalDate != DateTime.MinValue)
            {
                pplusdRow["SpecialOrderApprovalDate"] = oLI.SpecialOrderApprovalDate;
            }
            else
            {
                pplusdRow["SpecialOrderApprovalDate"] = DBNull.Value;
            }
            pplusdRow["SpecialUnitPricingSet"] = Convert.ToInt32(oLI.SpecialUnitPricingSet);
            if (oLI.SpecialOrderEmailSent != DateTime.MinValue)
            {
                pplusdRow["SpecialOrderEmailSent"] = oLI.SpecialOrderEmailSent; // this is the time in cst/CDT
            }
            else
            {
                pplusdRow["SpecialOrderEmailSent"] = DBNull.Value;
            }
            pplusdRow["SpecialOrderOpened"] = Convert.ToInt32(oLI.SpecialOrderOpened);
            if (oLI.SpecialOrderChangesNotApproved != null && oLI.SpecialOrderChangesNotApproved.Length > 0)
            {
                pplusdRow["SpecialOrderChangesNotApproved"] = Zip.ZipData(oLI.SpecialOrderChangesNotApproved);
            }
            else
            {
                pplusdRow["SpecialOrderChangesNotApproved"] = DBNull.Value;
            }
            pplusdRow["SpecialUnitDrawingSet"] = Convert.ToInt32(oLI.SpecialUnitDrawingSet);
            if (oLI.SpecialOrderAttachementFileName != null && oLI.SpecialOrderAttachementFileName.Length > 0)
            {
                pplusdRow["SpecialOrderAttachmentFileName"] = oLI.SpecialOrderAttachementFileName;
            }
            else
            {
                pplusdRow["SpecialOrderAttachmentFileName"] = DBNull.Value;
            }
            if (oLI.SpecialOrderAttachmentData != null && oLI.SpecialOrderAttachmentData.Length > 0)
            {
                pplusdRow["SpecialOrderAttachmentData"] = oLI.SpecialOrderAttachmentData; // don't zip it as e.g. pdf is already zipped, and not enough benefit from zipping.
            }
            else
            {
                pplusdRow["SpecialOrderAttachmentData"] = DBNull.Value;
            }
            if (oLI.SpecialOrderDate != DateTime.MinValue)
            {
                pplusdRow["SpecialOrderDate"] = oLI.SpecialOrderDate;
            }
            else
            {
                pplusdRow["SpecialOrderDate"] = DBNull.Value;
            }
            pplusdRow["SpecialOrderWorkStatus"] = Convert.ToInt32(oLI.SpecialOrderWorkStatus);
            pplusdRow["SpecialOrderSchedulingType"] = Convert.ToInt32(oLI.SpecialOrderSchedulingType);
            pplusdRow["SpecialOrderQuantityReapproval"] = Convert.ToInt32(oLI.SpecialOrderQuantityReapproval);
            if (oLI.SpecialOrderExtraFieldsXml != null && oLI.SpecialOrderExtraFieldsXml.Length > 0)
            {
                pplusdRow["SpecialOrderExtraFieldsXmlComp"] = Zip.ZipData(oLI.SpecialOrderExtraFieldsXml);
            }
            else
            {
                pplusdRow["SpecialOrderExtraFieldsXmlComp"] = DBNull.Value;
            }
            pplusdRow["SpecialOrderProcessComplete"] = Convert.ToInt32(oLI.SpecialOrderProcessComplete);
            pplusdRow["SpecialOrderStatusIDOriginal"] = Convert.ToInt32(oLI.SpecialOrderStatusIDOriginal);
            if (oLI.SpecialOrderCustomField1 != null && oLI.SpecialOrderCustomField1.Length > 0)
            {
                pplusdRow["SpecialOrderCustomField1"] = oLI.SpecialOrderCustomField1;
            }
            else
            {
                pplusdRow["SpecialOrderCustomField1"] = DBNull.Value;
            }

            // Only this custom field is length-limited. A value longer than 50 characters is cut
            // to its first 50, so a 60-character value keeps characters 0 to 49.
            // SpecialOrderCustomField1 is written at full length.
            if (oLI.SpecialOrderCustomField2 != null && oLI.SpecialOrderCustomField2.Length > 0)
            {
                if (oLI.SpecialOrderCustomField2.Length <= 50)
                {
                    pplusdRow["SpecialOrderCustomField2"] = oLI.SpecialOrderCustomField2;
                }
                else
                {
                    pplusdRow["SpecialOrderCustomField2"] = oLI.SpecialOrderCustomField2.Substring(0, 50);
                }
            }
            else
            {
                pplusdRow["SpecialOrderCustomField2"] = DBNull.Value;
            }
            pplusdRow["SpecialOrderStatusID"] = oLI.SpecialOrderStatusID;
            // Unlike the other flags, this one is stored through Convert.ToBoolean rather than as
            // an int.
            pplusdRow["OnceSpecialOrderApproved"] = Convert.ToBoolean(oLI.OnceSpecialOrderApproved);

            // These six values are copied straight across, with no mapping from empty to NULL.
            pplusdRow["SpecialOrderGlass"] = oLI.SpecialOrderGlass;
            pplusdRow["SpecialOrderGrilles"] = oLI.SpecialOrderGrilles;
            pplusdRow["SpecialOrderAccessory"] = oLI.SpecialOrderAccessory;
            pplusdRow["SpecialOrderOther"] = oLI.SpecialOrderOther;
            pplusdRow["SpecialOrderSize"] = oLI.SpecialOrderSize;
            pplusdRow["SpecialOrderWoodType"] = oLI.SpecialOrderWoodType;
            if (oLI.SpecialOrderLeadTime != null)
            {
                pplusdRow["SpecialOrderLeadTime"] = oLI.SpecialOrderLeadTime;
            }
            else
            {
                pplusdRow["SpecialOrderLeadTime"] = DBNull.Value;
            }
            
            // A fetched row already belongs to the table and is marked Modified by the edits
            // above. Adding it again would throw, so only the new row is added.
            if (!existingID)
            {
                pplusDSet.Tables[0].Rows.Add(pplusdRow);
            }
            // Update sends an INSERT for the added row or an UPDATE for the modified row, using
            // the commands built from the select above.
            pplusAdapter.Update(pplusDSet, "LineItemsSpecialOrderUnit");
        }
        /// <summary>
        /// Stores the drawing image of oLI as a zipped PNG in LineItemsUnitDrawingImage, together
        /// with quoteLastModified, using the same select, edit and update pattern as the
        /// special-order save. When GetImage returns null, an existing row keeps its stored image
        /// and only QuoteLastModified changes. A new row is then inserted with the image column
        /// left NULL.
        /// </summary>
        private void SaveLineItemsUnitDrawingImage(clsLineItem oLI, SqlConnection pplusConn, Guid lineItemID, DateTime quoteLastModified, SqlTransaction trans)
        {
            DataSet pplusDSet;
            DataRow pplusdRow;
            bool existingID = false;
            // The command builder derives its INSERT and UPDATE from these selected columns, so a
            // column must be listed here before it can be saved.
            SqlCommand pplusCommand = new SqlCommand("Select ID, LineItemID, UnitDrawingImage, QuoteLastModified from LineItemsUnitDrawingImage where LineItemID = @LineItemID", pplusConn, trans);
            SqlParameter parIDl = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
            parIDl.Value = lineItemID;
            pplusCommand.Parameters.Add(parIDl);
            pplusCommand.CommandTimeout = CommandTimeOut;
            pplusCommand.CommandType = CommandType.Text;
            SqlDataAdapter pplusAdapter = new SqlDataAdapter(pplusCommand);
            pplusDSet = new DataSet();
            SqlCommandBuilder pplusCommandBuilder = new SqlCommandBuilder(pplusAdapter);
            pplusAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            pplusAdapter.Fill(pplusDSet, "LineItemsUnitDrawingImage");
            if (pplusDSet.Tables[0].Rows.Count > 0)
            {
                existingID = true;
                pplusdRow = pplusDSet.Tables[0].Rows[0];
            }
            else
            {
                pplusdRow = pplusDSet.Tables[0].NewRow();
                pplusdRow["LineItemID"] = lineItemID;
                existingID = false;
            }
            if (oLI.GetImage() != null)
            {
                MemoryStream myStream = new MemoryStream();
                // The image is encoded as PNG into memory. The stream is then rewound to position
                // 0 so that the whole encoding is copied into a byte array of exactly the stream's
                // length before compression.
                oLI.GetImage().Save(myStream, System.Drawing.Imaging.ImageFormat.Png);
                byte[] imageBytes = new byte[myStream.Length];
                myStream.Position = 0;
                myStream.Read(imageBytes, 0, (int)myStream.Length);
                pplusdRow["UnitDrawingImage"] = ZALDETIA.CommonLibrary.Zip.ZipData(imageBytes);
            }
            // Set on every call, whether or not an image was written.
            pplusdRow["QuoteLastModified"] = quoteLastModified;
            if (!existingID)
            {
                pplusDSet.Tables[0].Rows.Add(pplusdRow);
            }
            pplusAdapter.Update(pplusDSet, "LineItemsUnitDrawingImage");
        }
        /// <summary>
        /// Sends the zipped notes to dbo.SaveLineItemsNotes on the caller's transaction. Whether
        /// that inserts or updates is left to the procedure.
        /// </summary>
        private void SaveLineItemsNotes(string Notes, Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Compress and convert Notes to Byte array
            SqlCommand cmd = new SqlCommand("dbo.SaveLineItemsNotes", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
            cmd.Parameters.AddWithValue("@Notes", Zip.ZipData(Notes));
            cmd.ExecuteNonQuery();
        }
        #endregion Save Unit Functions

        /// <summary>
        /// Returns the attribute XML from before and after a unit-configuration change. Both
        /// outputs stay null unless oldUnitConfigHashCode is non-null and either the hash or the
        /// check digit on lim differs from it. For example, old "H1"/7 against current "H1"/8
        /// differs by check digit alone, so both sides are fetched. The new side is serialized from
        /// the loaded configuration or read from the hash store. The old side is read from the
        /// history stored for this master.
        /// </summary>
        private void LoadOldAndNewAttributeHistoryXML(clsLineItemMaster lim, string oldUnitConfigHashCode, int oldUnitConfigChecksum, out string oldAttributeXML,
           out string newAttributeXML, SqlConnection conn, SqlTransaction trans)
        {
            newAttributeXML = null;
            oldAttributeXML = null;
            // this is a bit hacky, but because we don't know if this is a new line item or not, we dont know the oldUnitConfigHashCode
            // but we should be safe as the oldHashCode case is verified within this function.
            if (oldUnitConfigHashCode != null && (lim.UnitConfigurationHashCode != oldUnitConfigHashCode || lim.UnitConfigurationHashCheckDigit != oldUnitConfigChecksum))
            {
                // In the loaded case, newAttributeXML stays null if the configuration has no
                // WindowAndDoor configurator.
                if (lim.IsUnitConfigurationLoaded) // unit config is loaded already
                {
                    if (lim.ConfiguratorTypeCount(ConfiguratorTypes.WindowAndDoor) > 0) // There is a configuration
                    {
                        AttributeDisplayData oData = new AttributeDisplayData(lim, lim.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor), false, false);
                        newAttributeXML = oData.GetSerialization(true); // to save from old way of loading
                    }
                }
                else
                {
                    // Otherwise the new XML can only come from the stored history for the current
                    // hash, looked up with Guid.Empty instead of the master ID. A null or empty
                    // result leaves newAttributeXML null. Without hashing there is no source for
                    // it, so the method throws.
                    if (this.UseUnitConfigHashing)
                    {
                        byte[] data = m_oUnitConfigurationDataAccess.LoadAttributeHistoryXml(Guid.Empty, lim.UnitConfigurationHashCode, lim.UnitConfigurationHashCheckDigit, conn, trans);
                        if (data != null && data.Length > 0)
                        {
                            newAttributeXML = Zip.UnZipData(data);
                        }
                    }
                    else
                        throw new Exception("LOGIC ERROR - the configuration is not loaded, and it cannot be loaded from the DB. This might mean that the HASH has been manually deleted from the database!");
                }
                // restore the old XML tables, just in case the attributes have been changed in the configurator 
                byte[] pdata = m_oUnitConfigurationDataAccess.LoadAttributeHistoryXml(lim.LineItemMasterID, oldUnitConfigHashCode, oldUnitConfigChecksum, conn, trans);
                // The old side is fetched by this master's ID with the previous hash and check
                // digit, after whichever branch produced the new side. No stored data leaves
                // oldAttributeXML null.
                if (pdata != null && pdata.Length > 0)
                {
                    oldAttributeXML = Zip.UnZipData(pdata);
                }
            }
        }

        /// <summary>
        /// Forwards unchanged to m_oUnitConfigurationDataAccess; no connection or transaction from
        /// this class is passed.
        /// </summary>
        public override byte[] LoadUnitConfigHash(string hashCode, int checkDigit)
        {
            return m_oUnitConfigurationDataAccess.LoadUnitConfigHash(hashCode, checkDigit);
        }

        /// <summary>
        /// Runs the static loader through m_oRetry, which supplies the connection, and passes this
        /// instance's CommandTimeOut.
        /// </summary>
        private byte[] LoadUnitDrawingHash(string hashCode, int checkDigit)
        {
            return m_oRetry.ExecuteWithRetry((conn) => { return RemoteDataAccessSQLStatic.LoadUnitDrawingHash(hashCode, checkDigit, conn, CommandTimeOut); });
        }

        /// <summary>
        /// IDs 0 and 1 are built straight from the ClientNoteTypes enum without a query. The name
        /// is the enum member's name, so ID 1 yields NoteType equal to enum value 1 with that
        /// member's name. Any other ID, negatives included, is read from the ClientNoteTypes table.
        /// </summary>
        private ClientNoteType GetClientNoteType(int ID)
        {
            if (ID >= 0 && ID <= 1)
            {
                // dont both looking in the table for the old style values - there are 0, 1 in the table, but not used.
                return new ClientNoteType(ID, ((ZALDETIA.CommonLibrary.ClientNoteTypes)ID).ToString(), (ZALDETIA.CommonLibrary.ClientNoteTypes)ID);
            }
            else
            {
                return LoadClientNoteType(ID);
            }
        }

        /// <summary>
        /// Reads one ClientNoteTypes row by ID through m_oRetry. When no row matches, the freshly
        /// constructed ClientNoteType is returned unchanged, not null, so a missing ID can't be
        /// detected by a null check. The ordinal reads rely on the select order ID, Name, NoteType,
        /// and Name must be non-null or GetString throws.
        /// </summary>
        private ZALDETIA.CommonLibrary.ClientNoteType LoadClientNoteType(int ID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                ClientNoteType oClientNoteType = new ClientNoteType();
                using (SqlCommand myCommand = new SqlCommand("Select ID, Name, NoteType from ClientNoteTypes where ID = @ID", conn))
                {
                    myCommand.Parameters.AddWithValue("@ID", ID);
                    myCommand.CommandTimeout = CommandTimeOut;
                    myCommand.CommandType = CommandType.Text;
                    using (SqlDataReader myReader = myCommand.ExecuteReader())
                    {
                        if (myReader.Read())
                        {
                            oClientNoteType.ID = myReader.GetInt32(0);
                            oClientNoteType.Name = myReader.GetString(1);
                            oClientNoteType.NoteType = (ClientNoteTypes)myReader.GetInt32(2);
                        }
                    }
                }
                return oClientNoteType;
            });
        }

        /// <summary>
        /// Forwards unchanged, including the checkAttributeXML flag, to
        /// m_oUnitConfigurationDataAccess.
        /// </summary>
        public override bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXML)
        {
            return m_oUnitConfigurationDataAccess.UnitHashExists(hashCode, checkDigit, checkAttributeXML);
        }
        /// <summary>
        /// Uses the m_oRetry overload that supplies both a connection and a transaction, and hands
        /// both to the static check.
        /// </summary>
        public override bool UnitDrawingHashExists(string hashCode, int checkDigit)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) => { return RemoteDataAccessSQLStatic.UnitDrawingHashExists(hashCode, checkDigit, conn, CommandTimeOut, trans); });
        }

        #region POItems
        /// <summary>
        /// Given a quoteID, load all the blessed PO Line Items into the appropriate LineItem Objects
        /// </summary>
        /// <param name="QuoteID"></param>
        private void LoadQuotePOLineItem(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            // sql connection for the data reader is just too expensive, pull down the data, and then load it.
            List<Tuple<Guid, clsPOLineItem>> poLineItems = null;

            // Rows are collected here first, and the line items are assigned only after the reader
            // has been disposed.
            poLineItems = new List<Tuple<Guid, clsPOLineItem>>();
            using (SqlCommand myCommand = conn.CreateCommand())
            {
                // The first 26 columns must stay in exactly the order ReadPOLineItem reads them by
                // ordinal. LineItemID comes last, at ordinal 26, and is read by name, so it does
                // not shift that order. The inner joins keep only PO rows whose line item belongs
                // to a master of this quote. The left joins let the note and error columns come
                // back NULL when no such row exists.
                myCommand.CommandText = "Select PO.POLineItemID, PO.IntegrationStatus1, PO.IntegrationStatus2, " +
                       "PO.Invoiced, PO.OrderQty, PO.OrginalTranslatedNumber, PO.RapidResponse, " +
                       "PO.RapidResponseAllowed, PO.Shippable, PO.Shipped, PO.StatusCode1, PO.StatusCode2, " +
                       "PO.RelatedOrderNumber, PO.RelatedLineNumber, POLineItemsIntegrationError.ErrorMessage1, " +
                       "POLineItemsIntegrationError.ErrorMessage2," +
                       " POLineItemSpecialNotes.SpecialNotes, POLineItemSpecialNotes.SpecialNotesSystem," +
                       " PO.RapidResponseCategoryID, PO.RapidResponseReasonID, PO.RapidResponseTypeID, PO.ShippingLabelNote," +
                       " PO.BookDate, PO.RelatedInfoFromCopy, PO.BookDateDirty, PO.EstimatedArrivalDate, LI.LineItemID " +
                       "from POLineItems AS PO " +
                       "left outer join POLineItemSpecialNotes on POLineItemSpecialNotes.POLineItemID = PO.POLineItemID " +
                       "left outer join POLineItemsIntegrationError on POLineItemsIntegrationError.POLineItemID = PO.POLineItemID " +
                       "INNER JOIN LineItems LI ON PO.LineItemID = LI.LineItemID " +
                       "INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                       "WHERE LIM.QuoteID = @QuoteID";
                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader oReader = myCommand.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        Guid lineItemID = (Guid)oReader["LineItemID"];
                        clsPOLineItem poLineItem = ReadPOLineItem(oReader);
                        poLineItems.Add(new Tuple<Guid, clsPOLineItem>(lineItemID, poLineItem));
                    }
                }
            }

            // all the POLineItems have been read in, now add them to the line itemns.
            foreach (Tuple<Guid, clsPOLineItem> poLine in poLineItems)
            {
                LineItemMetaData metadata;
                // PO rows whose line item is not in childLineMapping are skipped without error. If
                // two rows carry the same LineItemID, the later one overwrites the earlier.
                if (childLineMapping.TryGetValue(poLine.Item1, out metadata))
                {
                    metadata.LineItemObject.POLineItem = poLine.Item2; // hold onto the po line item
                }
            }
        }

        /// <summary>
        /// Loads the PO data for one line item through the LoadPOLineItem procedure, whose result
        /// must follow ReadPOLineItem's column order. Only the first row is read. With no row, a
        /// new, empty clsPOLineItem is returned, never null.
        /// </summary>
        private clsPOLineItem LoadPOLineItem(Guid lineItemID, SqlConnection pplusConn)
        {
            clsPOLineItem oPO;

            SqlCommand oCmd = new SqlCommand("LoadPOLineItem", pplusConn);
            oCmd.CommandTimeout = CommandTimeOut;
            oCmd.CommandType = CommandType.StoredProcedure;
            SqlParameter parLineItemID = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
            parLineItemID.Value = lineItemID;
            oCmd.Parameters.Add(parLineItemID);
            using (SqlDataReader myReader = oCmd.ExecuteReader())
            {
                if (myReader.Read())
                {
                    oPO = ReadPOLineItem(myReader);
                }
                else
                {
                    oPO = new clsPOLineItem();
                }
            }
            return oPO;
        }

        /// <summary>
        /// Maps the current reader row to a clsPOLineItem by ordinal, advancing index once per
        /// column, from 0 (POLineItemID) to 25 (EstimatedArrivalDate). Columns 0 to 11 are cast or
        /// converted with no DBNull check, so they must be non-null or an InvalidCastException is
        /// thrown. The remaining columns are optional and keep the object's default when NULL.
        /// </summary>
        private clsPOLineItem ReadPOLineItem(SqlDataReader myReader)
        {
            clsPOLineItem poLI = new clsPOLineItem();
            // get all the fields in one statement, as this is the fastest way
            int index = 0;
            poLI.POLineItemID = (Guid)myReader[index++];
            poLI.IntegrationStatus1 = Convert.ToBoolean(myReader[index++]);
            poLI.IntegrationStatus2 = Convert.ToBoolean(myReader[index++]);
            poLI.Invoiced = Convert.ToBoolean(myReader[index++]);
            // Convert.ToSingle accepts any numeric type the column returns, such as a SQL float
            // arriving as a double.
            poLI.OrderQty = Convert.ToSingle(myReader[index++]);
            poLI.OrginalTranslatedNumber = (int)myReader[index++];
            poLI.RapidResponse = Convert.ToBoolean(myReader[index++]);
            poLI.RapidResponseAllowed = Convert.ToBoolean(myReader[index++]);
            poLI.Shippable = Convert.ToBoolean(myReader[index++]);
            poLI.Shipped = Convert.ToBoolean(myReader[index++]);
            poLI.StatusCode1 = (int)myReader[index++];
            poLI.StatusCode2 = (int)myReader[index++];
            object poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.RelatedOrderNumber = poProp.ToString();
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.RelatedLineNumber = poProp.ToString();
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.ErrorMessage1 = poProp.ToString();
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.ErrorMessage2 = poProp.ToString();
            poProp = myReader[index++];
            // Both note columns hold zipped bytes; they are unzipped back to text here, matching
            // the ZipData calls in SavePOSpecialNotes.
            if (poProp != DBNull.Value)
                poLI.SpecialNotes = Zip.UnZipData((Byte[])poProp);
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.SpecialNotesSystem = Zip.UnZipData((Byte[])poProp);
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.RapidResponseCategoryID = (int)poProp;
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.RapidResponseReasonID = (int)poProp;
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.RapidResponseTypeID = (int)poProp;
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.ShippingLabelNote = poProp.ToString();
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.BookDate = (DateTime)poProp;
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.RelatedInfoFromCopy = Convert.ToBoolean(poProp);
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.BookDateDirty = Convert.ToBoolean(poProp);
            poProp = myReader[index++];
            if (poProp != DBNull.Value)
                poLI.EstimatedArrivalDate = (DateTime)poProp;

            return poLI;
        }

        /// <summary>
        /// Writes the PO row through dbo.SavePOLineItem, then its notes and integration-error rows,
        /// all on the caller's transaction. The core fields are always sent. Optional ones are
        /// added only when set, so a zero rapid-response ID, a MinValue date or an empty order
        /// number is left off the call rather than sent as that value.
        /// </summary>
        private void SavePOLineItem(clsPOLineItem poLineItem, Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.SavePOLineItem", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@POLineItemID", poLineItem.POLineItemID);
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
            cmd.Parameters.AddWithValue("@StatusCode1", poLineItem.StatusCode1);
            cmd.Parameters.AddWithValue("@StatusCode2", poLineItem.StatusCode2);
            cmd.Parameters.AddWithValue("@IntegrationStatus1", Convert.ToInt32(poLineItem.IntegrationStatus1));
            cmd.Parameters.AddWithValue("@IntegrationStatus2", Convert.ToInt32(poLineItem.IntegrationStatus2));
            cmd.Parameters.AddWithValue("@Shipped", Convert.ToInt32(poLineItem.Shipped));
            cmd.Parameters.AddWithValue("@Invoiced", Convert.ToInt32(poLineItem.Invoiced));
            cmd.Parameters.AddWithValue("@Shippable", Convert.ToInt32(poLineItem.Shippable));
            // Convert.ToInt32 rounds a float to the nearest integer, with ties going to even, so
            // 2.5 becomes 2 and 3.5 becomes 4.
            cmd.Parameters.AddWithValue("@OrderQty", Convert.ToInt32(poLineItem.OrderQty)); // this is a 'float' in the Database - cuases 0 is saved everytime if set to float, so convert to INT - as it never has fractions
            cmd.Parameters.AddWithValue("@RapidResponse", Convert.ToInt32(poLineItem.RapidResponse));
            cmd.Parameters.AddWithValue("@RapidResponseAllowed", Convert.ToInt32(poLineItem.RapidResponseAllowed));
            cmd.Parameters.AddWithValue("@OriginalTranslatedNumber", poLineItem.OrginalTranslatedNumber);
            cmd.Parameters.AddWithValue("@RelatedLineNumber", poLineItem.RelatedLineNumber);
            cmd.Parameters.AddWithValue("@RelatedInfoFromCopy", poLineItem.RelatedInfoFromCopy);
            cmd.Parameters.AddWithValue("@ShippingLabelNote", poLineItem.ShippingLabelNote);
            cmd.Parameters.AddWithValue("@BookDateDirty", poLineItem.BookDateDirty);
            if (poLineItem.RelatedOrderNumber != null && poLineItem.RelatedOrderNumber.Length > 0)
                cmd.Parameters.AddWithValue("@RelatedOrderNumber", poLineItem.RelatedOrderNumber);
            if (poLineItem.RapidResponseCategoryID > 0)
                cmd.Parameters.AddWithValue("@RapidResponseCategoryID", Convert.ToInt32(poLineItem.RapidResponseCategoryID));
            if (poLineItem.RapidResponseReasonID > 0)
                cmd.Parameters.AddWithValue("@RapidResponseReasonID", Convert.ToInt32(poLineItem.RapidResponseReasonID));
            if (poLineItem.RapidResponseTypeID > 0)
                cmd.Parameters.AddWithValue("@RapidResponseTypeID", Convert.ToInt32(poLineItem.RapidResponseTypeID));
            // Dates are passed through GetValidSQLDateTime before being sent.
            if (poLineItem.BookDate != DateTime.MinValue)
            {
                cmd.Parameters.AddWithValue("@BookDate", GetValidSQLDateTime(poLineItem.BookDate));
            }
            if (poLineItem.EstimatedArrivalDate != DateTime.MinValue)
            {
                cmd.Parameters.AddWithValue("@EstimatedArrivalDate", GetValidSQLDateTime(poLineItem.EstimatedArrivalDate));
            }
            cmd.ExecuteNonQuery();
            // Runs only after the main procedure has returned; an exception from either step
            // propagates to the caller uncaught.
            SavePOLineItemTables(poLineItem, pplusConn, trans);
        }

        /// <summary>
        /// Saves the special-notes row first, then the integration-error row, both for the same
        /// POLineItemID.
        /// </summary>
        private void SavePOLineItemTables(clsPOLineItem poLineItem, SqlConnection pplusConn, SqlTransaction trans)
        {
            SavePOSpecialNotes(poLineItem, pplusConn, trans);
            SavePOIntegrationErrors(poLineItem, pplusConn, trans);
        }

        private void SavePOSpecialNotes(clsPOLineItem poLineItem, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Add Special Notes
            if ((poLineItem.SpecialNotes != null && poLineItem.SpecialNotes.Length > 0) ||
                (poLineItem.SpecialNotesSystem != null && poLineItem.SpecialNotesSystem.Length > 0))
            {
                SavePOSpecialNotes(poLineItem.SpecialNotes, poLineItem.SpecialNotesSystem, poLineItem.POLineItemID, pplusConn, trans);

            }
            else
            {
                DeletePOSpecialNotes(poLineItem.POLineItemID, pplusConn, trans);
            }
        }

        /// <summary>
        /// The error messages follow the same rule: any non-empty message leads to a save, and none
        /// leads to deleting the row.
        /// </summary>
        private void SavePOIntegrationErrors(clsPOLineItem poLineItem, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Add POLineItemsIntegrationError
            if ((poLineItem.ErrorMessage1 != null && poLineItem.ErrorMessage1.Length > 0) ||
                (poLineItem.ErrorMessage2 != null && poLineItem.ErrorMessage2.Length > 0))
            {
                SavePOIntegrationErrors(poLineItem, poLineItem.POLineItemID, pplusConn, trans);
            }
            else
            {
                DeletePOIntegrationErrors(poLineItem.POLineItemID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Each message parameter is added only when it has text, so an empty message is left off
        /// the call instead of being sent as an empty string.
        /// </summary>
        private void SavePOIntegrationErrors(clsPOLineItem poLineItem, Guid poLineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.SavePOIntegrationErrors", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@POLineItemID", poLineItemID);
            if (poLineItem.ErrorMessage1 != null && poLineItem.ErrorMessage1.Length > 0)
            {
                cmd.Parameters.AddWithValue("@ErrorMessage1", poLineItem.ErrorMessage1);
            }
            if (poLineItem.ErrorMessage2 != null && poLineItem.ErrorMessage2.Length > 0)
            {
                cmd.Parameters.AddWithValue("@ErrorMessage2", poLineItem.ErrorMessage2);
            }
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Each non-empty note is zipped before sending, which matches the UnZipData in
        /// ReadPOLineItem. An empty note is left off the call.
        /// </summary>
        private void SavePOSpecialNotes(string specialNotes, string specialNotesSystem, Guid poLineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.SavePOSpecialNotes", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@POLineItemID", poLineItemID);
            if (specialNotes != null && specialNotes.Length > 0)
            {
                cmd.Parameters.AddWithValue("@SpecialNotes", Zip.ZipData(specialNotes));
            }
            if (specialNotesSystem != null && specialNotesSystem.Length > 0)
            {
                cmd.Parameters.AddWithValue("@SpecialNotesSystem", Zip.ZipData(specialNotesSystem));
            }
            cmd.ExecuteNonQuery();
        }
        #endregion POItems
    }
}
