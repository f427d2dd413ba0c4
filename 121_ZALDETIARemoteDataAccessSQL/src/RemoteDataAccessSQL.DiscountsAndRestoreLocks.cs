using ZALDETIA.IDataAccess;
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlTypes;
using System.Globalization;
using System.Threading;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.History;



using FENMERO.UnitConfigurationDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Implementation of ARemoteDataAccessSQL
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Save/ copy quote stuff

        /// <summary>
        /// Saves the line item master and it's sublines.
        /// </summary>
        /// <param name="lim">The Line item master is saving data from</param>
        /// <param name="quoteHistoryID">The quote history id that all the records saved will be attached to.</param>
        /// <param name="overrideHistoryAction">If the line item master doesn't exist then this must be specified</param>
        /// <param name="forceSaveAllLines">Whether or not all the lines should be saved regardless of if the line exists or the hash code matches.</param>
        /// <param name="parentLineItemMasterID">parent line item</param>
        /// <param name="quoteLastModified">QuoteLastModified dates for these lines to be saved under.</param>
        /// <param name="quoteHashCodeTypeVersion">The version of hashing logic to use in saving line item masters</param>
        /// <param name="conn">Connection to use.</param>
        /// <param name="trans">Transaction to operate under.</param>
        /// <returns>true if saved, otherwise false</returns>
        private bool SaveLineItemMaster(Guid quoteID, clsLineItemMaster lim, Guid quoteHistoryID, bool forceSaveAllLines,
            DateTime? quoteLastModified, HistoryAction? overrideHistoryAction, SqlConnection conn, Guid? parentLineItemMasterID,
            QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion, SqlTransaction trans)
        {
            //If LIM has null value, nothing can be done here, leave it as is.
            if (lim == null)
            {
                return false;
            }

            var limExistingData = GetExistingLineItemMaster(lim.LineItemMasterID, conn, trans);

            // The stored hashes are cleared before serializing so the old values cannot leak into
            // the serialization that the new hashes are computed from.
            lim.HashCode = null;
            lim.HashCodeNoLineNumbers = null;
            lim.HashCodeLineItemNumbers = null;

            // This one serialization is used both for the hash and for the audit record, so the
            // audited text always matches the stored hash.
            var serializedLIM = lim.GetSerialization(true, true);

            // The version is looked up only once, at the top-level call. The recursive calls for
            // child line item masters receive it, so every line in the quote is hashed with the
            // same version.
            if (!quoteHashCodeTypeVersion.HasValue)
            {
                quoteHashCodeTypeVersion = RemoteDataAccessSQLStatic.GetQuoteHashCodeTypeVersion(quoteID, conn, trans);
            }

            lim.GenerateStandardHashCodes(serializedLIM, quoteHashCodeTypeVersion.Value);

            // An existing line whose hash is unchanged is skipped unless the caller forces a save.
            // The early return also skips its lines, history and child line item masters, and
            // returns false.
            if (limExistingData.LineExists && !forceSaveAllLines && (limExistingData.HashCode.HashCode == lim.HashCode))
            {
                return false;
            }

            //Update LIM version hash audit
            if (AppConfig != null && AppConfig.EnableHashCodeAudit)
            {
                AddHashCodeAuditRecord(lim.LineItemMasterID, lim.HashCode, serializedLIM, null, conn, trans);
            }

            // The customer price copy happens after hashing, so it does not change the hash that
            // is compared and stored.
            if (AppConfig != null && AppConfig.TwoStepStoresCustomerPricingInExtraFields && IsQuoteTwoStep(quoteID, conn, trans))
            {
                //On save to database, copy two step overrides to extra fields - only if the option for storing 2-step overrides is enabled.
                TwoStepCopyCustomerPricesToExtraFields(lim);
            }

            //Save old LIM history XML and attributes            
            var oldLineItemMasterHistoryXML = string.Empty;

            string oldUnitAttributeHistoryXML = null;
            string oldUnitAttributeReferenceXML = null;

            // QuoteLastModified is resolved once here and passed down to the child line item
            // masters, so all rows saved in one call share one timestamp.
            if (null == quoteLastModified)
            {
                using (var findQuoteLastModCommand = CreateCommand(conn, "select QuoteLastModified from Quotes where QuoteID = @QuoteID", CommandType.Text, trans))
                {
                    findQuoteLastModCommand.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = quoteID;

                    object qlmObj = findQuoteLastModCommand.ExecuteScalar();
                    // If the quote row is missing or its QuoteLastModified is NULL, today's date
                    // is used so the saves below always have a value.
                    if (qlmObj == null || qlmObj == DBNull.Value)
                    {
                        quoteLastModified = DateTime.Today;
                    }
                    else
                    {
                        quoteLastModified = (DateTime)qlmObj;
                    }
                }
            }

            // Old history and attribute XML exist only for a line that is already stored. For a
            // new line they stay empty or null, and history generation receives them as such.
            if (limExistingData.LineExists)
            {
                oldLineItemMasterHistoryXML = LoadOrCreateLIMHistoryXML(lim.LineItemMasterID, limExistingData.HistoryXMLComp, conn, trans);
                // The compressed history is not used after this point, so it is released here.
                limExistingData.HistoryXMLComp = null; //no point in keeping this huge item around and wasitng the memory
                LoadOldAndNewAttributeHistoryXML(lim, limExistingData.UnitConfigHashCode, limExistingData.UnitConfigChecksum, out oldUnitAttributeReferenceXML, out oldUnitAttributeHistoryXML, conn, trans);
            }

            LineItemMasterHistory newLineItemMasterHistory = null;
            //Save LIM. We'll update or insert depending on if LIM already exists in database.
            using (var command = CreateCommand(conn, null, CommandType.Text, trans))
            {
                // The LineItemMasterID parameter is kept so the update command can use it as its
                // key.
                var lineItemMasterIdParam = command.Parameters.AddWithValue("@LineItemMasterID", lim.LineItemMasterID);

                // QuoteID is supplied only on insert. An update never moves a line item master to
                // another quote.
                if (!limExistingData.LineExists)
                {
                    command.Parameters.AddWithValue("@QuoteID", quoteID);
                }

                // FillLineItemMasterParameters sets newLineItemMasterHistory through an out
                // parameter. Its serialization is saved right after the command runs.
                FillLineItemMasterParameters(command, lim, out newLineItemMasterHistory, parentLineItemMasterID, quoteLastModified.Value, limExistingData, conn, trans);

                if (limExistingData.LineExists)
                {
                    SetUpdateCommandFromParameters("LineItemMaster", command, lineItemMasterIdParam);
                }
                else
                {
                    SetInsertCommandFromParameters("LineItemMaster", command);
                }

                // This statement is either an update or an insert, chosen by LineExists from the
                // read at the start of this method.
                command.ExecuteNonQuery();

                var newLineItemMasterHistoryXML = newLineItemMasterHistory.GetSerialization();

                _historyService.SaveLineItemMasterHistoryXML(lim.LineItemMasterID, newLineItemMasterHistoryXML, conn, trans);
            }

            // The unit configuration hash is saved with the previous hash and checksum. The
            // attribute data is produced lazily, only if the callee asks for it.
            if (UseUnitConfigHashing)
            {
                // Save Unit Configuration Hash.
                m_oUnitConfigurationDataAccess.SaveUnitConfigHash(lim.IsUnitConfigurationLoaded, lim.UnitConfigurationHashCode,
                    lim.UnitConfigurationHashCheckDigit, limExistingData.UnitConfigHashCode, limExistingData.UnitConfigChecksum,
                    lim.UnitConfigurationNative, () =>
                    {
                        return GenerateAttributeData(lim);
                    }, m_oUnitConfigHashLock);
            }

            if (UseUnitConfigHashing)
            {
                // Save Unit Drawing Hash.
                EnsureUnitDrawingHashEntryExists(lim.UnitDrawingHashCode, lim.UnitDrawingHashCheckDigit, 
                    lim.SerializedDrawingPrimesNative, CommandTimeOut,
                    limExistingData.UnitDrawingHashCode, limExistingData.UnitDrawingChecksum);
            }

            // The schema-version-two tables and the additional drawings are saved after the
            // LineItemMaster row is written.
            SaveLineItemMasterSchemaVersionTwoTables(lim, conn, quoteLastModified.Value, trans);
            SaveLineItemMasterAdditionalDrawings(lim, conn, trans);
            
            //Save Lines to database and update based on changes.
            //Create new list of lines so we can track if we need to delete lines
            List<Guid> lineIdsToSave = new List<Guid>();
            // All line IDs, including sub-line IDs returned by ProcessChild, are collected before
            // any deletion. Otherwise a sub-line that is still present would be removed.
            foreach (clsLineItem item in lim)
            {
                // Add LineID to list and also add subline IDs to list
                lineIdsToSave.Add(item.LineItemID);
                lineIdsToSave.AddRange(ProcessChild(item));
            }

            //Load existing database line ids.            
            var existingLines = GetExistingLineItems(lim.LineItemMasterID, conn, false, trans);

            //Go through and delete lines in database that aren't in our save list.
            DeleteLineItemsForMaster(lim.LineItemMasterID, lineIdsToSave, existingLines, conn, trans);

            //Now go through and insert or update lines that we currently have.
            foreach (clsLineItem item in lim)
            {
                // The server time read together with the existing data is passed to every line, so
                // all lines in this master share one server timestamp.
                SaveLineItem(lim.LineItemMasterID, item, conn, quoteLastModified.Value, limExistingData.ServerTime, existingLines, trans);
            }

            //Generate quote history for these lines too.
            var newHistoryRows = _historyService.GenerateLineItemMasterHistory(quoteID, quoteHistoryID, lim, newLineItemMasterHistory, 
                oldLineItemMasterHistoryXML, limExistingData.HashCode, oldUnitAttributeReferenceXML, oldUnitAttributeHistoryXML, overrideHistoryAction, conn, trans);
            foreach (HistoryEntryLineItem histRow in newHistoryRows)
            {
                // Each history row is stamped with this machine, then routed by type: line rows go
                // to line item history, and all other rows go to line item master history.
                histRow.MachineID = MachineID;
                if (LineItemHistoryTypes.LineItem == histRow.LineItemHistoryType)
                {
                    _historyService.SaveLineItemHistory(histRow, UserID, quoteLastModified.Value, conn, trans);
                }
                else
                {
                    _historyService.SaveLineItemMasterHistory(histRow, UserID, quoteLastModified.Value, conn, trans);
                }
            }

            //If we're deleting a canceled line, then we want to reset the return LIM on the LIM for the system LIM manager
            //    to treat this as a new line
            if (limExistingData.LineExists && lim.ReturnLIM == ReturnLIMTypes.CanceledLineDeleted)
            {
                UpdateReturnLIMForCanceledLine(lim, conn, trans);
            }

            //Now go through each child LIM and save them the same way as this LIM.
            if (lim.LineItemMasters.DataLoaded)
            {
                foreach (clsLineItemMaster childLim in lim.LineItemMasters)
                {
                    // Each child is saved recursively with this master as its parent and with the
                    // same quote history ID, timestamp and hash version.
                    SaveLineItemMaster(quoteID, childLim,
                        quoteHistoryID, forceSaveAllLines, quoteLastModified, overrideHistoryAction, conn, lim.LineItemMasterID, quoteHashCodeTypeVersion, trans);
                }

                //Now check to see if we've removed any lims from the loaded list and if so delete those.
                //This would also remove children of those LIMs because of SQL cascade deletes
                DeleteChildLineItemMastersNotInCollection(lim.LineItemMasterID, lim.LineItemMasters, conn, trans);
                // The collection is marked unloaded and emptied after saving, so the children must
                // be reloaded before they are used again.
                lim.LineItemMasters.DataLoaded = false;
                lim.LineItemMasters.Clear();
            }

            //Save Hash Code extra info
            using (var command = CreateCommand(conn,
                "UPDATE LineItemMaster SET HashCode = @HashCode, HashCodeNoLineItemNumbers = @HashCodeNoLineItemNumbers, " +
                "HashCodeLineItemNumbers = @HashCodeLineItemNumbers WHERE LineItemMasterID = @LineItemMasterID",
                CommandType.Text, trans))
            {
                command.Parameters.Add("@LineItemMasterID", SqlDbType.UniqueIdentifier).Value = lim.LineItemMasterID;
                // An empty or null hash is stored as NULL rather than as an empty string. The same
                // applies to the other two hashes.
                if (string.IsNullOrEmpty(lim.HashCode))
                {
                    command.Parameters.Add("@HashCode", SqlDbType.Char).Value = DBNull.Value;
                }
                else
                {
                    command.Parameters.Add("@HashCode", SqlDbType.Char).Value = lim.HashCode;
                }
                if (string.IsNullOrEmpty(lim.HashCodeNoLineNumbers))
                {
                    command.Parameters.Add("@HashCodeNoLineItemNumbers", SqlDbType.Char).Value = DBNull.Value;
                }
                else
                {
                    command.Parameters.Add("@HashCodeNoLineItemNumbers", SqlDbType.Char).Value = lim.HashCodeNoLineNumbers;
                }
                if (string.IsNullOrEmpty(lim.HashCodeLineItemNumbers))
                {
                    command.Parameters.Add("@HashCodeLineItemNumbers", SqlDbType.Char).Value = DBNull.Value;
                }
                else
                {
                    command.Parameters.Add("@HashCodeLineItemNumbers", SqlDbType.Char).Value = lim.HashCodeLineItemNumbers;
                }

                command.ExecuteNonQuery();
            }

            // Returning true means this master was written. It does not report whether any child
            // was written.
            return true;
        }

        /// <summary>
        /// Reads the stored hashes for a line item master and the current server time in one round
        /// trip.
        /// </summary>
        private LineItemMasterExistingData GetExistingLineItemMaster(Guid lineItemMasterID, SqlConnection conn, SqlTransaction trans)
        {
            var rv = new LineItemMasterExistingData(lineItemMasterID);

            // The batch returns two result sets. The first is zero or one row for the line. The
            // second is always one row holding GetDate().
            const string commandText = "Select HashCode, HashCodeNoLineItemNumbers, HashCodeLineItemNumbers, UnitConfigHashCode, UnitConfigHashCodeCheckDigit, UnitDrawingHashCode, UnitDrawingHashCodeCheckDigit from LineItemMaster where LineItemMasterID = @LineItemMasterID ; select GetDate() as ServerTime";

            using (SqlCommand existingQuery = CreateCommand(conn, commandText, CommandType.Text, trans))
            {
                existingQuery.Parameters.Add("@LineItemMasterID", SqlDbType.UniqueIdentifier).Value = lineItemMasterID;
                using (SqlDataReader reader = existingQuery.ExecuteReader())
                {
                    // With no row, LineExists stays false, and HashCode and the unit hashes keep
                    // the values set by the constructor.
                    if (reader.Read())
                    {
                        rv.LineExists = true;
                        rv.HashCode = new LineItemMasterHashCode();
                        rv.HashCode.LineItemMasterID = lineItemMasterID;

                        if (!reader.IsDBNull(0))
                        {
                            rv.HashCode.HashCode = reader.GetString(0);
                        }
                        if (!reader.IsDBNull(1))
                        {
                            rv.HashCode.HashCodeNoLineItemNumbers = reader.GetString(1);
                        }
                        if (!reader.IsDBNull(2))
                        {
                            rv.HashCode.HashCodeLineNumbers = reader.GetString(2);
                        }
                        if (!reader.IsDBNull(3))
                        {
                            rv.UnitConfigHashCode = reader.GetString(3);
                        }
                        if (!reader.IsDBNull(4))
                        {
                            rv.UnitConfigChecksum = reader.GetInt32(4);
                        }
                        if (!reader.IsDBNull(5))
                        {
                            rv.UnitDrawingHashCode = reader.GetString(5);
                        }
                        if (!reader.IsDBNull(6))
                        {
                            rv.UnitDrawingChecksum = reader.GetInt32(6);
                        }
                    }                    

                    // The second result set is read even when the line does not exist, so
                    // ServerTime is always set.
                    reader.NextResult();
                    reader.Read();
                    rv.ServerTime = reader.GetDateTime(0);
                }
                
                // The compressed history is loaded only for an existing line, in a separate query
                // after the reader is closed.
                if (rv.LineExists)
                {
                    rv.HistoryXMLComp = _historyService.GetLineItemMasterHistoryXMLComp(lineItemMasterID, conn, trans);
                }
            }
            
            return rv;
        }

        #endregion

        #region Discounts

        /// <summary>
        /// Removes a client discount from the database.
        /// </summary>
        /// <param name="ClientID">The client ID</param>
        /// <param name="DiscountID">The Discount ID</param>
        public override void DeleteClientDiscount(Guid ClientID, Guid DiscountID)
        {
            // Both deletes run in one retry unit with one transaction, so the discount link and
            // its effective dates are removed together.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (var myCommand = new SqlCommand("dbo.DeleteDiscounts2Clients", conn, trans))
                    {
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.AddWithValue("@ClientID", ClientID);
                        myCommand.Parameters.AddWithValue("@DiscountID", DiscountID);
                        myCommand.ExecuteNonQuery();
                    }

                    using (var myCommand = new SqlCommand("DELETE FROM ClientDiscountEffectiveDates WHERE ClientID=@ClientID and DiscountID=@DiscountID", conn, trans))
                    {
                        myCommand.CommandType = CommandType.Text;
                        myCommand.Parameters.AddWithValue("@ClientID", ClientID);
                        myCommand.Parameters.AddWithValue("@DiscountID", DiscountID);
                        myCommand.ExecuteNonQuery();
                    }
                });

            // The data sync call is made after the retry block has finished, so it is sent once
            // even if the database work was retried.
            if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
            {
                SendDiscounts2ClientsDelete(ClientID, DiscountID);
            }
        }

        /// <summary>
        /// Deletes a customer's shipping address  discount from the database.
        /// </summary>
        /// <param name="ShipID">The customer shipping address ID.</param>
        /// <param name="DiscountID">The discount ID</param>
        public override void DeleteClientShipAddrDiscount(Guid ShipID, Guid DiscountID)
        {
            string cmdString;
            // The link row and the effective dates are deleted in the same retry unit with one
            // transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    cmdString = "delete from Discounts2ClientsShipAddresses where ClientShipAddressID = @ClientShipAddressID and DiscountID = @DiscountID";

                    using (var myCommand = new SqlCommand(cmdString, conn, trans))
                    {
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.CommandType = CommandType.Text;
                        myCommand.Parameters.AddWithValue("@ClientShipAddressID", ShipID);
                        myCommand.Parameters.AddWithValue("@DiscountID", DiscountID);
                        myCommand.ExecuteNonQuery();
                    }

                    using (var myCommand = new SqlCommand("DELETE FROM ClientShipAddrDiscountEffectiveDates WHERE ClientShipAddrID = @ClientShipAddrID and DiscountID = @DiscountID", conn, trans))
                    {
                        myCommand.CommandType = CommandType.Text;
                        myCommand.Parameters.AddWithValue("@ClientShipAddrID", ShipID);
                        myCommand.Parameters.AddWithValue("@DiscountID", DiscountID);
                        myCommand.ExecuteNonQuery();
                    }
                });

            // The data sync call runs outside the retry block, after the deletes have completed.
            if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
            {
                SendDiscounts2ClientsShipAddressesDelete(ShipID, DiscountID);
            }
        }

        /// <summary>
        /// Deletes all discounts of a customer's shipping address from the database.
        /// </summary>
        /// <param name="ShipID">The customer shipping address ID.</param>
        public override void DeleteClientShipAddrDiscounts(Guid ShipID)
        {
            // Removes every discount link and every effective date row for the ship address in one
            // transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (var myCommand = new SqlCommand("DELETE FROM Discounts2ClientsShipAddresses WHERE ClientShipAddressID = @ClientShipAddrID", conn, trans))
                    {
                        myCommand.Parameters.AddWithValue("@ClientShipAddrID", ShipID);
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.ExecuteNonQuery();
                    }

                    //While i doubt we'll even use the client ship dates, we might as well delete them now
                    using (var myCommand = new SqlCommand("DELETE FROM ClientShipAddrDiscountEffectiveDates WHERE ClientShipAddrID = @ClientShipAddrID", conn, trans))
                    {
                        myCommand.Parameters.AddWithValue("@ClientShipAddrID", ShipID);
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.ExecuteNonQuery();
                    }
                });
        }

        #endregion

        /// <summary>
        /// Logs a record in the RestoreQuote lock table, unless the rec already exists.
        /// </summary>
        /// <param name="QuoteNumber"></param>
        /// <returns>Lock key value</returns>
        public override bool LockRestoreQuote(string QuoteNumber, int serverProcessingLockID, out int LockKey)
        {
            int lockKeytemp = 0;
            LockKey = 0;

            // A lock key greater than zero means the lock was taken. A null result converts to 0
            // and so counts as not locked.
            bool suc = m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                SqlCommand myCommand;

                myCommand = new SqlCommand("AddRestoreQuoteLock", conn);
                myCommand.CommandType = CommandType.StoredProcedure;
                myCommand.Parameters.AddWithValue("@UserID", gUserID);
                myCommand.Parameters.AddWithValue("@MachineID", gMachineID);
                myCommand.Parameters.AddWithValue("@QuoteNumber", QuoteNumber);
                myCommand.Parameters.AddWithValue("@ServerProcessingLockID", serverProcessingLockID);


                lockKeytemp = Convert.ToInt32(myCommand.ExecuteScalar());
                return (lockKeytemp > 0);
            });

            // LockKey is an out parameter and cannot be assigned inside the lambda. The value is
            // captured in lockKeytemp and copied out here.
            LockKey = lockKeytemp;
            return suc;

        }

        /// <summary>
        /// Gets the name of the user locking the wwd restore table
        /// </summary>
        /// <returns></returns>
        public override string GetRestoreQuoteUser()
        {
            // Returns an empty string when the procedure returns no row or a NULL name.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                string username = string.Empty;
                using (SqlCommand myCommand = new SqlCommand("GetRestoreQuoteLockedUserName", conn))
                {
                    myCommand.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader myReader = myCommand.ExecuteReader())
                    {
                        if (myReader.Read())
                        {
                            if (!myReader.IsDBNull(0))
                                username = myReader.GetString(0);
                        }
                    }
                }

                return username;
            });
        }

        /// <summary>
        /// Removes the lock on the restore quote table
        /// </summary>
        /// <param name="LockKey">The lock key to use to remove the lock</param>
        public override void UnlockRestoreQuote(int LockKey)
        {
            // The lock key must be the value that LockRestoreQuote returned.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                var myCommand = new SqlCommand("RemoveRestoreQuoteLock", conn, trans);
                myCommand.CommandType = CommandType.StoredProcedure;
                myCommand.Parameters.AddWithValue("@LockKey", LockKey);
                myCommand.ExecuteNonQuery();
            });
        }

        /// <summary>
        /// Returns true if the quote passed in already has a record in the database. Used
        /// when about to check-out a quote. Assumes that the connection has already been opened.
        /// </summary>
        /// <param name="QuoteNumber"></param>
        /// <returns></returns>
        private bool RestoreQuoteLockExists(string quoteNumber, SqlConnection pplusConn, SqlTransaction trans)
        {
            bool flag = false;

            SqlCommand myCommand;
            myCommand = new SqlCommand("RestoreQuoteLockExists", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.AddWithValue("@QuoteNumber", quoteNumber);

            SqlDataReader dr = myCommand.ExecuteReader();
            // Any returned row counts as an existing lock. The row's contents are not read.
            if (dr.Read())
            {
                flag = true;
            }

            dr.Close();

            return flag;
        }

        /// <summary>
        /// Returns the count of the number of records in the RestoreQuote lock table
        /// </summary>
        /// <returns></returns>
        private int GetRestoreQuoteLockCount(SqlConnection pplusConn, SqlTransaction trans)
        {
            int quoteLocks = 0;

            SqlCommand myCommand;
            myCommand = new SqlCommand("GetRestoreQuoteLockCount", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;

            SqlDataReader dr = myCommand.ExecuteReader();

            // Returns 0 when the procedure returns no row or a NULL count.
            if (dr.Read())
            {
                if (!dr.IsDBNull(0))
                    quoteLocks = Convert.ToInt32(dr[0]);
            }

            dr.Close();

            return quoteLocks;
        }

        public override DiscountsList GetAllDiscounts()
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                DiscountsList discountList = new DiscountsList();

                // All discounts are loaded first, so the translations below can be attached by ID.
                var dataAdapter = new SqlDataAdapter(new SqlCommand("SELECT * FROM Discounts ", conn) { CommandTimeout = CommandTimeOut, CommandType = CommandType.Text });
                DataSet diSet = new DataSet();
                dataAdapter.Fill(diSet, "Discounts");

                var discountsDictionary = new Dictionary<Guid, Discounts>();

                foreach (DataRow row in diSet.Tables[0].Rows)
                {
                    Discounts discountToAdd = new Discounts(row);
                    discountList.Add(discountToAdd);
                    // Dictionary.Add throws on a duplicate DiscountID, so discount IDs must be
                    // unique in the result.
                    discountsDictionary.Add(discountToAdd.DiscountID, discountToAdd);
                }

                var translatedDataAdapter = new SqlCommand("SELECT * FROM DiscountsTranslations ", conn);
                translatedDataAdapter.CommandTimeout = CommandTimeOut;
                translatedDataAdapter.CommandType = CommandType.Text;
                using (var reader = translatedDataAdapter.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid discountID = (Guid)reader["DiscountID"];
                        int lcid = (int)reader["LCID"];
                        string name = string.Empty;
                        string description = string.Empty;
                        if (reader["DiscountName"] != DBNull.Value)
                        {
                            name = reader["DiscountName"].ToString();
                        }
                        if (reader["Description"] != DBNull.Value)
                        {
                            description = reader["Description"].ToString();
                        }

                        Discounts d;
                        // A translation whose discount is not in the loaded list is ignored.
                        discountsDictionary.TryGetValue(discountID, out d);
                        if (d != null)
                        {
                            // Empty names and descriptions are not stored. For duplicate LCIDs,
                            // the first row read is kept.
                            if (!String.IsNullOrEmpty(name))
                            {
                                if (!d.TranslatedNames.ContainsKey(lcid))
                                {
                                    d.TranslatedNames.Add(lcid, name);
                                }
                            }
                            if (!String.IsNullOrEmpty(description))
                            {
                                if (!d.TranslatedDescriptions.ContainsKey(lcid))
                                {
                                    d.TranslatedDescriptions.Add(lcid, description);
                                }
                            }
                        }
                    }
                }

                return discountList;
            });
        }

        /// <summary>
        /// Gets all discount presets from the database.
        /// </summary>
        /// <returns>A dataset with the table "PresetDiscounts", which has all discount presets.</returns>
        public override DataSet GetAllDiscountPresets()
        {
            // The DataSet holds one table named PresetDiscounts with the ID, name and percent
            // columns.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                DataSet diSet;
                using (var discountsCommand = new SqlCommand("select PresetDiscountID, PresetName, DiscountPercent from PresetDiscounts", conn))
                {
                    discountsCommand.CommandTimeout = CommandTimeOut;
                    discountsCommand.CommandType = System.Data.CommandType.Text;
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(discountsCommand);
                    diSet = new DataSet();
                    dataAdapter.Fill(diSet, "PresetDiscounts");
                }

                return diSet;
            });
        }

        /// <summary>
        /// Get the percentage of the preset based on the ID of the preset.
        /// </summary>
        /// <param name="PresetID">ID of preset whose percent is desired.</param>
        /// <returns></returns>
        public override float GetPresetPercent(Guid PresetID)
        {
            return m_oRetry.ExecuteWithRetry<float>((conn) =>
                {
                    DataSet diSet;
                    float retval = 0;
                    SqlCommand myCommand = new SqlCommand("select DiscountPercent from PresetDiscounts where PresetDiscountID = @PresetDiscountID", conn);

                    try
                    {
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.CommandType = System.Data.CommandType.Text;
                        myCommand.Parameters.AddWithValue("@PresetDiscountID", PresetID);
                        SqlDataAdapter dataAdapter = new SqlDataAdapter(myCommand);
                        diSet = new DataSet();
                        dataAdapter.Fill(diSet, "Discounts2Clients");
                        // Returns 0 when the preset ID is not found. The table name given to Fill
                        // has no effect on the result.
                        if (diSet.Tables[0].Rows.Count > 0)
                        {
                            retval = Convert.ToSingle(diSet.Tables[0].Rows[0][0]);
                        }
                    }
                    finally
                    {
                        myCommand.Dispose();
                    }

                    return retval;
                });
        }

        /// <summary>
        /// Gets the name of a preset discount given it's ID.
        /// </summary>
        /// <param name="PresetID">The ID of the preset</param>
        /// <returns>The preset name</returns>
        public override String GetPresetName(Guid PresetID)
        {
            return m_oRetry.ExecuteWithRetry<String>((conn) =>
                {
                    DataSet diSet;
                    string retval = "";
                    SqlCommand myCommand = new SqlCommand("select presetname from presetdiscounts where PresetDiscountID = @PresetDiscountID", conn);
                    try
                    {
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.CommandType = System.Data.CommandType.Text;
                        myCommand.Parameters.AddWithValue("@PresetDiscountID", PresetID);
                        SqlDataAdapter dataAdapter = new SqlDataAdapter(myCommand);
                        diSet = new DataSet();
                        dataAdapter.Fill(diSet, "Discounts2Clients");
                        // Returns an empty string when the preset ID is not found.
                        if (diSet.Tables[0].Rows.Count > 0)
                        {
                            retval = (string)diSet.Tables[0].Rows[0][0];
                        }
                    }
                    finally
                    {
                        myCommand.Dispose();
                    }

                    return retval;
                });
        }

        /// <summary>
        /// Gets a client's discount information given a client ID.
        /// </summary>
        /// <param name="ClientID">The client id</param>
        /// <returns>A data set.</returns>
        public override DataSet GetDiscountInfoForClient(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    DataSet diSet = null;
                    using (SqlCommand myCommand = new SqlCommand("dbo.GetDiscountsForClient", conn))
                    {
                        myCommand.Parameters.AddWithValue("@ClientID", ClientID);
                        // Translated text comes from the current thread culture's LCID, so results
                        // differ by the caller's culture.
                        myCommand.Parameters.AddWithValue("@LCID", System.Globalization.CultureInfo.CurrentCulture.LCID);
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.CommandTimeout = CommandTimeOut;

                        SqlDataAdapter dataAdapter = new SqlDataAdapter(myCommand);
                        diSet = new DataSet();
                        dataAdapter.Fill(diSet, "Discounts2Clients");
                    }

                    return diSet;
                });
        }

        /// <summary>
        /// Gets a client's discount information given a ship address ID.
        /// </summary>
        /// <param name="ShipID">ID of ship address.</param>
        /// <returns>A data set.</returns>
        public override DataSet GetDiscountInfoForClientShipAddr(Guid ShipID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    var sql = new StringBuilder();
                    sql.AppendLine("SELECT D2CSA.*, D.DiscountName AS DiscountName, DT.LCID, DT.DiscountName AS TranslatedName");
                    sql.AppendLine("FROM Discounts2ClientsShipAddresses D2CSA ");
                    sql.AppendLine("INNER JOIN Discounts D ON D.DiscountID = D2CSA.DiscountID");
                    // The left join keeps discounts that have no translation in this LCID. For
                    // those, LCID and TranslatedName are NULL.
                    sql.AppendLine("LEFT JOIN DiscountsTranslations DT ON D.DiscountID = DT.DiscountID AND DT.LCID = @LCID");
                    sql.AppendLine("WHERE D2CSA.ClientShipAddressID = @ClientShipAddressID");
                    DataSet diSet;
                    using (SqlCommand myCommand = new SqlCommand(sql.ToString(), conn))
                    {
                        myCommand.CommandTimeout = CommandTimeOut;
                        myCommand.CommandType = System.Data.CommandType.Text;
                        myCommand.Parameters.AddWithValue("ClientShipAddressID", ShipID);
                        // The culture LCID is passed so that only the caller's translation is
                        // joined, with at most one translation row per discount for each LCID.
                        myCommand.Parameters.AddWithValue("LCID", System.Globalization.CultureInfo.CurrentCulture.LCID);
                        var dataAdapter = new SqlDataAdapter(myCommand);
                        diSet = new DataSet();
                        dataAdapter.Fill(diSet, "Discounts2ClientsShipAddresses");
                    }

                    return diSet;
                });
        }
    }
}
