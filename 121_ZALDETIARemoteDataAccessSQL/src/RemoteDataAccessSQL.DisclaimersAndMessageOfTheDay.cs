/*
 * Loads a quote's line items into their line item master objects, and reads and writes client
 * disclaimers, the auto-process flag, and message-of-the-day records with their brand
 * associations. Almost every query runs inside m_oRetry.ExecuteWithRetry: reads use the
 * connection-only form, and writes use the connection-and-transaction form. Several methods lock
 * m_oLockObject and then call private helpers that lock it again, which works because a C# lock
 * can be re-entered on the same thread. Saving a message of the day writes the message row first,
 * then deletes and re-inserts its brand and application links in the same transaction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Data;
using System.Data.OleDb;
using System.Data.Common;
using System.Web;
using System.Web.SessionState;

using System.Runtime.Caching;

using System.Xml.Xsl;
using System.Text;


using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

using ZALDETIA;
using ZALDETIA.CommonLibrary;
using MindFusion;


using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

using WeltaRia.WebCommon;


using MessageOfTheDay = ZALDETIA.CommonLibrary.MessageOfTheDay;

using ZALDETIA.History;




namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Methods


        /// <summary>
        /// This method is a coomon place to load line items for a quote
        /// for the the lineitemmaster -> lineitem master. Not the child to child relationship in lineitem 
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="quoteId"></param>
        /// <param name="quotation"></param>
        /// <returns></returns>
        private Dictionary<Guid, LineItemMetaData> LoadAllLineItemsForQuote(SqlConnection conn, Guid quoteId, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Keyed by LineItemID. It collects every loaded line, top-level and child, so that
            // parents can be found by ID in the second pass.
            var result = new Dictionary<Guid, LineItemMetaData>();

            // BOM generation is requested only when AppConfig exists and
            // GenerateBOMOnClientMachine is set. It also needs the code to be running from the
            // application, or the external-users flag to be set. A null AppConfig therefore gives
            // false rather than throwing.
            Boolean genLineBOM = AppConfig != null && AppConfig.GenerateBOMOnClientMachine && (RunningFromApplication || AppConfig.GenerateBOMOnClientMachineForExternalUsers);

            // The generated SQL is bound to the quote ID through the @ID parameter below, so one
            // reader returns rows for all line item masters of the quote.
            String sql = GenerateLineItemLoadingSQLV2(true, genLineBOM);
            using (SqlCommand command = conn.CreateCommand())
            {
                command.CommandText = sql;
                command.CommandTimeout = CommandTimeOut; 
                command.Parameters.AddWithValue("@ID", quoteId);
                using (SqlDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid lineItemMaster = (Guid)reader["LineItemMasterID"];
                        // Rows whose master was not passed in lineMapping are skipped, so only the
                        // requested masters get line items.
                        if (lineMapping.ContainsKey(lineItemMaster))
                        {
                            Guid lineId = (Guid)reader["LineItemID"];

                            // Each collection starts empty and each lock date starts at
                            // DateTime.MinValue, so FillLineItemObject fills a blank object and
                            // anything it does not set keeps these empty defaults.
                            clsLineItem item = new clsLineItem()
                            {
                                LineItemID = lineId,
                                Discounts = new clsNameValueVisibleList(),
                                PricingModifiers = new clsNameValueVisibleList(),
                                DiscountCodes = new DiscountCodeList(),   //This causes real historical data to appear. Clear out the list before assigning your new query.
                                PricingModifiersCustomer = new clsNameValueVisibleList(),
                                ManagedAccessoryCodeList = new List<string>(),
                                ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(),
                                CostMods = new clsNameValueVisibleList(), //This causes real historical data to appear. Clear out the list before assigning your new query.
                                AppliedPromotions = new AppliedPromotionList(),   //This causes real historical data to appear. Clear out the list before assigning your new query.

                                //There are real cases of line level lock dates... Don't know how they happened but we need to track them too!
                                StartOrderDate = DateTime.MinValue,
                                StartQuoteDate = DateTime.MinValue,
                                StartShipDate = DateTime.MinValue,

                                StopOrderDate = DateTime.MinValue,
                                StopQuoteDate = DateTime.MinValue,
                                StopShipDate = DateTime.MinValue,

                                Retentions = new LineItemRetentionList(),
                                HeldItems = new LineItemHeldItemList(),
                                InstallationCharges = new ChargeList()
                            };
                            // TouchTimes and Warranties are cleared in place rather than replaced,
                            // so whatever the object holds after construction does not carry into
                            // the loaded item.
                            item.TouchTimes.Clear();
                            //LineItemWarranty cannot be null.
                            item.Warranties.Clear();


                            // FillLineItemObject may set this flag by reference, but its value is
                            // not used after the call.
                            bool calculateCompositePrices = false;
                            FillLineItemObject(item, reader, ref calculateCompositePrices);
                            object parentLineItemIdObject = reader["ParentLineItemID"];
                            // A NULL ParentLineItemID becomes Guid.Empty, which the second pass
                            // treats as a top-level line.
                            Guid parentLineItemId = parentLineItemIdObject == DBNull.Value ? Guid.Empty : (Guid)parentLineItemIdObject;
                            // The indexer assignment means a repeated LineItemID overwrites the
                            // earlier entry instead of throwing.
                            result[lineId] = new LineItemMetaData(lineId, lineItemMaster, item, parentLineItemId);
                        }
                    }
                }
            }

            // The hierarchy is linked only after the reader is closed and every row is in result,
            // so a child can find a parent that came later in the reader. Orphans are collected
            // here and removed afterwards, because removing from a dictionary while enumerating it
            // throws InvalidOperationException.
            List<Guid> toRemove = new List<Guid>();
            foreach (KeyValuePair<Guid, LineItemMetaData> kvp in result)
            {
                Guid lineItemId = kvp.Key;
                LineItemMetaData lineMetaData = kvp.Value;
                Guid lineItemMaster = lineMetaData.LineItemMasterID;
                clsLineItem item = lineMetaData.LineItemObject;
                Guid parentLineItemId = lineMetaData.ParentLineItemID;

                // Example: line A with no parent goes to its master through AddLineItem. Line B
                // with parent A is added to A.LineItems. Line C, whose parent X was not loaded, is
                // queued for removal.
                if (parentLineItemId == Guid.Empty)
                {
                    lineMapping[lineItemMaster].AddLineItem(item);
                }
                else
                {
                    LineItemMetaData parentLineMetaData;
                    if (result.TryGetValue(parentLineItemId, out  parentLineMetaData))
                    {
                        parentLineMetaData.LineItemObject.LineItems.Add(item);
                    }
                    else
                    {
                        // Only the orphan itself is removed. A line whose parent is the orphan was
                        // already attached to the orphan's LineItems and stays in result.
                        toRemove.Add(lineItemId);
                    }
                }

            }

            //in some dirty cases kids may have been added that did not have parents in the line masters 
            //that were requested (because not all line masters are loaded typically on quoute load)
            //so say the line master for a child line is with lineitemmasterID and that child is (bad name here) genLineBomID then a sibling
            //is in a different line (lineitemmasterid again) then the apsolult child tree will have some holes in it
            //so remove the ones that are missing a parent from our result set

            foreach (Guid remkey in toRemove)
            {
                result.Remove(remkey);
            }


            // The returned map holds every loaded top-level and child line except the orphans, and
            // the line objects are already linked into lineMapping's masters.
            return result;
        }


        /// <summary>
        /// Will call the loadline function for each line item master and then copy the line items to the resulting vector.  
        /// Security is also checked for each line.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="conn"></param>
        private void LoadAllLineItemsForMaster(Guid lineItemMasterID, clsLineItemMaster lim, QuoteRowSchemaVersions quoteRowSchemaVersion, LineLoadingOptions loadingOptions, SqlConnection conn)
        {
            // Only top-level lines (parentlineitemid null) are read here, in LineItemOrder. Each
            // one is then loaded on its own by LoadLineItem over the same connection.
            List<Guid> lines = new List<Guid>();
            using (SqlCommand lineItemCommand = new SqlCommand("Select LineItemID from LineItems where LineItemMasterID = @LineItemMasterID and parentlineitemid is null Order By LineItemOrder"))
            {
                SqlParameter param = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                param.Value = lineItemMasterID;
                lineItemCommand.Parameters.Add(param);
                lineItemCommand.CommandTimeout = CommandTimeOut; 
                lineItemCommand.CommandType = System.Data.CommandType.Text;
                lineItemCommand.Connection = conn;

                using (SqlDataReader reader = lineItemCommand.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        lines.Add((Guid)(reader[0]));
                    }
                }
            }

            // When the master has no top-level lines, the table-usage lookup and all LoadLineItem
            // calls are skipped.
            if (lines.Count > 0)
            {
                // Queried once and shared by every LoadLineItem call in the loop, rather than
                // fetched again for each line.
                var lineTablesInUse = GetLineItemTablesInUse(conn);

                foreach (Guid aLine in lines)
                {
                    // Lines are added in the order the query returned them, which is
                    // LineItemOrder.
                    lim.AddLineItem(LoadLineItem(aLine, quoteRowSchemaVersion, conn, lineTablesInUse, loadingOptions));
                }
            }
            //need to do this again incase there were line items added during the security pass
            lim.SortGreaterThanZero();
        }


        /// <summary>
        /// Determines if a disclaimer is valid for a client.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="clientID"></param>
        /// <returns></returns>
        public override bool ValidClientDisclaimerForClient(int id, Guid clientID)
        {
            // True when the stored procedure returns at least one row. The row's contents are
            // never read, only whether it exists.
            return (m_oRetry.ExecuteWithRetry(conn =>
            {
                using (SqlCommand command = new SqlCommand("IsDisclaimerValidForClient", conn))
                {
                    command.Parameters.AddWithValue("@ID", id);
                    command.Parameters.AddWithValue("@ClientID", clientID);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;

                    using (var reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            return true;
                        }
                    }
                }
                // No row means the disclaimer is not valid for this client.
                return false;
            }));
        }

        /// <summary>
        /// Gets a client disclaimer.
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public override string GetClientDisclaimer(int id)
        {
            // The first column of the first row holds the compressed disclaimer text, which
            // Zip.UnZipData turns back into a string. When there is no row, the method returns
            // string.Empty.
            return (m_oRetry.ExecuteWithRetry(conn => 
            {
                using (SqlCommand command = new SqlCommand("GetDisclaimerTextForClient", conn))
                {
                    command.Parameters.AddWithValue("@ID", id);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;

                    using (var reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            return Zip.UnZipData((byte[])reader[0]); 
                        }
                    }
                }
                return string.Empty;
            }));
        }

        /// <summary>
        /// Get the client's selectable disclaimers lazy loaded values for the client.
        /// </summary>
        /// <param name="clientID"></param>
        /// <returns>the list of disclaimer ids and names</returns>
        public override NameIDList GetDisclaimersForClientLimitedInfo(Guid clientID)
        {
            // Returns only the ID (column 0, int) and name (column 1, string) of each disclaimer,
            // without the text. When there are no rows, the list is empty.
            return (m_oRetry.ExecuteWithRetry(conn =>
            {
                // The list is created inside the lambda, so each run of the lambda starts with an
                // empty list.
                NameIDList ids = new NameIDList();

                using (SqlCommand command = new SqlCommand("GetDisclaimersForClientLimitedInfo", conn))
                {
                    command.Parameters.AddWithValue("@ClientID", clientID);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;

                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            NameID id = new NameID();
                            id.ID = reader.GetInt32(0);
                            id.Name = reader.GetString(1);

                            ids.Add(id);
                        }
                    }
                }
                return ids;
            }));
        }

        /// <summary>
        /// Get the client's default disclaimer id.
        /// </summary>
        /// <param name="clientID"></param>
        /// <returns>the disclaimer id</returns>
        public override int GetDefaultDisclaimerForClient(Guid clientID)
        {
            // Returns 0 when the procedure gives no row or a NULL ID, so callers can treat 0 as no
            // default.
            return (m_oRetry.ExecuteWithRetry(conn =>
            {
                int id = 0;

                using (SqlCommand command = new SqlCommand("GetDefaultDisclaimerIDForClient", conn))
                {
                    command.Parameters.AddWithValue("@ClientID", clientID);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;

                    using (var reader = command.ExecuteReader())
                    {
                        if (reader.Read() && !reader.IsDBNull(0))
                        {
                            id = reader.GetInt32(0);
                        }
                    }
                }
                return id;
            }));
        }

        /// <summary>
        /// Get the filtered list of disclaimers for a particular client
        /// </summary>
        /// <param name="clientID"></param>
        /// <returns>disclaimer list for the client</returns>
        public override ClientDisclaimerList GetDisclaimersForClient(Guid clientID)
        {
            // Full disclaimer rows are read in column order: ID, title, default flag, and
            // compressed text.
            return (m_oRetry.ExecuteWithRetry(conn =>
            {
                ClientDisclaimerList disclaimers = new ClientDisclaimerList();

                using (SqlCommand command = new SqlCommand("GetDisclaimersForClient", conn))
                {
                    command.Parameters.AddWithValue("@ClientID", clientID);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;

                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ClientDisclaimer disclaimer = new ClientDisclaimer();
                            // ClientID is taken from the argument, not read from the row.
                            disclaimer.ClientID = clientID;
                            disclaimer.ID = reader.GetInt32(0);
                            disclaimer.Title = reader.GetString(1);
                            // Convert.ToBoolean accepts either a bit or a numeric column value.
                            disclaimer.IsDefault = Convert.ToBoolean(reader[2]);
                            // The text is stored compressed and decompressed here, matching the
                            // Zip.ZipData calls in UpdateClientDisclaimer and AddClientDisclaimer.
                            disclaimer.Disclaimer = Zip.UnZipData((byte[])reader[3]); 

                            disclaimers.Add(disclaimer);
                        }
                    }
                }
                return disclaimers;
            }));
        }

        /// <summary>
        /// Deletes a client disclaimer.  A disclaimer is a string in the db that contains any boilerplate text that the user can insert into the quote.
        /// </summary>
        /// <param name="id"></param>
        public override void DeleteClientDisclaimer(int id)
        {
            // The transactional overload is used, so the delete is committed or rolled back as one
            // unit.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("DeleteClientDisclaimer", conn, trans))
                {
                    command.Parameters.AddWithValue("@ID", id);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;
                    command.ExecuteNonQuery(); 
                }
            }); 
        }

        /// <summary>
        /// Updates or Inserts a client disclaimer.  A disclaimer is a string in the db that contains any boilerplate text that the user can insert into the quote.
        /// </summary>
        /// <param name="disclaimer"></param>
        public override void SaveClientDisclaimer(ClientDisclaimer disclaimer)
        {
            // A positive ID means an existing row and is updated. An ID of 0 or below is inserted
            // as a new disclaimer. The new ID is not read back onto the object, so disclaimer.ID
            // keeps its old value after an insert.
            if (disclaimer.ID > 0)
            {
                UpdateClientDisclaimer(disclaimer);
            }
            else
            {
                AddClientDisclaimer(disclaimer); 
            }
        }

        /// <summary>
        /// Sets a client's disclaimer as default or not.
        /// A disclaimer is a string in the db that contains any boilerplate text that the user can insert into the quote.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="value"></param>
        public override void SetClientDisclaimerAsDefault(int id, int value)
        {
            // value is passed to the procedure as given. This method does not check it or limit it
            // to 0 or 1.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("SetClientDisclaimerAsDefault", conn, trans))
                {
                    command.Parameters.AddWithValue("@ID", id);
                    command.Parameters.AddWithValue("@Value", value);
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;
                    command.ExecuteNonQuery(); 
                }
            }); 
        }

        /// <summary>
        /// Update a client disclaimer.
        /// </summary>
        /// <param name="disclaimer"></param>
        private void UpdateClientDisclaimer(ClientDisclaimer disclaimer)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("UpdateClientDisclaimer", conn, trans))
                {
                    command.Parameters.AddWithValue("@ID", disclaimer.ID);
                    command.Parameters.AddWithValue("@ClientID", disclaimer.ClientID);
                    command.Parameters.AddWithValue("@Title", disclaimer.Title);
                    command.Parameters.AddWithValue("@IsDefault", disclaimer.IsDefault);
                    // The text is compressed before storage, so every reader must call
                    // Zip.UnZipData on this column.
                    command.Parameters.AddWithValue("@Disclaimer", Zip.ZipData(disclaimer.Disclaimer));
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;
                    command.ExecuteNonQuery(); 
                }
            }); 
        }

        /// <summary>
        /// Add a client disclaimer.
        /// </summary>
        /// <param name="disclaimer"></param>
        private void AddClientDisclaimer(ClientDisclaimer disclaimer)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // No @ID parameter is sent here, unlike UpdateClientDisclaimer.
                using (SqlCommand command = new SqlCommand("AddClientDisclaimer", conn, trans))
                {
                    command.Parameters.AddWithValue("@ClientID", disclaimer.ClientID);
                    command.Parameters.AddWithValue("@Title", disclaimer.Title);
                    command.Parameters.AddWithValue("@IsDefault", disclaimer.IsDefault);
                    command.Parameters.AddWithValue("@Disclaimer", Zip.ZipData(disclaimer.Disclaimer));
                    command.CommandTimeout = CommandTimeOut; 
                    command.CommandType = CommandType.StoredProcedure;
                    command.ExecuteNonQuery(); 
                }
            }); 
        }

        public override List<Guid> GetAllLineItemMasterIDs(Guid QuoteID)
        {
            // Only top-level masters (ParentLineItemMasterID null) are returned, in LineNumber
            // order. An unknown quote gives an empty list.
            string sSQL = "select LineItemMasterID from LineItemMaster where QuoteID = @QuoteID and ParentLineItemMasterID is null order by lineitemmaster.LineNumber";
            return m_oRetry.ExecuteWithRetry(con =>
            {
                var resultList = new List<Guid>();

                using (SqlCommand command = new SqlCommand(sSQL, con))
                {
                    SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    param.Value = QuoteID;
                    command.Parameters.Add(param);
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut; 
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            resultList.Add((Guid)reader["LineItemMasterID"]);
                        }
                    }
                }

                return resultList;
            });
        }

        #region AutoProcess

        public override void SaveAutoProcessFlag(int ProcessFlag)
        {
            // Holding m_oLockObject keeps this write from running at the same time as the other
            // locked methods of this instance.
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    // The UPDATE has no WHERE clause, so it writes the flag to every row of
                    // ServerProcessing.
                    using (SqlCommand command = new SqlCommand("update ServerProcessing set AutoProcess = @ProcessFlag", conn, trans))
                    {
                        command.Parameters.AddWithValue("@ProcessFlag", ProcessFlag);
                        command.CommandTimeout = CommandTimeOut; 
                        command.ExecuteNonQuery();
                    }
                });
            }
        }


        public override int GetAutoProcessStatus()
        {
            lock (m_oLockObject)
            {
                return (m_oRetry.ExecuteWithRetry(conn =>
                {
                    // Defaults to 1 when ServerProcessing has no rows. Otherwise the first row's
                    // AutoProcess value is returned.
                    int ret = 1; 
                    using (SqlCommand command = new SqlCommand("select AutoProcess from ServerProcessing", conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandTimeout = CommandTimeOut; 
                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                ret = reader.GetInt32(0); 
                            }
                        }
                    }
                    return ret;
                }));
            }
        }
       
        #endregion        

        #region MessageOfTheDay GLOBAL Code

        public override MessageOfTheDay.clsMessageOfTheDayList GetAllMessageOfTheDay()
        {
            lock (m_oLockObject)
            {
                return (m_oRetry.ExecuteWithRetry(conn =>
                {
                    // Each column is checked for DBNull, and a NULL column leaves that property at
                    // the value the message object starts with.
                    MessageOfTheDay.clsMessageOfTheDayList messages = new MessageOfTheDay.clsMessageOfTheDayList();
                    using (SqlCommand command = new SqlCommand("GetAllMessageOfTheDay", conn))
                    {
                        command.CommandTimeout = CommandTimeOut;
                        command.CommandType = CommandType.StoredProcedure;

                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                MessageOfTheDay.clsMessageOfTheDay motd = new MessageOfTheDay.clsMessageOfTheDay();

                                if (reader["ID"] != DBNull.Value)
                                    motd.ID = new Guid(reader["ID"].ToString());
                                if (reader["Title"] != DBNull.Value)
                                    motd.Title = reader["Title"].ToString();
                                if (reader["Contents"] != DBNull.Value)
                                    motd.Contents = reader["Contents"].ToString();
                                if (reader["Priority"] != DBNull.Value)
                                    motd.Priority = Convert.ToInt32(reader["Priority"]);
                                if (reader["DateCreated"] != DBNull.Value)
                                    motd.DateCreated = Convert.ToDateTime(reader["DateCreated"]);
                                if (reader["LastUpdated"] != DBNull.Value)
                                    motd.LastUpdated = Convert.ToDateTime(reader["LastUpdated"]);
                                if (reader["Format"] != DBNull.Value)
                                    motd.Format = (MessageOfTheDay.MessageFormat)Convert.ToInt32(reader["Format"]);
                                if (reader["Acknowledgeable"] != DBNull.Value)
                                    motd.Acknowledgeable = Convert.ToBoolean(reader["Acknowledgeable"]);
                                messages.Add(motd);
                            }
                        }
                    }

                    // Brand and application links are loaded only when there is at least one
                    // message to attach them to.
                    if (messages.Count > 0)
                    {
                        // This helper opens its own ExecuteWithRetry call while the outer one is
                        // still running. It also takes m_oLockObject again, which the current
                        // thread already holds.
                        GetMessageOfTheDayToBrands(messages);
                        GetMessageOfTheDayToApplications(messages);
                    }

                    return messages;
                }));
            }
        }

        /// <summary>
        /// Reads every row of MessageofTheDayToBrand, not only rows for the given messages. It
        /// builds a map from message ID to a list of distinct brand IDs, then assigns each list to
        /// the message whose ID matches.
        /// </summary>
        private void GetMessageOfTheDayToBrands(MessageOfTheDay.clsMessageOfTheDayList messages)
        {
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn =>
                {
                    Dictionary<Guid, List<int>> messageBrands = new Dictionary<Guid, List<int>>();

                    using (SqlCommand command = new SqlCommand("SELECT * FROM MessageofTheDayToBrand", conn))
                    {
                        command.CommandTimeout = CommandTimeOut;
                        command.CommandType = CommandType.Text;

                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                Guid messageID = Guid.Empty;
                                // Guid.Empty and -1 mark a NULL column. Rows with either marker
                                // are skipped, so a stored brand ID of -1 would also be ignored.
                                int brandID = -1;

                                if (reader["MessageID"] != DBNull.Value)
                                    messageID = new Guid(reader["MessageID"].ToString());
                                if (reader["BrandID"] != DBNull.Value)
                                    brandID = Convert.ToInt32(reader["BrandID"].ToString());

                                if (messageID != Guid.Empty && brandID != -1)
                                {
                                    // Example: the rows (M1,3), (M1,3), (M1,5), (M2,3) give M1 the
                                    // list [3,5] and M2 the list [3], because the second (M1,3) is
                                    // dropped as a duplicate.
                                    if (messageBrands.ContainsKey(messageID))
                                    {
                                        if (!messageBrands[messageID].Contains(brandID))
                                        {
                                            messageBrands[messageID].Add(brandID);
                                        }
                                    }
                                    else
                                    {
                                        messageBrands.Add(messageID, new List<int>());
                                        messageBrands[messageID].Add(brandID);
                                    }
                                }
                            }
                        }
                    }

                    if (messages.Count > 0 && messageBrands.Count > 0)
                    {
                        foreach (MessageOfTheDay.clsMessageOfTheDay MOTD in messages)
                        {
                            // A message with no association rows keeps whatever Brands value it
                            // already had.
                            if (messageBrands.ContainsKey(MOTD.ID))
                            {
                                MOTD.Brands = messageBrands[MOTD.ID];
                            }
                        }
                    }
                }));
            }
        }

        #endregion

        public override int MessageOfTheDayCount(Guid userID)
        {
            lock (m_oLockObject)
            {
                StringBuilder sbCommand;
                Int32 nTotalMessages = 0; 

                // The allowed brands are fetched once, before the retry call, so a retried attempt
                // does not fetch them again.
                List<int> lBrands = GetBrandsAllowed(AppConfig.BrandFilter, userID, null, true);
                return (m_oRetry.ExecuteWithRetry(conn => 
                {
                    // The builder is recreated inside the lambda, so a retried attempt does not
                    // append the brand filter a second time. Messages with no brand link at all
                    // are always counted.
                    sbCommand = new StringBuilder("SELECT Count(*) FROM MessageOfTheDay MOTD LEFT JOIN MessageOfTheDayToBrand MOTDTB ON MOTDTB.MessageID = MOTD.ID WHERE MOTDTB.BrandID IS NULL ");

                    if (lBrands != null && lBrands.Count > 0)
                    {
                        bool bFirst = true;

                        // The integer brand IDs are written into the SQL text. Example: brands
                        // [2,7] add "OR MOTDTB.BrandID IN ( 2, 7)". A null or empty list leaves
                        // only the unbranded messages.
                        sbCommand.Append("OR MOTDTB.BrandID IN ( ");
                        foreach (int nBrandID in lBrands)
                        {
                            if (bFirst == false)
                            {
                                sbCommand.Append(", ");
                            }
                            else
                            {
                                bFirst = false;
                            }
                            sbCommand.Append(nBrandID);
                        }
                        sbCommand.Append(")");
                    }

                    // COUNT(*) runs over the LEFT JOIN, so it counts joined rows. A message linked
                    // to two allowed brands adds two to the total.
                    using (SqlCommand command = new SqlCommand(sbCommand.ToString(), conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandTimeout = CommandTimeOut;
                        using (SqlDataReader reader = command.ExecuteReader()) 
                        {
                            if (reader.Read() && !reader.IsDBNull(0))
                                nTotalMessages = reader.GetInt32(0);                        
                        }
                    }
                    return nTotalMessages;

                }));
            }
        }

        /// <summary>
        /// Runs on the caller's connection and transaction, so the delete rolls back together with
        /// the rest of the caller's save.
        /// </summary>
        private void DeleteMOTDToBrandsAssociations(Guid messageOfTheDayID, SqlConnection conn, SqlTransaction trans)
        {
            lock (m_oLockObject)
            {
                //clear out the existing associations.
                string sDelete = "DELETE FROM MessageOfTheDayToBrand WHERE MessageID = @MessageID";

                using (SqlCommand deleteMessageOfTheDayToBrandCommand = new SqlCommand(sDelete, conn, trans))
                {
                    deleteMessageOfTheDayToBrandCommand.Parameters.AddWithValue("@MessageID", messageOfTheDayID);
                    deleteMessageOfTheDayToBrandCommand.ExecuteNonQuery();
                }
            }
        }

        public override void AddEditMessageOfTheDay(MessageOfTheDay.clsMessageOfTheDay MOTD)
        {
            lock (m_oLockObject)
            {
                // The message row and all its association changes run in one transaction, so a
                // failure leaves the old links in place.
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand command = new SqlCommand("UpdateMessageOfTheDay", conn, trans))
                    {
                        // A new Guid is written back to MOTD before the parameters are built. The
                        // caller then sees the assigned ID, and a retried attempt reuses it
                        // instead of creating another.
                        command.CommandType = CommandType.StoredProcedure;

                        //use the existing if for an update, or generate a new guid if an add is happening.
                        if (MOTD.ID == Guid.Empty)
                            MOTD.ID = Guid.NewGuid();
                        command.Parameters.AddWithValue("@MessageID", MOTD.ID);

                        // An empty title or contents, a Priority of -1 or below, and
                        // DateTime.MinValue dates are not sent, so the procedure gets no value for
                        // those parameters. A Priority of 0 is still sent.
                        if (!string.IsNullOrEmpty(MOTD.Title))
                            command.Parameters.AddWithValue("@Title", MOTD.Title);
                        if (!string.IsNullOrEmpty(MOTD.Contents))
                            command.Parameters.AddWithValue("@Contents", MOTD.Contents);
                        if (MOTD.Priority > -1)
                            command.Parameters.AddWithValue("@Priority", MOTD.Priority);
                        if (MOTD.DateCreated != DateTime.MinValue)
                            command.Parameters.AddWithValue("@DateCreated", MOTD.DateCreated);
                        if (MOTD.LastUpdated != DateTime.MinValue)
                            command.Parameters.AddWithValue("@LastUpdated", MOTD.LastUpdated);

                        command.Parameters.AddWithValue("@Format", MOTD.Format);
                        command.Parameters.AddWithValue("@Acknowledgeable", MOTD.Acknowledgeable);

                        command.ExecuteNonQuery();
                    }

                    //First deal with brands that this message is activated for.
                    DeleteMOTDToBrandsAssociations(MOTD.ID, conn, trans);

                    // The message is wrapped in a one-item list because FillMOTDToBrands works on
                    // a list. Brands must not be null here.
                    if (MOTD.Brands.Count > 0)
                    {
                        MessageOfTheDay.clsMessageOfTheDayList messages = new MessageOfTheDay.clsMessageOfTheDayList();
                        messages.Add(MOTD);
                        FillMOTDToBrands(messages, conn, trans);
                    }

                    //Then deal with application visibility
                    DeleteMessageOfTheDayToApplications(MOTD.ID, conn, trans);

                    if (MOTD.MessagesToApplications.Count > 0)
                    {
                        MessageOfTheDay.clsMessageOfTheDayList messages = new MessageOfTheDay.clsMessageOfTheDayList();
                        messages.Add(MOTD);
                        FillMessageOfTheDayToApplications(messages, conn, trans);
                    }
                });
            }
        }



        /// <summary>
        /// Loads the whole MessageofTheDayToBrand table into a DataSet, adds one new row for each
        /// brand of each message, and lets the adapter insert the added rows. Called from
        /// AddEditMessageOfTheDay after the message's old links are deleted in the same
        /// transaction, so the loaded table no longer holds them.
        /// </summary>
        private void FillMOTDToBrands(MessageOfTheDay.clsMessageOfTheDayList messages, SqlConnection conn, SqlTransaction trans)
        {
            lock (m_oLockObject)
            {
                if(messages.Count > 0)
                {
                    using (SqlCommand command = new SqlCommand("Select MessageID, BrandID FROM MessageofTheDayToBrand", conn, trans))
                    {                        
                        using (SqlDataAdapter adapt = new SqlDataAdapter(command))
                        {
                            command.CommandType = CommandType.Text;
                            // Creating the builder attaches it to the adapter, so Update can
                            // generate the INSERT for new rows. The instance itself does not need
                            // to be kept.
                            new SqlCommandBuilder(adapt); 
                            // AddWithKey loads the table's key information along with the rows,
                            // which the command builder uses to generate its commands.
                            adapt.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                            using (System.Data.DataSet ds = new System.Data.DataSet())
                            {
                                adapt.Fill(ds, "MessageofTheDayToBrand");
                                // Example: a table with 10 rows and a message with Brands [1,4]
                                // ends with 12 rows, and Update inserts only the 2 added rows.
                                int rowsBefore = ds.Tables[0].Rows.Count;

                                foreach (MessageOfTheDay.clsMessageOfTheDay MOTD in messages)
                                {
                                    foreach (int brandID in MOTD.Brands)
                                    {
                                        DataRow newRow = ds.Tables[0].NewRow();
                                        newRow["MessageID"] = MOTD.ID;
                                        newRow["BrandID"] = brandID;
                                        ds.Tables[0].Rows.Add(newRow);
                                    }
                                }

                                // When no rows were added, for example when every message has an
                                // empty Brands list, Update is skipped.
                                if (ds.Tables[0].Rows.Count > rowsBefore)
                                {
                                    adapt.Update(ds, "MessageofTheDayToBrand");
                                }
                            }
                        }
                    }
                }
            }
        }
        #endregion
    }
}
