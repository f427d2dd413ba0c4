/*
 * Maps SQL Server rows to quote, security, line item and message objects for this remote data
 * access class. Public overrides get their connection from the lambda passed to
 * m_oRetry.ExecuteWithRetry. Private helpers run on a connection, and for saves a transaction,
 * that the caller already holds. Quote-level loaders run one joined query per table for a whole
 * quote, buffer each row with its LineItemID, then attach it to lines through a caller-supplied
 * LineItemID mapping. Per-line loaders filter by LineItemID and fill a list directly. Both read
 * discount rows through shared column-list templates and the same reader helpers.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data; // SqlDbType, CommandType
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;


#endregion Using

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Provides data access services to the database for remoting.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Quote QuoteInfo Methods

        /// <summary>
        /// Returns the quote's OrderDate. It returns DateTime.MinValue both when no Quotes row
        /// matches the ID and when the column is NULL, so callers cannot tell those two cases
        /// apart.
        /// </summary>
        public override DateTime GetOrderDate(Guid QuoteID)
        {
            // The whole query runs inside the lambda, so the connection it uses is the one
            // m_oRetry hands in, and the lambda's return value becomes the method's result.
            return m_oRetry.ExecuteWithRetry<DateTime>(conn =>
            {
                // MinValue is the fallback that survives when the reader returns no row or a NULL
                // date.
                var returnDate = DateTime.MinValue;
                using (var cmd = new SqlCommand("Select OrderDate from Quotes where QuoteID = @QuoteID", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = QuoteID;
                    using (SqlDataReader myReader = cmd.ExecuteReader())
                    {
                        // Only the first row is read. If more than one Quotes row shared the ID,
                        // the rest would be ignored.
                        if (myReader.Read())
                        {
                            if (!myReader.IsDBNull(0))
                            {
                                returnDate = myReader.GetDateTime(0);
                            }
                        }
                    }
                }
                return returnDate;
            });
        }

        #endregion Quote QuoteInfo Methods

        #region User/Client Methods

        /// <summary>
        /// Always returns parseable XML. A missing user row, a NULL column, or a blank or
        /// whitespace-only value all become the empty "&lt;ZALDETIASecurity /&gt;" root element,
        /// never an empty string.
        /// </summary>
        private string GetUserSecurityXML(SqlConnection pplusConn, Guid userID)
        {
            // Every path below overwrites this initial empty string before it is returned.
            var security = "";
            using (var myCommand = new SqlCommand("Select SecurityXML from users where UserID = @UserID", pplusConn))
            {
                var UserID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                UserID.Value = userID;
                myCommand.Parameters.Add(UserID);

                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.CommandType = CommandType.Text;
                using (var myReader = myCommand.ExecuteReader())
                {
                    // No row means the user ID is not in the users table. That case takes the else
                    // branch at the bottom and yields the empty root element.
                    if (myReader.Read())
                    {
                        if (myReader.IsDBNull(0))
                        {
                            security = "<ZALDETIASecurity />";
                        }
                        else
                        {
                            security = myReader.GetString(0);
                            // Trim() catches whitespace-only values as well as empty strings. For
                            // example, "   " becomes the empty root element rather than being
                            // returned as is.
                            if (security.Trim() == "")
                            {
                                security =  "<ZALDETIASecurity />";
                            }
                        }
                    }
                    else
                    {
                        security =  "<ZALDETIASecurity />";
                    }
                }
                return security;

            }

        }

        /// <summary>
        /// Get the security info from the Groups table.
        /// </summary>
        /// <param name="pplusConn">Database connection object</param>
        /// <param name="userID">User that this security is for</param>
        private string GetGroupSecurityXML(SqlConnection pplusConn, Guid userID)
        {
            var security = "";
            // The inner join drops a user whose groupID matches no Groups row. Such a user, and an
            // unknown user, both reach the no-row branch and get the empty root element.
            using (var myCommand = new SqlCommand("Select Groups.groupSecurityXML from Users inner join Groups on users.groupID = Groups.GroupID where users.userid = @UserID", pplusConn))
            {
                var iUserID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                iUserID.Value = userID;
                myCommand.Parameters.Add(iUserID);

                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.CommandType = CommandType.Text;
                using (var myReader = myCommand.ExecuteReader())
                {
                    if (myReader.Read())
                    {
                        // A NULL column and a blank or whitespace-only string are treated alike,
                        // so callers always receive an XML element string from this method.
                        if (myReader.IsDBNull(0))
                        {
                            security =  "<ZALDETIASecurity />";
                        }
                        else
                        {
                            security = myReader.GetString(0);
                            if (security.Trim() == "")
                            {
                                security =  "<ZALDETIASecurity />";
                            }
                        }
                    }
                    else
                    {
                        security = "<ZALDETIASecurity />";
                    }
                }
            }

            return security;
        }

        /// <summary>
        /// Combines parent and child client security XML into one document through XMLMerger, with
        /// both lookups running on the same connection inside one ExecuteWithRetry call.
        /// </summary>
        public override string GetClientSecurityXML(Guid ParentClientID, Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry<string>(conn =>
            {
                // Get Security for client and the Parent client
                var ParentSecurityXML = ParentClientID == Guid.Empty ? string.Empty : GetClientSecurityXML(ParentClientID, conn);
                // The same rule applies to the child: Guid.Empty skips the lookup and passes
                // string.Empty, while an unknown non-empty ID returns the empty root element.
                var ChildSecurityXML = ClientID == Guid.Empty ? string.Empty : GetClientSecurityXML(ClientID, conn);

                // The parent XML is the first constructor argument and the child XML the second.
                // Swapping them would change which side XMLMerger treats as the parent.
                return new XMLMerger(ParentSecurityXML, ChildSecurityXML).MergeXML();
            });
        }

        /// <summary>
        /// This overload differs from the public one only by parameter order and connection type.
        /// It reads one client's clientSecurityXML, with the same NULL, blank and missing-row
        /// fallbacks as the user and group lookups.
        /// </summary>
        private string GetClientSecurityXML(Guid ClientID, SqlConnection pplusConn)
        {
            var security = "";
            using (var myCommand = new SqlCommand("Select clientSecurityXML from clients where clientid = @ClientID", pplusConn))
            {
                var iClientID = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                iClientID.Value = ClientID;
                myCommand.Parameters.Add(iClientID);

                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.CommandType = CommandType.Text;
                using (var myReader = myCommand.ExecuteReader())
                {
                    if (myReader.Read())
                    {
                        if (myReader.IsDBNull(0))
                        {
                            security = "<ZALDETIASecurity />";
                        }
                        else
                        {
                            security = myReader.GetString(0);
                            if (security.Trim() == "")
                            {
                                security = "<ZALDETIASecurity />";
                            }
                        }
                    }
                    else
                    {
                        security = "<ZALDETIASecurity />";
                    }

                }
            }

            return security;
        }

        #endregion

        #region LineItem Methods

        /// <summary>
        /// Loads one line item and its dependent data. The table-in-use flags are fetched on the
        /// same connection just before the load, so each load sees the flag value current at that
        /// moment.
        /// </summary>
        public override clsLineItem LoadLineItem(Guid lineItemId, QuoteRowSchemaVersions quoteRowSchemaVersion)
        {
            return m_oRetry.ExecuteWithRetry<clsLineItem>(oPPlusConn =>
            {
                // The import context is the only case handled here; every other Context value
                // leaves SkipLoadingUnitDrawings false.
                var loadingOptions = new LineLoadingOptions
                {
                    // Skip loading this if we do not need it
                    SkipLoadingUnitDrawings = Context == RemoteDataAccessSQLContext.Import
                };

                return LoadLineItem(lineItemId, quoteRowSchemaVersion, oPPlusConn, GetLineItemTablesInUse(oPPlusConn), loadingOptions);
            });
        }

        /// <summary>
        /// Calls a stored procedure that reports, through an output parameter, a bitmask of
        /// LineItemTables flags. LoadLineItem tests each flag before querying the matching table.
        /// </summary>
        private LineItemTables GetLineItemTablesInUse(SqlConnection pplusConn)
        {
            using (var cmd = new SqlCommand("dbo.GetLineItemTablesInUse", pplusConn))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;

                // The value arrives only through this output parameter, which is why
                // ExecuteNonQuery is used and no result set is read.
                var lineItemTablesInUseParam = new SqlParameter("@LineItemTablesInUse", SqlDbType.Int);
                lineItemTablesInUseParam.Direction = ParameterDirection.Output;
                cmd.Parameters.Add(lineItemTablesInUseParam);

                cmd.ExecuteNonQuery();

                // The int is cast straight to the flags enum. If it came back as DBNull,
                // Convert.ToInt32 would turn it into 0, and every table would then be treated as
                // unused.
                return (LineItemTables)Convert.ToInt32(lineItemTablesInUseParam.Value);
            }
        }

        /// <summary>
        /// Fills a new line item in a fixed order: schema-specific core fields first, then PO data,
        /// child lines, dates, drawings, EDI string, attachments, taxes, touch times, warranties,
        /// installation charges, retentions, held items and the client SKU. Each optional part is
        /// either loaded or given an empty default according to its flag.
        /// </summary>
        private clsLineItem LoadLineItem(Guid lineItemId, QuoteRowSchemaVersions quoteRowSchemaVersion, SqlConnection pplusConn, LineItemTables LineItemTablesInUse, LineLoadingOptions loadingOptions)
        {
            var lineItem = new clsLineItem { LineItemID = lineItemId };

            // The schema version decides which loader fills the core columns. Any enum value
            // without a case here throws, so adding a version requires a new case.
            switch (quoteRowSchemaVersion)
            {
                case QuoteRowSchemaVersions.VersionOne:
                    LoadLineItemSchemaVersionOne(lineItem, pplusConn, LineItemTablesInUse, loadingOptions);
                    break;

                case QuoteRowSchemaVersions.VersionTwo:

                    LoadLineItemSchemaVersionTwo(lineItem, pplusConn, LineItemTablesInUse, loadingOptions);
                    break;

                default:
                    throw new Exception("Unhandled quote schema version: " + quoteRowSchemaVersion.ToString());
            }

            // Each flag test masks one bit. For example, with flags value 0 every optional table
            // is skipped, and the line gets an empty PO item, MinValue dates, empty attachment
            // arrays and empty charge, retention and held-item lists.
            if ((LineItemTablesInUse & LineItemTables.POLineItems) == 0)
            {
                lineItem.POLineItem = new clsPOLineItem();
            }
            else
            {
                lineItem.POLineItem = LoadPOLineItem(lineItem.LineItemID, pplusConn);
            }

            // Child lines are loaded recursively with the same schema version, flags and loading
            // options. A child's children are therefore loaded under the same rules as the parent.
            lineItem.LineItems = LoadChildLineItems(lineItem.LineItemID, quoteRowSchemaVersion, pplusConn, LineItemTablesInUse, loadingOptions);

            // Without the dates table all six start and stop dates are set to DateTime.MinValue,
            // which the loaded path would otherwise replace with stored values.
            if ((LineItemTablesInUse & LineItemTables.LineItemDates) == 0)
            {
                lineItem.StartOrderDate = DateTime.MinValue;
                lineItem.StartQuoteDate = DateTime.MinValue;
                lineItem.StartShipDate = DateTime.MinValue;
                lineItem.StopOrderDate = DateTime.MinValue;
                lineItem.StopQuoteDate = DateTime.MinValue;
                lineItem.StopShipDate = DateTime.MinValue;
            }
            else
            {
                LoadLineItemProductGroupDates(lineItem, pplusConn);
            }

            if ((LineItemTablesInUse & LineItemTables.LineItemAdditionalDrawings) != 0)
            {
                LoadLineItemAdditionalDrawings(lineItem, pplusConn);
            }

            if ((LineItemTablesInUse & LineItemTables.LineitemEDIString) != 0)
            {
                lineItem.EDIString = LoadEDIString(lineItem.LineItemID, pplusConn);
            }

            // Both attachment collections are given zero-length arrays rather than null, so the
            // file-name and data arrays keep matching lengths of 0.
            if ((LineItemTablesInUse & LineItemTables.LineItemsSpecialOrderAttachment) == 0)
            {
                lineItem.SpecialOrderAttachmentFileNameMulti = Array.Empty<string>();
                lineItem.SpecialOrderAttachmentDataMulti = new byte[0][];
            }
            else
            {
                LoadLineItemSpecialOrderAttachment(lineItem, pplusConn);
            }

            if ((LineItemTablesInUse & LineItemTables.LineItemsTaxes) != 0)
            {
                LoadLineItemsTaxes(lineItem, pplusConn);
            }

            // The touch-time and warranty collections are cleared before the flag test, so they
            // end up empty whenever their table is not in use.
            lineItem.TouchTimes.Clear();
            if ((LineItemTablesInUse & LineItemTables.LineItemTouchTimes) != 0)
            {
                LoadLineItemTouchTimes(lineItem, pplusConn);
            }

            lineItem.Warranties.Clear();
            if ((LineItemTablesInUse & LineItemTables.LineItemWarranties) != 0)
            {
                LoadLineItemWarranties(lineItem, pplusConn);
            }

            if ((LineItemTablesInUse & LineItemTables.LineItemInstallationCharges) == 0)
            {
                lineItem.InstallationCharges = new ChargeList();
            }
            else
            {
                lineItem.InstallationCharges = LoadLineLevelInstallationCharges(lineItem.LineItemID, pplusConn);
            }

            // Retentions and held items are replaced with new lists before their loaders run. The
            // loaders are then expected to add to these lists rather than create them.
            lineItem.Retentions = new LineItemRetentionList();
            if ((LineItemTablesInUse & LineItemTables.LineItemRetentions) != 0)
            {
                LoadLineItemRetentions(lineItem, pplusConn);
            }
            lineItem.HeldItems = new LineItemHeldItemList();
            if ((LineItemTablesInUse & LineItemTables.LineItemHeldItems) != 0)
            {
                LoadLineItemHeldItems(lineItem, pplusConn);
            }

            // A ClientSKUID of 0 means no lookup is made and ClientSKU keeps its default. Any
            // other value is resolved through m_oSKUDataAccess on the same connection.
            if (lineItem.ClientSKUID != 0)
            {
                lineItem.ClientSKU = m_oSKUDataAccess.GetStockUnitDescription(-1, lineItem.ClientSKUID, pplusConn);
            }

            return lineItem;
        }

        /// <summary>
        /// Returns the message queue as a DataSet whose single filled table is named
        /// "MessageQueue". Callers must read it by that name.
        /// </summary>
        public override DataSet GetAllMessages(bool LimitByUser)
        {
            // The lock on m_oLockObject lets only one caller at a time run this retry block on
            // this instance; other callers wait here until it finishes.
            lock (m_oLockObject) // Added to fix contention issue
            {
                return m_oRetry.ExecuteWithRetry<DataSet>(conn =>
                {
                    using (var oCmd = new SqlCommand("GetAllMessagesFromMessageQueue", conn))
                    {
                        oCmd.CommandTimeout = CommandTimeOut;
                        oCmd.CommandType = CommandType.StoredProcedure;

                        // LimitByUser is sent as a bit alongside the instance's gUserID. The
                        // stored procedure decides how the two are used together.
                        CreateParams(oCmd, "@LimitByUser", SqlDbType.Bit, LimitByUser);
                        CreateParams(oCmd, "@UserID", SqlDbType.UniqueIdentifier, gUserID);

                        var oAdapter = new SqlDataAdapter(oCmd);
                        var oReturnData = new DataSet();
                        // Fill opens and closes the reader itself on the supplied connection and
                        // creates the "MessageQueue" table on first use.
                        oAdapter.Fill(oReturnData, "MessageQueue");

                        return oReturnData;
                    }
                });
            }
        }

        #endregion

        #region LineItemDiscounts

        /// <summary>
        /// Loads the discounts of every line in a quote with one query and attaches them to line
        /// objects through childLineMapping. A row whose LineItemID is not a key in the mapping is
        /// skipped without error.
        /// </summary>
        private void LoadQuoteLineItemDiscounts(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            var loadedDiscounts = new List<Tuple<Guid, clsNameValueVisible>>();

            using (var discountCommand = conn.CreateCommand())
            {
                // The column template takes the table alias through string.Format, here "LID.".
                // LineItemID is appended after the template columns, so the ordinal positions that
                // ReadLineItemDiscount relies on stay the same as in the per-line query.
                discountCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_DISCOUNTS_COLUMNS, @"LID.")},LI.LineItemID FROM LineItemDiscounts LID INNER JOIN LineItems LI ON LI.LineItemID = LID.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID ORDER BY LID.DiscountOrder";
                discountCommand.CommandTimeout = CommandTimeOut;
                discountCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var discountReader = discountCommand.ExecuteReader())
                {
                    while (discountReader.Read())
                    {
                        // LineItemID is read by name, so its position at the end of the select
                        // list does not disturb the ordinal-based reader.
                        var lineItemId = (Guid)discountReader["LineItemID"];
                        loadedDiscounts.Add(new Tuple<Guid, clsNameValueVisible>(lineItemId, ReadLineItemDiscount(discountReader)));
                    }
                }
            }

            // Attachment happens only after the reader is disposed. Because the query is ordered
            // by DiscountOrder, each line's rows are added in that order. For example, rows with
            // orders 2 and 1 for line A are added as 1 then 2.
            foreach (var tuple in loadedDiscounts)
            {
                LineItemMetaData value;
                if (childLineMapping.TryGetValue(tuple.Item1, out value))
                {
                    value.LineItemObject.Discounts.Add(tuple.Item2);
                }
            }
        }

        /// <summary>
        /// Load the given line item's discounts 
        /// </summary>
        /// <param name="LineItemID">ID of the line item whose discounts are to be loaded</param>
        /// <param name="pplusConn">Database connection object</param>
        /// <returns>Collection of requested discounts (clsNameValueVisible objects)</returns>
        private clsNameValueVisibleList LoadLineItemDiscounts(Guid LineItemID, SqlConnection pplusConn)
        {
            // Loads one line's discounts in DiscountOrder. An empty template prefix gives bare
            // column names, and the ordinals match the quote-level query.
            var LineItemDiscounts = new clsNameValueVisibleList();

            using (var myCommand = new SqlCommand($"SELECT {string.Format(LINE_ITEM_DISCOUNTS_COLUMNS, string.Empty)} FROM LineItemDiscounts WHERE LineItemID = @LineItemID ORDER BY DiscountOrder", pplusConn))
            {
                myCommand.CommandTimeout = CommandTimeOut;

                var iLineItemID = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
                iLineItemID.Value = LineItemID;
                myCommand.Parameters.Add(iLineItemID);

                SqlDataReader myReader = null;

                using (myReader = myCommand.ExecuteReader())
                {
                    while (myReader.Read())
                    {
                        LineItemDiscounts.Add(ReadLineItemDiscount(myReader));
                    }
                }
            }

            return LineItemDiscounts;
        }

        /// <summary>
        /// Reads columns strictly by position, so the column template must list these ten fields in
        /// this order: name, value, visible, custom, override, original value, override type,
        /// sequence, grouper and promotion ID.
        /// </summary>
        private clsNameValueVisible ReadLineItemDiscount(SqlDataReader oReader)
        {
            clsNameValueVisible lineItemDiscount = new clsNameValueVisible();

            // The index is advanced after each read. Inserting a column into the template without
            // updating this sequence would shift every later field.
            int index = 0;

            lineItemDiscount.Name = oReader[index++].ToString();
            // The value column must hold a non-null decimal, because the direct (decimal) cast
            // throws on DBNull or any other type. The decimal is then stored as text.
            lineItemDiscount.Value = Convert.ToString((decimal)oReader[index++]);
            lineItemDiscount.Visible = Convert.ToBoolean(oReader[index++]);

            // Custom and Override treat NULL as false. Any non-null value goes through
            // Convert.ToBoolean, so 0 becomes false and 1 becomes true.
            object val = oReader[index++];
            lineItemDiscount.Custom = val != DBNull.Value && Convert.ToBoolean(val);

            val = oReader[index++];
            lineItemDiscount.Override = val != DBNull.Value && Convert.ToBoolean(val);

            // A NULL original value becomes the string "0", not null or an empty string.
            val = oReader[index++];
            lineItemDiscount.OriginalValue = val == DBNull.Value ? "0" : Convert.ToString(val);

            // For the remaining four fields, NULL leaves the property at whatever default
            // clsNameValueVisible gives it. The override type is converted through Convert.ToInt32
            // before the enum cast.
            val = oReader[index++];
            if (val != DBNull.Value)
            {
                lineItemDiscount.ModOverrideType = (PriceModOverrideType)Convert.ToInt32(val);
            }

            // SequenceID uses a direct (int) unbox, so the column must come back as a 32-bit int.
            // PromotionID below uses Convert.ToInt32, which also accepts other numeric types.
            val = oReader[index++];
            if (val != DBNull.Value)
            {
                lineItemDiscount.SequenceID = (int)val;
            }

            val = oReader[index++];
            if (val != DBNull.Value)
            {
                lineItemDiscount.Grouper = val.ToString();
            }

            val = oReader[index++]; // PromotionID
            if (val != DBNull.Value)
            {
                lineItemDiscount.PromotionID = Convert.ToInt32(val);
            }

            return lineItemDiscount;
        }

        #endregion

        #region LineitemTwoStepCompanyDiscounts

        /// <summary>
        /// Loads two-step company discounts for a whole quote in one joined query and attaches them
        /// through childLineMapping. Rows for lines missing from the mapping are dropped.
        /// </summary>
        private void LoadQuoteLineItemTwoStepCompanyDiscounts(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            var loadedTwoStepCompanyDiscounts = new List<Tuple<Guid, clsNameValueVisible>>();

            using (var discountCommand = conn.CreateCommand())
            {
                // This query has no ORDER BY, so the order of each line's discounts follows
                // whatever order the server returns.
                discountCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_TWO_STEP_COMPANY_DISCOUNTS_COLUMNS, @"LITSCD.")},LI.LineItemID FROM dbo.LineItemTwoStepCompanyDiscounts LITSCD INNER JOIN LineItems LI ON LITSCD.LineItemID = LI.LineItemID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                discountCommand.CommandTimeout = CommandTimeOut;
                discountCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var discountReader = discountCommand.ExecuteReader())
                {
                    while (discountReader.Read())
                    {
                        var lineItemId = (Guid)discountReader["LineItemID"];
                        loadedTwoStepCompanyDiscounts.Add(new Tuple<Guid, clsNameValueVisible>(lineItemId, ReadLineItemTwoStepCompanyDiscount(discountReader)));
                    }
                }
            }

            foreach (var tuple in loadedTwoStepCompanyDiscounts)
            {
                LineItemMetaData value;
                if (childLineMapping.TryGetValue(tuple.Item1, out value))
                {
                    value.LineItemObject.TwoStepCompanyDiscounts.Add(tuple.Item2);
                }
            }
        }

        /// <summary>
        /// Per-line counterpart of the quote-level loader. It adds directly to the line's existing
        /// TwoStepCompanyDiscounts collection rather than replacing it.
        /// </summary>
        private void LoadLineItemTwoStepCompanyDiscounts(clsLineItem lineItem, SqlConnection connection)
        {
            using (var myCommand = connection.CreateCommand())
            {
                myCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_TWO_STEP_COMPANY_DISCOUNTS_COLUMNS, string.Empty)} FROM dbo.LineItemTwoStepCompanyDiscounts WHERE LineItemID = @LineItemID";
                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.Parameters.AddWithValue("@LineItemID", lineItem.LineItemID);
                using (var myReader = myCommand.ExecuteReader())
                {
                    while (myReader.Read())
                    {
                        lineItem.TwoStepCompanyDiscounts.Add(ReadLineItemTwoStepCompanyDiscount(myReader));
                    }
                }
            }
        }

        /// <summary>
        /// Reads by column name, so column order in the template does not matter here. The (string)
        /// cast requires DiscountName to be non-null.
        /// </summary>
        private clsNameValueVisible ReadLineItemTwoStepCompanyDiscount(SqlDataReader oReader)
        {
            return new clsNameValueVisible((string)oReader["DiscountName"], Convert.ToString(oReader["DiscountValue"]));
        }

        /// <summary>
        /// Replaces the line's stored two-step discounts with the in-memory list. All existing rows
        /// are deleted first, then one stored procedure call is made per item, all inside the
        /// caller's transaction.
        /// </summary>
        private void SaveLineItemTwoStepCompanyDiscounts(clsLineItem lineItem, SqlConnection connection, SqlTransaction trans)
        {
            // Deleting first makes the save a full replace. An empty TwoStepCompanyDiscounts list
            // leaves the line with no rows at all.
            DeleteLineItemTwoStepCompanyDiscounts(lineItem.LineItemID, connection, trans);
            using (var myCommand = new SqlCommand("dbo.AddLineItemTwoStepCompanyDiscount", connection, trans))
            {
                myCommand.CommandType = CommandType.StoredProcedure;
                myCommand.CommandTimeout = CommandTimeOut;

                foreach (clsNameValueVisible twoStepCompanyDiscount in lineItem.TwoStepCompanyDiscounts)
                {
                    // The single command is reused across the loop, so its parameters must be
                    // cleared each time. Without this, a second item would add duplicate parameter
                    // names.
                    myCommand.Parameters.Clear();
                    myCommand.Parameters.AddWithValue("@LineItemID", lineItem.LineItemID);
                    myCommand.Parameters.AddWithValue("@DiscountName", twoStepCompanyDiscount.Name);
                    // The value written is ValueD converted to decimal, not the string Value,
                    // which is what the loaders fill.
                    myCommand.Parameters.AddWithValue("@DiscountValue", Convert.ToDecimal(twoStepCompanyDiscount.ValueD));
                    myCommand.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Removes every two-step company discount row for the line. It must run on the same
        /// transaction as the inserts that follow it.
        /// </summary>
        private void DeleteLineItemTwoStepCompanyDiscounts(Guid lineItemID, SqlConnection connection, SqlTransaction trans)
        {
            using (var myCommand = new SqlCommand("dbo.DeleteLineItemTwoStepCompanyDiscounts", connection, trans))
            {
                myCommand.CommandType = CommandType.StoredProcedure;
                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.Parameters.AddWithValue("@LineItemID", lineItemID);
                myCommand.ExecuteNonQuery();
            }
        }

        #endregion

        #region LineItemDiscountCodes

        /// <summary>
        /// Loads discount codes for a whole quote, then their price modifiers, and only then
        /// attaches the finished codes to lines through childLineMapping.
        /// </summary>
        private void LoadQuoteLineItemDiscountCodes(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            var loadedDiscountCodes = new List<Tuple<Guid, DiscountCode>>();
            using (var discountCodeCommand = conn.CreateCommand())
            {
                discountCodeCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_DISCOUNT_CODES_COLUMNS, @"LIDC.")},LI.LineItemID FROM LineItemDiscountCodes LIDC INNER JOIN LineItems LI ON LI.LineItemID = LIDC.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                discountCodeCommand.CommandTimeout = CommandTimeOut;
                discountCodeCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var discountCodeReader = discountCodeCommand.ExecuteReader())
                {
                    while (discountCodeReader.Read())
                    {
                        var lineItemId = (Guid)discountCodeReader["LineItemID"];
                        loadedDiscountCodes.Add(new Tuple<Guid, DiscountCode>(lineItemId, ReadLineItemDiscountCode(discountCodeReader)));
                    }   
                }

                // The modifier query runs only when at least one code was found. Its rows could
                // match nothing otherwise, so the round trip is saved.
                if (loadedDiscountCodes.Count > 0)
                {
                    // The same command and its @QuoteID parameter are reused. This works only
                    // because the first reader was disposed above, since a SqlConnection allows
                    // one open data reader at a time unless multiple active result sets are
                    // enabled.
                    discountCodeCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_DISCOUNT_CODE_TO_PRICE_MOD_COLUMNS, @"LIDCPM.")},LI.LineItemID FROM LineItemDiscountCodeToPriceMod LIDCPM INNER JOIN LineItems LI ON LIDCPM.LineItemID = LI.LineItemID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                    using (var loaderReader = discountCodeCommand.ExecuteReader())
                    {
                        while (loaderReader.Read())
                        {
                            var lineItemId = (Guid)loaderReader["LineItemID"];
                            var discountCodeName = loaderReader["DiscountCode"].ToString();
                            // Each modifier row goes to the first buffered code with the same
                            // LineItemID and the same case-sensitive name. If two codes on one
                            // line share a name, only the first ever receives modifiers.
                            foreach (var tuple in loadedDiscountCodes)
                            {
                                if (tuple.Item1 == lineItemId && tuple.Item2.Name.Equals(discountCodeName))
                                {
                                    tuple.Item2.AddPricingModifier(loaderReader["PriceMod"].ToString());
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            // Codes whose lines are not in childLineMapping are discarded here, together with any
            // modifiers already added to them.
            foreach (var tuple in loadedDiscountCodes)
            {
                LineItemMetaData value;
                if (childLineMapping.TryGetValue(tuple.Item1, out value))
                {
                    value.LineItemObject.DiscountCodes.Add(tuple.Item2);
                }
            }
        }

        /// <summary>
        /// Per-line version of the discount code load. It reads the codes first, then attaches
        /// modifiers by name on the same command.
        /// </summary>
        private DiscountCodeList LoadLineItemDiscountCodes(Guid LineItemID, SqlConnection pplusConn)
        {
            var LineItemDiscountCodes = new DiscountCodeList();
            using (var myCommand = pplusConn.CreateCommand())
            {
                myCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_DISCOUNT_CODES_COLUMNS, string.Empty)} FROM LineItemDiscountCodes WHERE LineItemID = @LineItemID";
                myCommand.CommandTimeout = CommandTimeOut;
                myCommand.Parameters.AddWithValue("@LineItemID", LineItemID);

                using (var myReader = myCommand.ExecuteReader())
                {
                    while (myReader.Read())
                    {
                        LineItemDiscountCodes.Add(ReadLineItemDiscountCode(myReader));
                    }
                }

                // Skipped when the line has no codes. The first reader has already been closed by
                // its using block before the command is executed again.
                if (LineItemDiscountCodes.Count > 0)
                {
                    myCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_DISCOUNT_CODE_TO_PRICE_MOD_COLUMNS, String.Empty)} FROM LineItemDiscountCodeToPriceMod WHERE LineItemID = @LineItemID";
                    using (var myReader = myCommand.ExecuteReader())
                    {
                        while (myReader.Read())
                        {
                            string discountCode = myReader["DiscountCode"].ToString();
                            // Matching is by exact, case-sensitive name, and the loop stops at the
                            // first match. A modifier row naming a code not in the list is
                            // ignored.
                            foreach (DiscountCode tmpDiscountCode in LineItemDiscountCodes)
                            {
                                if (tmpDiscountCode.Name.Equals(discountCode))
                                {
                                    tmpDiscountCode.AddPricingModifier(myReader["PriceMod"].ToString());
                                    break;
                                }
                            }
                        }
                        myReader.Close();
                    }
                }
            }

            return LineItemDiscountCodes;
        }

        private DiscountCode ReadLineItemDiscountCode(SqlDataReader myReader)
        {
            DiscountCode tmpDiscountCode = new DiscountCode();
            tmpDiscountCode.Name = (string)myReader["Name"];
            tmpDiscountCode.ID = (Guid)myReader["ID"];
            // Enum.Parse accepts either a member name or a numeric string. An unrecognised name
            // throws an ArgumentException.
            if (myReader["AutoGenerated"] != DBNull.Value)
                tmpDiscountCode.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), myReader["AutoGenerated"].ToString());
            return tmpDiscountCode;
        }
        #endregion

        #region LineItemCostMods

        /// <summary>
        /// Loads cost modifiers for every line in a quote with one joined query and attaches them
        /// through childLineMapping. It follows the same buffer-then-attach pattern as the discount
        /// loaders.
        /// </summary>
        private void LoadQuoteLineItemCostMods(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            var loadedCostMods = new List<Tuple<Guid, clsNameValueVisible>>();

            using (var costModCommand = conn.CreateCommand())
            {
                // Ordering by ModOrder makes each line receive its cost mods in that order,
                // because rows are appended one by one as they are read.
                costModCommand.CommandText = $@"SELECT {string.Format(LINE_ITEM_COST_MODS_COLUMNS, @"LICM.")},LI.LineItemID FROM LineItemCostMods LICM INNER JOIN LineItems LI ON LI.LineItemID = LICM.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID ORDER BY LICM.ModOrder";
                costModCommand.CommandTimeout = CommandTimeOut;
                costModCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var costModReader = costModCommand.ExecuteReader())
                {
                    while (costModReader.Read())
                    {
                        var lineItemId = (Guid)costModReader["LineItemID"];
                        loadedCostMods.Add(new Tuple<Guid, clsNameValueVisible>(lineItemId, ReadLineItemCostMod(costModReader)));
                    }
                }
            }

            // Rows are attached only after the reader closes. A row for a LineItemID not present
            // in the mapping is silently skipped.
            foreach (var tuple in loadedCostMods)
            {
                LineItemMetaData value;
                if (childLineMapping.TryGetValue(tuple.Item1, out value))
                {
                    value.LineItemObject.CostMods.Add(tuple.Item2);
                }
            }
        }
        #endregion
    }
}
