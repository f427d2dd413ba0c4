/*
 * Deletes the line items of a line item master and loads a quote's child data: dealer vendor
 * quotes, product group dates, special order attachments and tax settings. Deletion works per line
 * item inside a caller-supplied connection and transaction; for each line item it clears scheduler
 * data, runs a related-data procedure and removes ship date exclusion messages. Loading comes in
 * two forms: per quote, where rows for every line item are read into a list, the reader is closed,
 * and the rows are then applied through a dictionary keyed by line item ID; and per line item,
 * filling one clsLineItem directly. The date and tax row readers are shared by both forms, so both
 * queries must return the same leading columns. A helper at the end packs product attribute
 * display data into a zipped byte array.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.IDataAccess;
using Convert = System.Convert;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.StockUnitDataAccess;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Functions    

        /// <summary>
        /// Deletes the specified line item masters.
        /// </summary>
        /// <param name="LineItemMasterIDs">The LineItemMasterIDs.</param>
        public override void DeleteLineItemMasters(List<Guid> LineItemMasterIDs)
        {           
            // Each ID is deleted by its own call, so an exception part way through stops the loop
            // and leaves later IDs untouched; an empty list does nothing.
            foreach (var lineItemMasterID in LineItemMasterIDs)
            {
                DeleteLineItemMaster(lineItemMasterID);
            }
        }

        /// <summary>
        /// Deletes the line items for master.
        /// </summary>
        /// <param name="lineItemMasterID">The line item master ID.</param>
        /// <param name="lineItemIDsToKeep">The line item I ds to keep.</param>
        /// <param name="existingLineItems">The existing line items.</param>
        /// <param name="conn">The conn.</param>
        /// <param name="trans">The trans.</param>
        private void DeleteLineItemsForMaster(Guid lineItemMasterID, List<Guid> lineItemIDsToKeep, List<LineItemExistingData> existingLineItems, SqlConnection conn, SqlTransaction trans)
        {
            // When the caller has not already fetched the master's line items, they are loaded
            // here on the same connection and transaction so the reads see the transaction's own
            // pending changes.
            if (existingLineItems == null)
            {
                existingLineItems = this.GetExistingLineItems(lineItemMasterID, conn, true, trans);
            }

            foreach (var lineItem in existingLineItems)
            {
                // A null keep-list means no line item is kept, so every existing line item is
                // deleted; otherwise only items whose LineItemID is absent from the list are
                // removed.
                if (lineItemIDsToKeep == null || !lineItemIDsToKeep.Contains(lineItem.LineItemID))
                {                    
                    // Scheduler data goes first, then the related-data procedure, then the ship
                    // date exclusion messages, all on the same transaction so a failure at any
                    // step can be rolled back with the rest.
                    DeleteCalnoVioData(lineItem.LineItemID, conn, trans);

                    using (SqlCommand cmd = this.CreateCommand(conn, "dbo.DeleteLineItemRelatedData", CommandType.StoredProcedure, trans))
                    {
                        SqlParameter lineItemIDParam = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
                        lineItemIDParam.Value = lineItem.LineItemID;
                        cmd.Parameters.Add(lineItemIDParam);

                        SqlParameter lineItemIDIntParam = new SqlParameter("@LineItemIDInt", SqlDbType.BigInt);
                        // The integer ID is optional on a line item; a missing value is sent as
                        // DBNull rather than as zero.
                        lineItemIDIntParam.Value = lineItem.LineItemIDInt == null ? DBNull.Value : (object)lineItem.LineItemIDInt.Value;
                        cmd.Parameters.Add(lineItemIDIntParam);

                        // The three bit parameters report which deferred conversions have
                        // finished, so the procedure can tell which data layouts to clean up. They
                        // are queried again for every deleted line item.
                        SqlParameter deletedLineItemIdentityRun = new SqlParameter("@LineItemIdentityRun", SqlDbType.Bit);
                        deletedLineItemIdentityRun.Value = this.HasDeferredConversionCompleted(DeferredConversion.LineItemIdentity, conn, trans);
                        cmd.Parameters.Add(deletedLineItemIdentityRun);

                        // The same variable is reused for each new parameter; each assignment
                        // creates a new SqlParameter, so the ones already added are not changed.
                        deletedLineItemIdentityRun = new SqlParameter("@LineItemPriceModsRun", SqlDbType.Bit);
                        deletedLineItemIdentityRun.Value = this.HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods, conn, trans);
                        cmd.Parameters.Add(deletedLineItemIdentityRun);

                        deletedLineItemIdentityRun = new SqlParameter("@LineItemCustomerPriceModsRun", SqlDbType.Bit);
                        deletedLineItemIdentityRun.Value = this.HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods, conn, trans);
                        cmd.Parameters.Add(deletedLineItemIdentityRun);
                        
                        cmd.ExecuteNonQuery();
                    }

                    // Runs after the related-data procedure, still inside the loop, so every
                    // deleted line item also loses its exclusion messages.
                    this.DeleteLineItemQuoteShipDateExclusionMessages(lineItem.LineItemID, conn, trans);
                }
            }
        }
        /// <summary>
        /// Deletes the master point data.
        /// </summary>
        /// <param name="lineItemID">The line item ID.</param>
        /// <param name="conn">The conn.</param>
        /// <param name="trans">The trans.</param>
        private void DeleteCalnoVioData(Guid lineItemID, SqlConnection conn, SqlTransaction trans)
        {
            // first try to figure out if the scheduler is installed ...
            if (ApplicationDatabaseSchema.IsCalnovioEnvironment(conn, ref m_IsCalnovioEnvironment, trans))
            {
                // These two procedures run only where the scheduler schema is present, as reported
                // by IsCalnovioEnvironment, which caches its answer in
                // m_IsCalnovioEnvironment.
                using (SqlCommand deleteInventoryCommand = new SqlCommand("ReOrderDataToInventory", conn, trans))
                {
                    // The 540-second timeout allows for long-running scheduler procedures; the
                    // connection's default timeout is not used here.
                    deleteInventoryCommand.CommandType = CommandType.StoredProcedure;
                    deleteInventoryCommand.CommandTimeout = 540;
                    this.CreateParams(deleteInventoryCommand, "@LineItemID", SqlDbType.UniqueIdentifier, lineItemID);
                    // The transaction source is passed as the integer value of the enum member, so
                    // the procedure receives a number, not a name.
                    this.CreateParams(deleteInventoryCommand, "@TransactionSource", SqlDbType.Int, (int)OriginalReservationTransactionSource.QuoteData);
                    deleteInventoryCommand.ExecuteNonQuery();
                }

                using (SqlCommand deleteCalnovioDataCommand = new SqlCommand("PerformSchedulerServerProcessingDeleteData", conn, trans))
                {
                    deleteCalnovioDataCommand.CommandTimeout = 540;
                    deleteCalnovioDataCommand.CommandType = CommandType.StoredProcedure;
                    this.CreateParams(deleteCalnovioDataCommand, "@LineItemID", SqlDbType.UniqueIdentifier, lineItemID);
                    // True asks the procedure to remove the line item's work orders along with its
                    // other scheduler data.
                    this.CreateParams(deleteCalnovioDataCommand, "@DeleteWorkOrders", SqlDbType.Bit, true);
                    deleteCalnovioDataCommand.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Loads the dealer vendor quotes.
        /// </summary>
        /// <param name="oQD">The value.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        private void LoadDealerVendorQuotes            (clsQuotation oQD,
                                                        SqlConnection pplusConn)
        {
            // The command has no transaction, so it suits a connection with no open transaction.
            // Any exception raised while reading skips the Close call below.
            const string SQL_STMT = "LoadDealerVendorQuotes";
            SqlCommand cmd = new SqlCommand(SQL_STMT, pplusConn);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);
            SqlDataReader myReader = cmd.ExecuteReader();

            while (myReader.Read())
            {
                DealerVendorQuote oDVQ = new DealerVendorQuote();
                // Columns 0 to 3 are read by ordinal with no null checks, so the procedure's first
                // four columns must be, in order, vendor ID (int), quote ID (GUID), line item
                // count (smallint) and the zipped quote data.
                oDVQ.VendorID = myReader.GetInt32(0);
                oDVQ.QuoteID = myReader.GetGuid(1);
                oDVQ.LineItemCount = myReader.GetInt16(2);
                // The stored quote is a compressed byte array, and Zip.UnZipData restores the text
                // kept on the object.
                oDVQ.QuoteXML = Zip.UnZipData((byte[])myReader[3]);
                if (myReader[4] != DBNull.Value)
                {
                    oDVQ.QuoteNumber = myReader.GetString(4);
                }
                // VendorQuoteStatus and ErrorMessage are looked up by name and are optional; when
                // null, the object keeps its defaults.
                if (myReader["VendorQuoteStatus"] != DBNull.Value) 
                { 
                    // The status column is converted to a byte first and then cast to the
                    // QuoteStatus enum, so the stored number must match an enum member's value.
                    oDVQ.VendorQuoteStatus = (QuoteStatus)Convert.ToByte(myReader["VendorQuoteStatus"]); 
                }
                if (myReader["ErrorMessage"] != DBNull.Value)
                {
                    oDVQ.ErrorMessage = myReader["ErrorMessage"].ToString();
                } 
                // Rows are appended to the quotation's existing DealerVendors collection; calling
                // this twice for the same quote adds each vendor quote twice.
                oQD.DealerVendors.Add(oDVQ);
            }
            myReader.Close();

        }

        /// <summary>
        /// Loads the dealer vendor quotes for search.
        /// </summary>
        /// <param name="oQD">The value.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        private void LoadDealerVendorQuotesForSearch   (QuoteSearchResult oQD,
                                                        SqlConnection pplusConn)
        {
            // The tab before "where" keeps the table name and the WHERE keyword apart when the
            // strings are joined, since "from DealerVendorQuotes" has no trailing space.
            const string SQL_STMT =  "SELECT DealerVendorID, DealerVendorQuoteID, LineItemCount, DealerVendorQuoteNumber, QuoteXML "+
                                     "from DealerVendorQuotes"+
                                     "\twhere QuoteID = @QuoteID";           
           
            SqlCommand cmd = new SqlCommand(SQL_STMT, pplusConn);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = oQD.QuotationID;            
            cmd.Parameters.Add(param);
            cmd.CommandType = CommandType.Text;
            SqlDataReader myReader = cmd.ExecuteReader();

            while (myReader.Read())
            {
                DealerVendorQuote oDVQ = new DealerVendorQuote();
                oDVQ.VendorID = myReader.GetInt32(0);
                oDVQ.QuoteID = myReader.GetGuid(1);
                oDVQ.LineItemCount = myReader.GetInt16(2);
                // A quote with no number is shown as "-1" in search results, so callers can tell a
                // present but unnumbered vendor quote from the "NA" entries added by
                // LoadNonFENMEROVendorInfo.
                if (myReader.IsDBNull(3))
                    oDVQ.QuoteNumber = "-1";
                else
                    oDVQ.QuoteNumber = myReader.GetString(3);
                oQD.DealerVendors.Add(oDVQ);
            }
            myReader.Close();
        }

        /// <summary>
        /// Loads the non FENMERO vendor info.
        /// </summary>
        /// <param name="oQD">The value.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        private void LoadNonFENMEROVendorInfo              (QuoteSearchResult oQD,
                                                        SqlConnection pplusConn)
        {
            // Selects one row per line item master on the quote that has a dealer vendor; the
            // quote-ID check in the loop below then keeps only masters without a vendor quote.
            const string SQL_STMT =  "SELECT DealerVendorID, DealerVendorQuoteID "+
                                     "FROM LineItemMaster "+
                                     "where QuoteID = @QuoteID AND DealerVendorID IS NOT NULL";
           
           
            SqlCommand cmd = new SqlCommand(SQL_STMT, pplusConn);
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = oQD.QuotationID;            
            cmd.Parameters.Add(param);
            cmd.CommandType = CommandType.Text;
            SqlDataReader myReader = cmd.ExecuteReader();

            while (myReader.Read())
            {
                Int32 nVendorID = myReader.GetInt32(0);
                // Masters that already have a vendor quote are skipped; only vendors whose items
                // have not yet been quoted are counted.
                if (myReader.IsDBNull(1))
                {
                    // Counting is per vendor. Example: three masters for vendor 7 with no quote ID
                    // and no existing entry give one entry for 7 with LineItemCount 1 after the
                    // first row, then 2, then 3. If vendor 7 is already in the collection, even
                    // from a real quote, that entry's count is raised instead.
                    if (oQD.DealerVendors.HasVendor(nVendorID) == true)
                        oQD.DealerVendors.GetVendorQuote(nVendorID).LineItemCount++;
                    else
                    {
                        DealerVendorQuote oDVQ = new DealerVendorQuote();
                        oDVQ.VendorID = nVendorID;
                        // A placeholder entry has an empty GUID and the quote number "NA", marking
                        // a vendor that has no quote record.
                        oDVQ.QuoteID = Guid.Empty;
                        oDVQ.QuoteNumber = "NA";
                        oDVQ.LineItemCount = 1;
                        
                        oQD.DealerVendors.Add(oDVQ);
                    }
                }
            }
            myReader.Close();
        }

        /// <summary>
        /// Loads the quote product group dates.
        /// </summary>
        /// <param name="oQD">The quotation.</param>
        /// <param name="pplusConn">The database connection.</param>
        void LoadQuoteProductGroupDates(clsQuotation oQD, SqlConnection pplusConn)
        {
            const string SQL_STMT = "LoadQuoteProductGroupDates";
            SqlCommand cmd = new SqlCommand(SQL_STMT, pplusConn);
            cmd.CommandType = CommandType.StoredProcedure;
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = oQD.QuotationID;
            cmd.Parameters.Add(param);

            using( SqlDataReader myReader = cmd.ExecuteReader())
            {
                // Only the first row is used; a result with no rows leaves the quotation's dates
                // as they were.
                if (myReader.Read())
                {
                    object o1 = myReader[0];
                    object o2 = myReader[1];
                    object o3 = myReader[2];
                    object o4 = myReader[3];
                    object o5 = myReader[4];
                    object o6 = myReader[5];

                    // If any of the six dates is null, none are assigned and the quotation keeps
                    // its previous dates, so the six columns are set all together or not at all.
                    if (o1 == DBNull.Value || o2 == DBNull.Value || o3 == DBNull.Value || o4 == DBNull.Value || o5 == DBNull.Value || o6 == DBNull.Value)
                        return;

                    // Every value here is already known to be non-null, so the catch only handles
                    // a value that cannot become a DateTime, which is stored as DateTime.MinValue.
                    try { oQD.StartQuoteDate = Convert.ToDateTime(o1); }
                    catch { oQD.StartQuoteDate = DateTime.MinValue; }

                    try { oQD.StartOrderDate = Convert.ToDateTime(o2); }
                    catch { oQD.StartOrderDate = DateTime.MinValue; }

                    try { oQD.StartShipDate = Convert.ToDateTime(o3); }
                    catch { oQD.StartShipDate = DateTime.MinValue; }

                    try { oQD.StopQuoteDate = Convert.ToDateTime(o4); }
                    catch { oQD.StopQuoteDate = DateTime.MinValue; }

                    try { oQD.StopOrderDate = Convert.ToDateTime(o5); }
                    catch { oQD.StopOrderDate = DateTime.MinValue; }

                    try { oQD.StopShipDate = Convert.ToDateTime(o6); }
                    catch { oQD.StopShipDate = DateTime.MinValue; }
                }
            }
        }

        /// <summary>
        /// Loads the quote line item product group dates.
        /// </summary>
        /// <param name="conn">The conn.</param>
        /// <param name="QuoteID">The quote ID.</param>
        /// <param name="childLineMapping">The child line mapping.</param>
        void LoadQuoteLineItemProductGroupDates(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, LineItemDateInfo>> dateInfos = new List<Tuple<Guid, LineItemDateInfo>>();

            using (SqlCommand cmd = conn.CreateCommand())
            {
                // The "LID." argument is passed as the format value, so the shared column list can
                // be qualified with the LineItemDates alias. LineItemID is appended after the date
                // columns so ReadLineItemDateInfo's ordinals 0 to 5 still point at the six dates.
                cmd.CommandText = string.Format("SELECT " + LINE_ITEM_PRODUCT_GROUP_DATES_COLUMNS + ",LID.LineItemID FROM LineItemDates LID INNER JOIN LineItems LI ON LI.LineItemID = LID.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID", "LID.");
                cmd.CommandTimeout = CommandTimeOut;
                // One query gets dates for every line item on the quote through the master table,
                // rather than one query per line item.
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid lineItemID = (Guid)reader["LineItemID"];
                        dateInfos.Add(new Tuple<Guid, LineItemDateInfo>(lineItemID, this.ReadLineItemDateInfo(reader)));
                    }
                }
            }

            // All rows are gathered and the reader is disposed before any line item is updated.
            // Rows whose line item is not in the mapping are skipped without error.
            foreach (Tuple<Guid, LineItemDateInfo> rowInfo in dateInfos)
            {
                LineItemMetaData lineItem;
                if (childLineMapping.TryGetValue(rowInfo.Item1, out lineItem))
                {
                    rowInfo.Item2.ApplyToLineItem(lineItem.LineItemObject);
                }
            }
        }

        /// <summary>
        /// Loads the line item product group dates.
        /// </summary>
        /// <param name="oLI">The line item.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        void LoadLineItemProductGroupDates(clsLineItem oLI, SqlConnection pplusConn)
        {
            using (SqlCommand cmd = pplusConn.CreateCommand())
            {
                // An empty format argument leaves the column names unqualified, since this query
                // reads only the LineItemDates table.
                cmd.CommandText = string.Format("SELECT " + LINE_ITEM_PRODUCT_GROUP_DATES_COLUMNS + " FROM LineItemDates WHERE LineItemID = @LineItemID", string.Empty);
                SqlParameter param = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
                param.Value = oLI.LineItemID;
                cmd.Parameters.Add(param);

                using (SqlDataReader myReader = cmd.ExecuteReader())
                {
                    // A line item with no LineItemDates row keeps its current dates.
                    if (myReader.Read())
                    {
                        this.ReadLineItemDateInfo(myReader).ApplyToLineItem(oLI);
                    }
                }
            }
        }

        /// <summary>
        /// Reads the first six columns by position as start quote, start order, start ship, stop
        /// quote, stop order and stop ship dates, in that order; both the per-quote and
        /// per-line-item queries put these six columns first.
        /// </summary>
        private LineItemDateInfo ReadLineItemDateInfo(SqlDataReader myReader)
        {
            LineItemDateInfo ret = new LineItemDateInfo();

            object o1 = myReader[0];
            object o2 = myReader[1];
            object o3 = myReader[2];
            object o4 = myReader[3];
            object o5 = myReader[4];
            object o6 = myReader[5];

            // Unlike LoadQuoteProductGroupDates, the early return here needs all six columns to be
            // null, and it returns a new object with default dates. With some nulls, each null
            // goes through Convert.ToDateTime, which throws on DBNull, so that date becomes
            // DateTime.MinValue while the non-null dates are kept.
            if (o1 == DBNull.Value && o2 == DBNull.Value && o3 == DBNull.Value && o4 == DBNull.Value && o5 == DBNull.Value && o6 == DBNull.Value)
            {
                return ret;
            }

            try { ret.StartQuoteDate = Convert.ToDateTime(o1); }
            catch { ret.StartQuoteDate = DateTime.MinValue; }

            try { ret.StartOrderDate = Convert.ToDateTime(o2); }
            catch { ret.StartOrderDate = DateTime.MinValue; }

            try { ret.StartShipDate = Convert.ToDateTime(o3); }
            catch { ret.StartShipDate = DateTime.MinValue; }

            try { ret.StopQuoteDate = Convert.ToDateTime(o4); }
            catch { ret.StopQuoteDate = DateTime.MinValue; }

            try { ret.StopOrderDate = Convert.ToDateTime(o5); }
            catch { ret.StopOrderDate = DateTime.MinValue; }

            try { ret.StopShipDate = Convert.ToDateTime(o6); }
            catch { ret.StopShipDate = DateTime.MinValue; }

            return ret;
        }

        /// <summary>
        /// Loads the quote special order attachment.
        /// </summary>
        /// <param name="oQD">The value.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        private void LoadQuoteSpecialOrderAttachment(clsQuotation oQD, SqlConnection pplusConn)
        {
            const string SQL_STMT = "LoadQuoteSpecialOrderAttachment";
            SqlCommand cmd = new SqlCommand(SQL_STMT, pplusConn);
            cmd.CommandType = CommandType.StoredProcedure;
            SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            param.Value = oQD.QuotationID;
            cmd.Parameters.Add(param);
            // The reader is opened inside try so the finally block disposes it even when
            // ExecuteReader or a Read call throws.
            SqlDataReader myReader = null;
            List<string> fileNames = new List<string>();
            List<byte[]> theData = new List<byte[]>();
            try
            {
                myReader = cmd.ExecuteReader();
                while (myReader.Read())
                {
                    // File names and data go into two parallel lists at the same index. A null
                    // data column is stored as a null entry rather than skipped, so the nth name
                    // still matches the nth data item.
                    fileNames.Add(myReader[0].ToString());
                    var data = myReader[1];
                    theData.Add(data == DBNull.Value ? null : (byte[])data);
                }
            }
            finally
            {
                if(myReader!=null)
                {
                    myReader.Dispose();
                }
            }
            // Both arrays are replaced even when no rows came back, leaving the quotation with
            // zero-length arrays rather than its earlier values.
            oQD.SpecialOrderAttachmentFileNameMulti = fileNames.ToArray();
            oQD.SpecialOrderAttachmentDataMulti = theData.ToArray();
        }

        /// <summary>
        /// Loads the quote line item special order attachment.
        /// </summary>
        /// <param name="conn">The conn.</param>
        /// <param name="QuoteID">The quote ID.</param>
        /// <param name="childLineMapping">The child line mapping.</param>
        void LoadQuoteLineItemSpecialOrderAttachment(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, string, byte[]>> attachmentData = new List<Tuple<Guid, string, byte[]>>();

            using (SqlCommand cmd = conn.CreateCommand())
            {
                // One query gets every attachment for every line item on the quote; each row
                // carries its LineItemID so the rows can be grouped by line item below.
                cmd.CommandText = "SELECT LISOA.LineItemID,LISOA.SpecialOrderAttachmentFileName,LISOA.SpecialOrderAttachmentData FROM LineItemsSpecialOrderAttachment LISOA INNER JOIN LineItems LI ON LI.LineItemID = LISOA.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader myReader = cmd.ExecuteReader())
                {
                    while (myReader.Read())
                    {
                        Guid lineItemID = (Guid)myReader["LineItemID"];
                        string fileName = myReader["SpecialOrderAttachmentFileName"].ToString();
                        object attachment = myReader["SpecialOrderAttachmentData"];

                        // Null attachment data is kept as a null entry so file names and data stay
                        // aligned by index.
                        byte[] data = attachment == DBNull.Value ? null : (byte[])attachment;
                        attachmentData.Add(new Tuple<Guid, string, byte[]>(lineItemID, fileName, data));
                    }
                }
            }

            // Groups attachments by line item ID into a pair of lists, file names and data, that
            // grow together so each pair stays aligned.
            Dictionary<Guid, Tuple<List<string>, List<byte[]>>> itemsToFill = new Dictionary<Guid, Tuple<List<string>, List<byte[]>>>();

            foreach (Tuple<Guid, string, byte[]> attachmentInfo in attachmentData)
            {
                LineItemMetaData lineItem;
                // Attachments for line items not in the mapping are dropped, and no list is
                // created for them.
                if (childLineMapping.TryGetValue(attachmentInfo.Item1, out lineItem))
                {
                    Tuple<List<string>, List<byte[]>> fileNamesAndData;
                    if (!itemsToFill.TryGetValue(attachmentInfo.Item1, out fileNamesAndData))
                    {
                        fileNamesAndData = new Tuple<List<string>, List<byte[]>>(new List<string>(), new List<byte[]>());
                        itemsToFill[attachmentInfo.Item1] = fileNamesAndData;
                    }
                    fileNamesAndData.Item1.Add(attachmentInfo.Item2);
                    fileNamesAndData.Item2.Add(attachmentInfo.Item3);
                }
            }

            // Only line items that had at least one attachment are assigned. Others keep whatever
            // arrays they already held, unlike the single-item loader, which always replaces them.
            foreach (var itemWithAttachment in itemsToFill)
            {
                clsLineItem lineItem = childLineMapping[itemWithAttachment.Key].LineItemObject;
                lineItem.SpecialOrderAttachmentFileNameMulti = itemWithAttachment.Value.Item1.ToArray();
                lineItem.SpecialOrderAttachmentDataMulti = itemWithAttachment.Value.Item2.ToArray();
            }
        }

        /// <summary>
        /// Loads the line item special order attachment.
        /// </summary>
        /// <param name="oLI">The line item.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        private void LoadLineItemSpecialOrderAttachment(clsLineItem oLI, SqlConnection pplusConn)
        {
            const string SQL_STMT = "LoadLineItemSpecialOrderAttachment";
            SqlCommand cmd = new SqlCommand(SQL_STMT, pplusConn);
            cmd.CommandType = CommandType.StoredProcedure;
            SqlParameter param = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
            param.Value = oLI.LineItemID;
            cmd.Parameters.Add(param);
            // Same pattern as the quotation loader: the reader is disposed in finally, and names
            // and data are kept as parallel lists aligned by index.
            SqlDataReader myReader = null;
            List<string> fileNames = new List<string>();
            List<byte[]> theData = new List<byte[]>();
            try
            {
                myReader = cmd.ExecuteReader();
                while (myReader.Read())
                {
                    fileNames.Add(myReader[0].ToString());
                    var data = myReader[1];
                    theData.Add(data == DBNull.Value ? null : (byte[])data);
                }
            }
            finally
            {
                if (myReader != null)
                {
                    myReader.Dispose();
                }
            }
            // A line item with no attachment rows ends up with two zero-length arrays.
            oLI.SpecialOrderAttachmentFileNameMulti = fileNames.ToArray();
            oLI.SpecialOrderAttachmentDataMulti = theData.ToArray();
        }

        /// <summary>
        /// Loads the quote line items taxes.
        /// </summary>
        void LoadQuoteLineItemsTaxes(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            List<Tuple<Guid, TaxCalculationTypes?, TaxCalculationTypes?, TaxCalculationTypes?, decimal?>> taxInfos = new List<Tuple<Guid, TaxCalculationTypes?, TaxCalculationTypes?, TaxCalculationTypes?, decimal?>>();

            using (SqlCommand cmd = conn.CreateCommand())
            {
                // The "LIT." argument lets the shared tax column list be qualified with the
                // LineItemsTaxes alias. LineItemID is added so ReadLineItemTaxes can read it by
                // name when called with true.
                cmd.CommandText = string.Format("SELECT " + LINE_ITEM_TAXES_COLUMNS + ",LIT.LineItemID FROM LineItemsTaxes LIT INNER JOIN LineItems LI ON LI.LineItemID = LIT.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID", "LIT.");
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid lineItemID = (Guid)reader["LineItemID"];
                        // ReadLineItemTaxes puts the row's LineItemID in Item1, which the loop
                        // below uses to find the line item.
                        taxInfos.Add(this.ReadLineItemTaxes(reader, true));
                    }
                }
            }

            // Items 2 to 5 are the freight, handling and misc tax types and the surtax amount.
            // Only values that were non-null in the database overwrite the line item, so a null
            // column leaves the existing setting in place.
            foreach (Tuple<Guid, TaxCalculationTypes?, TaxCalculationTypes?, TaxCalculationTypes?, decimal?> lineItemTax in taxInfos)
            {
                LineItemMetaData lineItem;
                if (childLineMapping.TryGetValue(lineItemTax.Item1, out lineItem))
                {
                    if (lineItemTax.Item2.HasValue)
                    {
                        lineItem.LineItemObject.DealerFreightTaxable = lineItemTax.Item2.Value;
                    }
                    if (lineItemTax.Item3.HasValue)
                    {
                        lineItem.LineItemObject.DealerHandlingTaxable = lineItemTax.Item3.Value;
                    }
                    if (lineItemTax.Item4.HasValue)
                    {
                        lineItem.LineItemObject.DealerMiscTaxable = lineItemTax.Item4.Value;
                    }
                    if (lineItemTax.Item5.HasValue)
                    {
                        lineItem.LineItemObject.TotalSurtaxAmt = lineItemTax.Item5.Value;
                    }
                }
            }
        }

        /// <summary>
        /// Loads the line item taxes.
        /// </summary>
        /// <param name="oLI">The line item.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        private void LoadLineItemsTaxes(clsLineItem oLI, SqlConnection pplusConn)
        {
            // The outer format inserts the column list, and the inner format fills the list's
            // alias argument with an empty string, leaving plain column names.
            const string SQL_STMT = "SELECT {0} FROM LineItemsTaxes WHERE LineItemID = @LineItemID";
            SqlCommand cmd = new SqlCommand(string.Format(SQL_STMT, string.Format(LINE_ITEM_TAXES_COLUMNS, string.Empty)), pplusConn);
            cmd.CommandTimeout = CommandTimeOut;
            cmd.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);

            using (SqlDataReader myReader = cmd.ExecuteReader())
            {
                // Only the first row is used; a line item with no tax row keeps its current tax
                // settings.
                if (myReader.Read())
                {
                    // False is passed because this query does not select LineItemID, so Item1 of
                    // the result is Guid.Empty and is not used.
                    Tuple<Guid, TaxCalculationTypes?, TaxCalculationTypes?, TaxCalculationTypes?, decimal?> lineItemTax = this.ReadLineItemTaxes(myReader, false);

                    if (lineItemTax.Item2.HasValue)
                    {
                        oLI.DealerFreightTaxable = lineItemTax.Item2.Value;
                    }
                    if (lineItemTax.Item3.HasValue)
                    {
                        oLI.DealerHandlingTaxable = lineItemTax.Item3.Value;
                    }
                    if (lineItemTax.Item4.HasValue)
                    {
                        oLI.DealerMiscTaxable = lineItemTax.Item4.Value;
                    }
                    if (lineItemTax.Item5.HasValue)
                    {
                        oLI.TotalSurtaxAmt = lineItemTax.Item5.Value;
                    }
                }
            }

        }

        /// <summary>
        /// Reads the line item taxes.
        /// </summary>
        /// <param name="myReader">The SqlDataReader.</param>
        /// <returns></returns>
        private Tuple<Guid, TaxCalculationTypes?, TaxCalculationTypes?, TaxCalculationTypes?, decimal?> ReadLineItemTaxes(SqlDataReader myReader, bool haveLineItemID)
        {
            // Guid.Empty stands in for the ID when the caller's query has no LineItemID column,
            // because reading a missing column by name would throw.
            Guid lineItemID = Guid.Empty;
            if (haveLineItemID)
            {
                lineItemID = (Guid)myReader["LineItemID"];
            }

            TaxCalculationTypes? freightTaxType = null;
            TaxCalculationTypes? handlingTaxType = null;
            TaxCalculationTypes? miscTaxType = null;
            decimal? surTaxAmt = null;

            // Each tax type column is optional: a null gives a null nullable value, and a number
            // is cast to TaxCalculationTypes, so stored numbers must match the enum's values.
            if (myReader["DealerFreightTaxable"] != DBNull.Value)
            {
                freightTaxType = (TaxCalculationTypes)Convert.ToInt32(myReader["DealerFreightTaxable"]);
            }

            if (myReader["DealerHandlingTaxable"] != DBNull.Value)
            {
                handlingTaxType = (TaxCalculationTypes)Convert.ToInt32(myReader["DealerHandlingTaxable"]);
            }

            if (myReader["DealerMiscTaxable"] != DBNull.Value)
            {
                miscTaxType = (TaxCalculationTypes)Convert.ToInt32(myReader["DealerMiscTaxable"]);
            }

            if (myReader["SurtaxAmount"] != DBNull.Value)
            {
                // The surtax amount is turned into text and parsed back, so the parse follows the
                // current culture's number format.
                surTaxAmt = decimal.Parse(myReader["SurtaxAmount"].ToString());
            }

            return new Tuple<Guid, TaxCalculationTypes?, TaxCalculationTypes?, TaxCalculationTypes?, decimal?>(lineItemID, freightTaxType, handlingTaxType, miscTaxType, surTaxAmt);
        }

        #endregion

        #region Helper Methods

        /// <summary>
        /// Returns null when the master has no Product configurator. Otherwise it builds the
        /// attribute display data for the first Product configurator ID, serializes it and returns
        /// the zipped bytes.
        /// </summary>
        internal static byte[] GenerateAttributeData(clsLineItemMaster lim)
        {
            if (lim.ConfiguratorTypeCount(ConfiguratorTypes.Product) > 0)
            {
                return Zip.ZipData(new AttributeDisplayData(lim, lim.GetConfiguratorID(ConfiguratorTypes.Product), false, false).GetSerialization(true));
            }

            return null;
        }

        #endregion
    }
}
