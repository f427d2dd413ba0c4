/*
 * Loads and saves the additional drawings of line items and line item masters against SQL Server
 * through ADO.NET, along with save and delete helpers for a line item's unit drawing image, notes,
 * taxes, limitations, integration data and colors. On every read path, ReadAdditionalDrawing turns
 * each row into a LineItemDrawing. When a non-primary row has no UnitDrawingComp blob but does
 * carry a hash code, the blob is fetched later from UnitDrawingHashes, either per command through
 * LoadUnitDrawingHash or per quote through a join. Saving drawings deletes the owner's existing
 * rows and re-inserts the whole list through a SqlDataAdapter inside the caller's transaction.
 * With UseUnitConfigHashing on, the blob goes to the hash store and UnitDrawingComp is written as
 * NULL, which is exactly the case the read side resolves by hash.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;


namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Summary description for RemoteDataAccessSQL.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Private methods

        /// <summary>
        /// Second pass of the quote load: it fills in drawing blobs from the shared hash table,
        /// matched by line item and drawing section. It only updates drawings that are already in
        /// each line item's AdditionalDrawings, so LoadQuoteLineItemAdditionalDrawings must have
        /// run first on the same mapping, or nothing is changed.
        /// </summary>
        private void LoadQuoteLineItemAdditionalDrawingHashDrawings(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            // These must be pulled outside the reader region so they are all fully sourced first and then pulled :(
            var itemHasUnitDrawingAdditionalDrawingHashValues = new List<Tuple<Guid, int, string, int, byte[]>>();

            using (SqlCommand select = conn.CreateCommand())
            {
                // Both inner joins narrow the rows: a drawing row only appears when a
                // UnitDrawingHashes entry matches both its hash code and its check digit, and when
                // its line item belongs to a master of this quote. Rows with no hash code, or with
                // a hash that has no stored entry, are skipped.
                select.CommandText = "SELECT LIAD.LineItemID,LIAD.DrawingSection,LIAD.UnitDrawingHashCode,LIAD.UnitDrawingHashCodeCheckDigit,UDH.UnitDrawingComp FROM LineItemAdditionalDrawings LIAD INNER JOIN UnitDrawingHashes UDH ON LIAD.UnitDrawingHashCode = UDH.HashCode AND LIAD.UnitDrawingHashCodeCheckDigit = UDH.CheckSum INNER JOIN LineItems LI ON LI.LineItemID = LIAD.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                select.CommandTimeout = CommandTimeOut;
                select.Parameters.AddWithValue("@QuoteID", QuoteID);
                // A connection can't run another command while this reader is open unless multiple
                // active result sets are enabled, so the rows are only buffered here and applied
                // after the reader is disposed.
                using (var reader = select.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var lineItemID  = (Guid)reader["LineItemID"];
                        var drawingSection = (int)reader["DrawingSection"];

                        var hashCode = (string)reader["UnitDrawingHashCode"];
                        var hashSum = (int)reader["UnitDrawingHashCodeCheckDigit"];
                        var drawingData = (byte[])reader["UnitDrawingComp"];

                        itemHasUnitDrawingAdditionalDrawingHashValues.Add(new Tuple<Guid, int, string, int, byte[]>(
                            lineItemID, drawingSection, hashCode, hashSum, drawingData));
                    }
                }
            }

            foreach (var mapInfo in itemHasUnitDrawingAdditionalDrawingHashValues)
            {
                // Rows for line items missing from childLineMapping are ignored.
                if (childLineMapping.TryGetValue(mapInfo.Item1, out LineItemMetaData quoteData))
                {
                    foreach (var drawing in quoteData.LineItemObject.AdditionalDrawings)
                    {
                        // Any drawing whose section matches gets the hash table's blob, which
                        // replaces whatever UnitDrawingComp blob the first pass stored for it.
                        if (drawing.DrawingSection == mapInfo.Item2)
                        {
                            drawing.UnitDrawingHashCode = mapInfo.Item3;
                            drawing.UnitDrawingHashCheckDigit = mapInfo.Item4;
                            drawing.SerializedDrawingPrimesNative = mapInfo.Item5;
                            // Only the first drawing with a given section on a line item is
                            // updated; a second drawing with the same section is left as it was.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads the master's drawings with Select *, so LineItemMasterAdditionalDrawings must
        /// expose every column that ReadAdditionalDrawing looks up by name; a missing column makes
        /// the reader indexer throw IndexOutOfRangeException.
        /// </summary>
        private void LoadLineItemMasterAdditionalDrawings(clsLineItemMaster oLIM, SqlConnection pplusConn)
        {
            SqlCommand cmd = new SqlCommand("Select * from LineItemMasterAdditionalDrawings where LineItemMasterID = @LineItemMasterID", pplusConn);
            
            // Create the parameter
            SqlParameter storedParam1 = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);

            // Assign the values to the parameters
            storedParam1.Value = oLIM.LineItemMasterID;

            // Ad the parameters to the command
            cmd.Parameters.Add(storedParam1);

            cmd.CommandTimeout = CommandTimeOut;
            cmd.CommandType = CommandType.Text;

            // ReadAdditionalDrawingsTable disposes cmd, so the command can't be reused after this
            // call.
            ReadAdditionalDrawingsTable(cmd, oLIM.AdditionalDrawings);
        }

        /// <summary>
        /// First pass of the quote load. It reads every additional drawing row for all line items
        /// of the quote in one query and appends each drawing to its line item's
        /// AdditionalDrawings. It returns true when at least one drawing was attached to a mapped
        /// line item, and false when the quote has no drawing rows or none of their line items are
        /// in childLineMapping.
        /// </summary>
        private bool LoadQuoteLineItemAdditionalDrawings(SqlConnection conn, Guid quoteId, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            bool itemHasUnitDrawingAdditionalDrawingHashValues = false;

            // These must be pulled outside the reader region so they are all fully sourced first and then pulled :(
            var itemUnitDrawingsValues = new List<Tuple<Guid, LineItemDrawing>>();

            using (var select = conn.CreateCommand())
            {
                // The selected columns are exactly those ReadAdditionalDrawing reads, so adding a
                // read there means adding the column here too.
                select.CommandText = "Select LIAD.LineItemID,LIAD.DrawingSection,LIAD.DisplayName,LIAD.PrimaryDrawing,LIAD.UnitDrawingComp,LIAD.UnitDrawingHashCode,LIAD.UnitDrawingHashCodeCheckDigit,LIAD.SpecialUnitDrawingComp,LIAD.SpecialUnitDrawingSet,LIAD.Windows from LineItemAdditionalDrawings LIAD INNER JOIN LineItems LI ON LIAD.LineItemID = LI.LineItemID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID where LIM.QuoteID = @QuoteID";
                select.CommandTimeout = CommandTimeOut;

                // Assign the values to the parameters
                select.Parameters.AddWithValue("@QuoteID", quoteId);

                using (var reader = select.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var lineItemID = (Guid)reader["LineItemID"];

                        // This path does not fetch hash-backed blobs itself; drawings whose
                        // UnitDrawingComp was NULL keep a null SerializedDrawingPrimesNative until
                        // the hash pass fills them in.
                        var drawing = ReadAdditionalDrawing(reader, out bool loadFromHash);
                        itemUnitDrawingsValues.Add(new Tuple<Guid, LineItemDrawing>(lineItemID, drawing));
                    }
                }
            }

            foreach (var mapInfo in itemUnitDrawingsValues)
            {
                var drawing = mapInfo.Item2;
                if (childLineMapping.TryGetValue(mapInfo.Item1, out LineItemMetaData quoteData))
                {                    
                    // Drawings are appended, not merged, so running this twice for the same
                    // mapping duplicates them.
                    quoteData.LineItemObject.AdditionalDrawings.Add(drawing);
                    itemHasUnitDrawingAdditionalDrawingHashValues = true;
                }
            }

            return itemHasUnitDrawingAdditionalDrawingHashValues;
        }

        /// <summary>
        /// The stored procedure's result set has to carry the same named columns that
        /// ReadAdditionalDrawing reads.
        /// </summary>
        private void LoadLineItemAdditionalDrawings(clsLineItem oLI, SqlConnection pplusConn)
        {            
            SqlCommand cmd = new SqlCommand("dbo.LoadLineItemAdditionalDrawings", pplusConn);            
            cmd.CommandTimeout = CommandTimeOut;
            cmd.CommandType = CommandType.StoredProcedure;            
            cmd.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);

            ReadAdditionalDrawingsTable(cmd, oLI.AdditionalDrawings);
        }

        /// <summary>
        /// Builds one drawing from the current reader row. DrawingSection is cast directly, so a
        /// NULL there throws InvalidCastException; the other columns are optional and keep the
        /// LineItemDrawing defaults when NULL. loadFromHash reports a row that needs its blob
        /// fetched from the hash table by the caller.
        /// </summary>
        private LineItemDrawing ReadAdditionalDrawing(SqlDataReader reader, out bool loadFromHash)
        {
            loadFromHash = false;
            LineItemDrawing drawing = new LineItemDrawing();
            drawing.DrawingSection = (int)reader["DrawingSection"];
            object value = reader["DisplayName"];
            if (value != DBNull.Value)
            {
                drawing.Name = (string)value;
            }

            value = reader["PrimaryDrawing"];
            if (value != DBNull.Value)
            {
                // Convert.ToBoolean takes a bit or numeric value, and any nonzero number means
                // true.
                drawing.Primary = Convert.ToBoolean(value);
            }

            // A primary drawing only carries its section, name and flag; none of its unit drawing
            // columns are read, even when they are present.
            if (drawing.Primary == false)
            {
                value = reader["UnitDrawingHashCode"];
                if (value != DBNull.Value)
                {
                    drawing.UnitDrawingHashCode = (string)value;
                }

                value = reader["UnitDrawingHashCodeCheckDigit"];
                if (value != DBNull.Value)
                {
                    drawing.UnitDrawingHashCheckDigit = (int)value;
                }

                value = reader["UnitDrawingComp"];
                if (value != DBNull.Value)
                {
                    // A stored blob takes precedence, so loadFromHash stays false even when a hash
                    // code is present. For example, UnitDrawingComp NULL with a non-empty hash
                    // code gives true, while a blob with the same hash code gives false.
                    drawing.SerializedDrawingPrimesNative = (byte[])value;
                }
                else if (drawing.UnitDrawingHashCode != null && drawing.UnitDrawingHashCode.Length > 0)
                {
                    loadFromHash = true;
                }

                value = reader["SpecialUnitDrawingComp"];
                if (value != DBNull.Value)
                {
                    drawing.SpecialUnitDrawingNative = (byte[])value;
                }

                value = reader["SpecialUnitDrawingSet"];
                if (value != DBNull.Value)
                {
                    drawing.SpecialUnitDrawingSet = Convert.ToBoolean(value);
                }

                value = reader["Windows"];
                if(value != DBNull.Value)
                {
                    drawing.Windows = (string)value;
                }
            }

            return drawing;
        }

        /// <summary>
        /// Runs cmd, adds every row's drawing to list in reader order, and afterwards loads
        /// hash-backed blobs one query per drawing on the same connection. The connection is
        /// captured before the command is disposed because the follow-up loads still need it.
        /// </summary>
        private void ReadAdditionalDrawingsTable(SqlCommand cmd, LineItemDrawingList list)
        {
            var connection = cmd.Connection;
            var readHashDrawingCache = new List<LineItemDrawing>();
            using (cmd)
            {
                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var drawing = ReadAdditionalDrawing(reader, out bool hashDataNeedsLoading);
                        list.Add(drawing);
                        if (hashDataNeedsLoading)
                        {
                            readHashDrawingCache.Add(drawing);
                        }
                    }
                }
            }
            // These loads wait until the reader is closed, because LoadUnitDrawingHash runs its
            // own command on the same connection.
            foreach(var drawing in readHashDrawingCache)
            {
                drawing.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(drawing.UnitDrawingHashCode, drawing.UnitDrawingHashCheckDigit, connection, CommandTimeOut);
            }
        }

        /// <summary>
        /// Replaces a line item's drawings in the caller's transaction: all existing rows are
        /// deleted first, then each drawing in the list is inserted. An empty list therefore leaves
        /// the line item with no drawing rows at all.
        /// </summary>
        private void SaveLineItemAdditionalDrawings(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            DeleteLineItemAdditionalDrawings(oLI.LineItemID, pplusConn, trans);
            if (oLI.AdditionalDrawings.Count == 0)
            {
                return;
            }
            // This runs in the same transaction after the delete, so it returns no rows; Fill only
            // supplies the table schema and keys that the new rows are built against.
            string strSQLStatement = "Select * from LineItemAdditionalDrawings where LineItemID = @LineItemID";
            SqlCommand pplusCmd = new SqlCommand(strSQLStatement, pplusConn, trans);
            pplusCmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier).Value = oLI.LineItemID;
            pplusCmd.CommandTimeout = CommandTimeOut;
            pplusCmd.CommandType = CommandType.Text;
            SqlDataAdapter dbAdapter = new SqlDataAdapter(pplusCmd);
            DataSet dataSet = new DataSet();
            // The builder has to exist before Update, because it is what generates the INSERT
            // command the adapter uses for the added rows.
            SqlCommandBuilder bld = new SqlCommandBuilder(dbAdapter);
            dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            dbAdapter.Fill(dataSet, "LineItemAdditionalDrawings");
            // Each added row becomes one INSERT on Update, so three drawings give three inserts.
            FillAdditionalDrawingsTable(dataSet.Tables[0], oLI.AdditionalDrawings, oLI.LineItemID, false, pplusConn, trans);
            dbAdapter.Update(dataSet, "LineItemAdditionalDrawings");
        }

        /// <summary>
        /// Same delete-then-insert replacement as SaveLineItemAdditionalDrawings, keyed on the
        /// master ID and its table instead.
        /// </summary>
        private void SaveLineItemMasterAdditionalDrawings(clsLineItemMaster oLIM, SqlConnection pplusConn, SqlTransaction trans)
        {
            DeleteLineItemMasterAdditionalDrawings(oLIM.LineItemMasterID, pplusConn, trans);
            if (oLIM.AdditionalDrawings.Count == 0)
            {
                return;
            }
            string strSQLStatement = "Select * from LineItemMasterAdditionalDrawings where LineItemMasterID = @LineItemMasterID";
            SqlCommand pplusCmd = new SqlCommand(strSQLStatement, pplusConn, trans);
            pplusCmd.Parameters.Add("@LineItemMasterID", SqlDbType.UniqueIdentifier).Value = oLIM.LineItemMasterID;
            pplusCmd.CommandTimeout = CommandTimeOut;
            pplusCmd.CommandType = CommandType.Text;
            SqlDataAdapter dbAdapter = new SqlDataAdapter(pplusCmd);
            DataSet dataSet = new DataSet();
            SqlCommandBuilder bld = new SqlCommandBuilder(dbAdapter);
            dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            dbAdapter.Fill(dataSet, "LineItemMasterAdditionalDrawings");
            FillAdditionalDrawingsTable(dataSet.Tables[0], oLIM.AdditionalDrawings, oLIM.LineItemMasterID, true, pplusConn, trans);
            dbAdapter.Update(dataSet, "LineItemMasterAdditionalDrawings");
        }

        /// <summary>
        /// Adds one new row to table per drawing; no existing row is updated. Master chooses
        /// whether LineID goes into LineItemMasterID or LineItemID, and it must match the table the
        /// adapter filled.
        /// </summary>
        private void FillAdditionalDrawingsTable(DataTable table, LineItemDrawingList list, Guid LineID, bool Master, SqlConnection pplusConn, SqlTransaction trans)
        {
            foreach (LineItemDrawing drawing in list)
            {
                DataRow row = table.NewRow();
                if (Master == true)
                {
                    row["LineItemMasterID"] = LineID;
                }
                else
                {
                    row["LineItemID"] = LineID;
                }

                row["DrawingSection"] = drawing.DrawingSection;
                row["DisplayName"] = drawing.Name;
                if (drawing.Primary == true)
                {
                    // For primary drawings only the key, section, name and this flag are set;
                    // every unit drawing column is left unset in the new row.
                    row["PrimaryDrawing"] = 1;
                }
                else
                {                    
                    if (UseUnitConfigHashing)
                    {
                        // With hashing on, the blob is stored through the hash entry and
                        // UnitDrawingComp is written NULL, so a later load marks the row
                        // loadFromHash and fetches the blob by hash code and check digit.
                        EnsureUnitDrawingHashEntryExists(drawing.UnitDrawingHashCode, drawing.UnitDrawingHashCheckDigit, drawing.SerializedDrawingPrimesNative, CommandTimeOut, null, 0);
                        row["UnitDrawingComp"] = System.DBNull.Value;
                    }
                    else if (drawing.SerializedDrawingPrimesNative != null && drawing.SerializedDrawingPrimesNative.Length != 0)
                    {
                        row["UnitDrawingComp"] = drawing.SerializedDrawingPrimesNative;
                    }
                    else
                    {
                        row["UnitDrawingComp"] = System.DBNull.Value;
                    }

                    // The check digit is written only together with a non-empty hash code;
                    // otherwise both columns become NULL, and on reload such a row is not resolved
                    // by hash.
                    if (drawing.UnitDrawingHashCode != null && drawing.UnitDrawingHashCode.Length > 0)
                    {
                        row["UnitDrawingHashCode"] = drawing.UnitDrawingHashCode;
                        row["UnitDrawingHashCodeCheckDigit"] = drawing.UnitDrawingHashCheckDigit;
                    }
                    else
                    {
                        row["UnitDrawingHashCode"] = System.DBNull.Value;
                        row["UnitDrawingHashCodeCheckDigit"] = System.DBNull.Value;
                    }

                    if (drawing.SpecialUnitDrawingNative != null && drawing.SpecialUnitDrawingNative.Length != 0)
                    {
                        row["SpecialUnitDrawingComp"] = drawing.SpecialUnitDrawingNative;
                    }
                    else
                    {
                        row["SpecialUnitDrawingComp"] = System.DBNull.Value;
                    }
                    // The flag is stored as 0 or 1.
                    row["SpecialUnitDrawingSet"] = Convert.ToInt32(drawing.SpecialUnitDrawingSet);

                    // Null or empty Windows leaves the column unset. A longer value keeps its
                    // first 255 characters: for example 300 characters are cut to 255, while
                    // exactly 255 are kept whole because 255 < 256.
                    if (string.IsNullOrEmpty(drawing.Windows) == false)
                    {
                        if (drawing.Windows.Length < 256)
                        {
                            row["Windows"] = drawing.Windows;
                        }
                        else
                        {
                            row["Windows"] = drawing.Windows.Substring(0, 255);
                        }
                    }
                }
                
                table.Rows.Add(row);
            }
        }
        
        /// <summary>
        /// Removes a line item's drawing rows inside trans and must run before the re-insert in
        /// SaveLineItemAdditionalDrawings.
        /// </summary>
        private void DeleteLineItemAdditionalDrawings(Guid LineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemAdditionalDrawings", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            
            // Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", LineItemID);
            
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Master counterpart of DeleteLineItemAdditionalDrawings, using an inline DELETE instead
        /// of a stored procedure.
        /// </summary>
        private void DeleteLineItemMasterAdditionalDrawings(Guid LineItemMasterID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("delete from LineItemMasterAdditionalDrawings where LineItemMasterID = @LineItemMasterID", pplusConn, trans);
            
            //// Create the parameter
            SqlParameter storedParam1 = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
            
            // Assign the values to the parameters
            storedParam1.Value = LineItemMasterID;
            
            // Ad the parameters to the command
            cmd.Parameters.Add(storedParam1);
            
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Keeps the stored image in line with the object: a non-null GetImage result is saved
        /// through the overload that takes the line item ID, and a null one deletes the stored
        /// image.
        /// </summary>
        private void SaveLineItemsUnitDrawingImage(clsLineItem oLI, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            if (oLI.GetImage() != null)
            {
                SaveLineItemsUnitDrawingImage(oLI, pplusConn, oLI.LineItemID, quoteLastModified, trans);
            }
            else
            {
                DeleteLineItemsUnitDrawingImage(oLI.LineItemID, pplusConn, trans);
            }
        }
        
        /// <summary>
        /// Notes that are null or have zero length delete the stored notes row rather than saving
        /// an empty value.
        /// </summary>
        private void SaveLineItemsNotes(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oLI.LINotes != null && oLI.LINotes.Length > 0)
            {
                SaveLineItemsNotes(oLI.LINotes, oLI.LineItemID, pplusConn, trans);
            }
            else
            {
                DeleteLineItemsNotes(oLI.LineItemID, pplusConn, trans);
            }
        }
        
        /// <summary>
        /// HasLineItemsTaxesData decides between saving the tax flags and surtax amount through
        /// SaveLineItemsTaxes and removing the line item's tax row.
        /// </summary>
        private void SaveLineItemsTaxes(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oLI.HasLineItemsTaxesData())
            {
                SqlCommand cmd = new SqlCommand("SaveLineItemsTaxes", pplusConn, trans);
                cmd.CommandType = CommandType.StoredProcedure;
                
                //// Assign the values to the parameters
                cmd.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                cmd.Parameters.AddWithValue("@DealerFreightTaxable", oLI.DealerFreightTaxable);
                cmd.Parameters.AddWithValue("@DealerHandlingTaxable", oLI.DealerHandlingTaxable);
                cmd.Parameters.AddWithValue("@DealerMiscTaxable", oLI.DealerMiscTaxable);
                // The surtax parameter takes the line item's total surtax amount.
                cmd.Parameters.AddWithValue("@SurtaxAmount", oLI.TotalSurtaxAmt);
                cmd.ExecuteNonQuery();
            }
            else
            {
                SqlCommand cmd = new SqlCommand("DeleteFromLineItemsTaxes", pplusConn, trans);
                cmd.CommandType = CommandType.StoredProcedure;
                
                //// Assign the values to the parameters
                cmd.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                cmd.ExecuteNonQuery();
            }
        }

        private void DeleteLineItemsColor(Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemsColor", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            
            // Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
            
            cmd.ExecuteNonQuery();
        }
        
        private void DeleteLineItemsIntegrationData(Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemsIntegrationData", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            
            // Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
            
            cmd.ExecuteNonQuery();
        }

        private void DeleteLineItemsLimitations(Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemsLimitations", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;

            // Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);

            cmd.ExecuteNonQuery();
        }

        private void DeleteLineItemsSpecialOrderUnit(Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemsSpecialOrderUnit", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;

            // Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);

            cmd.ExecuteNonQuery();
        }

        private void DeleteLineItemsUnitDrawingImage(Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemsUnitDrawingImage", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            
            // Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
            
            cmd.ExecuteNonQuery();
        }

        private void DeleteLineItemsNotes(Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("dbo.DeleteLineItemsNotes", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            
            //// Assign the values to the parameters
            cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
            
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Upserts the compressed limitations for a line item together with the quote's
        /// last-modified time. The first existing row is updated in place; when no row exists, a
        /// new one is added. Any further rows for the same line item are left untouched.
        /// </summary>
        private void SaveLineItemsLimitations(byte[] limitations, Guid lineItemID, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            string sql = "Select ID, LineItemID, LimitationsXMLComp, QuoteLastModified from LineItemsLimitations where LineItemID = @LineItemID";
            using (SqlCommand cmd = CreateCommand(pplusConn, sql, CommandType.Text, trans))
            using (SqlDataAdapter dbAdapter = new SqlDataAdapter(cmd))
            using (SqlCommandBuilder bld = new SqlCommandBuilder(dbAdapter))
            using (DataSet dataSet = new DataSet())
            {
                // The parameter has to be added before Fill, since Fill runs this select.
                cmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier).Value = lineItemID;
                dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                dbAdapter.Fill(dataSet, "LineItemsLimitations");
                DataRow row;
                bool add = false;
                if (dataSet.Tables[0].Rows.Count > 0)
                {
                    // add is true when an existing row was found; only a newly created row needs
                    // Rows.Add, because an existing row's field changes are picked up by Update as
                    // an UPDATE.
                    add = true;
                    row = dataSet.Tables[0].Rows[0];
                }
                else
                {
                    row = dataSet.Tables[0].NewRow();
                    row["LineItemID"] = lineItemID;
                    add = false;
                }
                row["LimitationsXMLComp"] = limitations;
                row["QuoteLastModified"] = quoteLastModified;
                if (!add)
                {
                    dataSet.Tables[0].Rows.Add(row);
                }
                dbAdapter.Update(dataSet, "LineItemsLimitations");
            }
        }
        
        /// <summary>
        /// Same upsert pattern as SaveLineItemsLimitations for integration data, without a
        /// timestamp; the string is compressed with ZipData before it is stored.
        /// </summary>
        private void SaveLineItemsIntegrationData(string integrationData, Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            bool add = false;
            SqlCommand pplusCmd = new SqlCommand("Select ID, LineItemID, IntegrationDataComp from LineItemsIntegrationData where LineItemID = @LineItemID", pplusConn, trans);
            
            //// Create the parameter
            SqlParameter storedParam1 = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
            
            // Assign the line item id value to the parameter object's Value property
            storedParam1.Value = lineItemID;
            
            // Ad the parameters to the command
            pplusCmd.Parameters.Add(storedParam1);
            
            // Set the timeout
            pplusCmd.CommandTimeout = CommandTimeOut;
            pplusCmd.CommandType = CommandType.Text;
            
            // The data adapter
            SqlDataAdapter dbAdapter = new SqlDataAdapter(pplusCmd);
            
            // Create the dataset to be used for the query results
            DataSet dataSet = new DataSet();
            
            // Create the command builder
            SqlCommandBuilder bld = new SqlCommandBuilder(dbAdapter);
            
            // Add primary keys
            dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            
            // Populate the dataSet with the proper schema
            dbAdapter.Fill(dataSet, "LineItemsIntegrationData");
            DataRow row;
            if (dataSet.Tables[0].Rows.Count > 0)
            {
                add = true;
                row = dataSet.Tables[0].Rows[0];
            }
            else
            {
                row = dataSet.Tables[0].NewRow();
                row["LineItemID"] = lineItemID;
                add = false;
            }
            // The value in the column is the ZipData output, so readers have to reverse that
            // compression to get the original string back.
            row["IntegrationDataComp"] = ZALDETIA.CommonLibrary.Zip.ZipData(integrationData);
            if (!add)
            {
                dataSet.Tables[0].Rows.Add(row);
            }
            dbAdapter.Update(dataSet, "LineItemsIntegrationData");
        }
        
        /// <summary>
        /// Upserts the line item's colors as one compressed, comma-joined string, updating the
        /// first existing row or adding a new one. A null colors list throws NullReferenceException
        /// at colors.Count.
        /// </summary>
        private void SaveLineItemsColor(List<string> colors, Guid lineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            bool add = false;
            SqlCommand pplusCmd = new SqlCommand("Select ID, LineItemID, LineColorComp from LineItemsColor where LineItemID = @LineItemID", pplusConn, trans);
            
            //// Create the parameter
            SqlParameter storedParam1 = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
            
            // Assign the line item id value to the parameter object's Value property
            storedParam1.Value = lineItemID;
            
            // Ad the parameters to the command
            pplusCmd.Parameters.Add(storedParam1);
            
            // Set the timeout
            pplusCmd.CommandTimeout = CommandTimeOut;
            pplusCmd.CommandType = CommandType.Text;
            
            // The data adapter
            SqlDataAdapter dbAdapter = new SqlDataAdapter(pplusCmd);
            
            // Create the dataset to be used for the query results
            DataSet dataSet = new DataSet();
            
            // Create the command builder
            SqlCommandBuilder bld = new SqlCommandBuilder(dbAdapter);
            
            // Add primary keys
            dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            
            // Populate the dataSet with the proper schema
            dbAdapter.Fill(dataSet, "LineItemsColor");
            DataRow row;
            if (dataSet.Tables[0].Rows.Count > 0)
            {
                add = true;
                row = dataSet.Tables[0].Rows[0];
            }
            else
            {
                row = dataSet.Tables[0].NewRow();
                row["LineItemID"] = lineItemID;
                add = false;
            }

            string colorString = "";
            // Joins with commas and no trailing separator: ["A", "B", "C"] gives "A,B,C", and an
            // empty list stores the compressed empty string.
            for (int ctr = 0; ctr < colors.Count; ctr++)
            {
                if (ctr == 0)
                {
                    colorString = colors[ctr];
                }
                else
                {
                    colorString += "," + colors[ctr];
                }
            }

            row["LineColorComp"] = ZALDETIA.CommonLibrary.Zip.ZipData(colorString);
            
            if (!add)
            {
                dataSet.Tables[0].Rows.Add(row);
            }
            
            dbAdapter.Update(dataSet, "LineItemsColor");
        }

        #endregion
    }
}
