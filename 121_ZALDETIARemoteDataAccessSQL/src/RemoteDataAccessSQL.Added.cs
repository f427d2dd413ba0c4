// The abstract members of ARemoteDataAccessSQL that no other piece of RemoteDataAccessSQL implements, and the
// private members its pieces call that none holds (DeleteLineItemMaster, GetConfiguratorClientShippingInfo,
// GetRootQuoteAndMetaData, LoadQuoteLimitedInfo, m_sDatabaseConnection, ...) and the small types they name
// (XSQL, TablesAndPermissionNames, the inventory transaction sources). Each points at the helper that holds the work
// (DiscountCodeDataAccess, GetQuoteQuickInfo, AddMessage, the DeleteLineItemMaster* helpers), or reads the same
// tables as LocalDataAccess's version of the member does.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Implements data access over SQL Server. Each database call runs as a delegate passed to
        /// m_oRetry.ExecuteWithRetry, which supplies a connection, or a connection and a
        /// transaction in the two-argument form. Reads use parameterized SQL and copy non-NULL
        /// columns onto domain objects, so object defaults stay where a column is NULL; a missing
        /// row mostly gives "", an empty list or a default object. Quote and line item master
        /// deletion clears attachments first, then removes masters depth-first inside one
        /// transaction. Quote trees are built by recursing over GetQuoteChildren, and the companion
        /// types hold statement text, procedure and permission names and transaction source codes.
        /// </summary>
        private bool SyncDiscountsAndChargesDataToERP
        {
            // When AppConfig is null this is false, so discount writes then skip syncing to the
            // ERP. The value is read on every access, so a configuration change applies to the
            // next call.
            get { return AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP; }
        }

        #region Discount codes
        public override DiscountCodeList GetAllDiscountCodes()
        {
            return m_oRetry.ExecuteWithRetry(conn => DiscountCodeDataAccess.GetAllDiscountCodes(conn));
        }

        public override void AddEditDiscountCode(DiscountCode discountCode)
        {
            // The sync flag is read inside the delegate, so it is evaluated each time the retry
            // helper runs it rather than once when the method is entered.
            m_oRetry.ExecuteWithRetry(conn => DiscountCodeDataAccess.AddEditDiscountCode(conn, SyncDiscountsAndChargesDataToERP, discountCode));
        }

        public override void DeleteDiscountCode(Guid ID)
        {
            m_oRetry.ExecuteWithRetry(conn => DiscountCodeDataAccess.DeleteDiscountCode(conn, SyncDiscountsAndChargesDataToERP, ID));
        }

        /// <summary>
        /// A code of the brand or of no brand; "" when none matches.
        /// </summary>
        public override string GetDiscountCodeDescription(string Name, int BrandID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // A row matches when it belongs to the given brand or has a NULL BrandID, which
                // means it belongs to no brand. With BrandID 7, a code stored for brand 7 and one
                // stored with no brand both qualify, and ExecuteScalar returns the Description of
                // the first row the server returns.
                using (var cmd = new SqlCommand("SELECT Description FROM DiscountCodes WHERE Name = @Name AND (BrandID = @BrandID OR BrandID IS NULL)", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    // A null Name is sent as an empty string so the parameter always carries a
                    // value; a null name then matches only a code whose Name is empty.
                    cmd.Parameters.AddWithValue("@Name", Name ?? string.Empty);
                    cmd.Parameters.AddWithValue("@BrandID", BrandID);
                    object value = cmd.ExecuteScalar();
                    // ExecuteScalar gives null when no row matches and DBNull.Value when the row's
                    // Description is NULL; both become "".
                    return value == null || value == DBNull.Value ? "" : (string)value;
                }
            });
        }
        #endregion

        #region Excluded dates
        public override ExcludedDatesList GetAllExcludedDates()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // The list is created inside the delegate, so if the retry helper runs the
                // delegate again, that run starts from an empty list and rows are not added twice.
                var excludedDates = new ExcludedDatesList();
                using (var cmd = new SqlCommand("SELECT ID, ExcludedDay FROM ExcludedDates", conn))
                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                        excludedDates.Add(new ExcludedDates { ID = (int)reader["ID"], ExcludedDay = (DateTime)reader["ExcludedDay"] });
                }
                return excludedDates;
            });
        }

        /// <summary>
        /// Adds the date; the table numbers the entry (every caller passes ID -1).
        /// </summary>
        public override void AddExclusionDate(DateTime date, int ID)
        {
            // date.Date drops the time of day, so 14:30 on a given day is stored as midnight of
            // that day. The table assigns the row's ID.
            ExecuteNonQuery("INSERT INTO ExcludedDates (ExcludedDay) VALUES (@ExcludedDay)", "@ExcludedDay", date.Date);
        }

        public override void DeleteExclusionDate(int ID)
        {
            ExecuteNonQuery("DELETE FROM ExcludedDates WHERE ID = @ID", "@ID", ID);
        }
        #endregion

        #region Quotes
        public override string GetQuoteNumber(Guid QuoteID)
        {
            // Opens a connection and transaction through the retry helper and delegates to the
            // overload below, which runs the query inside them.
            return m_oRetry.ExecuteWithRetry((conn, trans) => GetQuoteNumber(QuoteID, conn, trans));
        }

        /// <summary>
        /// "" when the quote is missing or has no number (the query of 089's SharedSQLDataAccess.GetQuoteNumber, which is internal there).
        /// </summary>
        public override string GetQuoteNumber(Guid QuoteID, SqlConnection conn, SqlTransaction trans)
        {
            // Uses the caller's connection and transaction, so inside an open transaction the read
            // also sees that transaction's uncommitted changes.
            using (var cmd = new SqlCommand("SELECT QuoteNumber FROM Quotes WHERE QuoteID = @QuoteID", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                object value = cmd.ExecuteScalar();
                return value == null || value == DBNull.Value ? "" : (string)value;
            }
        }

        public override QuoteLimitedInfo GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren)
        {
            return GetQuoteQuickInfo(QuoteID, AddQuoteChildren);
        }

        /// <summary>
        /// The quotes of the project less those to skip, at most maxNum of them (no limit when maxNum is 0 or less).
        /// </summary>
        public override QuoteLimitedInfoList GetQuoteLimitedInfo(string projectName, int maxNum, List<Guid> quoteIDsToSkip)
        {
            // All matching IDs are read in one pass and the reader is closed before any quote is
            // loaded. GetQuoteQuickInfo then fetches each quote outside this delegate.
            var quoteIDs = m_oRetry.ExecuteWithRetry(conn =>
            {
                var ids = new List<Guid>();
                using (var cmd = new SqlCommand("SELECT QuoteID FROM Quotes WHERE ProjectName = @ProjectName", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@ProjectName", projectName ?? string.Empty);
                    using (var reader = cmd.ExecuteReader())
                        while (reader.Read())
                            ids.Add(reader.GetGuid(0));
                }
                return ids;
            });
            var list = new QuoteLimitedInfoList();
            foreach (Guid quoteID in quoteIDs)
            {
                // The limit is checked before each add and counts only quotes already in the
                // result. With maxNum 2, IDs [a, b, c] in the order the query returns them and a
                // to skip, the result is b then c; maxNum 0 returns b and c as well.
                if (maxNum > 0 && list.Count >= maxNum)
                    break;
                // A null skip list skips nothing. Each kept quote is loaded without its children.
                if (quoteIDsToSkip == null || !quoteIDsToSkip.Contains(quoteID))
                    list.Add(GetQuoteQuickInfo(quoteID, false));
            }
            return list;
        }

        /// <summary>
        /// The number of quotes whose error status is not None.
        /// </summary>
        public override int GetQuoteErrorCount()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // Rows whose ErrorStatus is NULL are excluded along with those holding
                // QuoteErrors.None, so only quotes with a set, non-None status are counted.
                using (var cmd = new SqlCommand("SELECT COUNT(*) FROM Quotes WHERE ErrorStatus IS NOT NULL AND ErrorStatus <> @None", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@None", (int)QuoteErrors.None);
                    return Convert.ToInt32(cmd.ExecuteScalar());
                }
            });
        }

        public override void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount)
        {
            // Stores 1 when childQuotesCount is above zero and 0 otherwise; 3 gives 1, while 0 or
            // a negative count gives 0.
            ExecuteNonQuery("UPDATE Quotes SET HasChildQuotes = @HasChildQuotes WHERE QuoteID = @QuoteID", "@HasChildQuotes", Convert.ToInt32(childQuotesCount > 0), "@QuoteID", quotationID);
        }

        /// <summary>
        /// Deletes the quote's line item masters and the quote with its links, in one transaction.
        /// </summary>
        public override bool DeleteQuote(Guid QuoteID)
        {
            // The master IDs are read once and used in both phases below. Attachments are cleared
            // first, one retry call per master, and they are not part of the transaction that
            // follows.
            List<Guid> lineItemMasterIDs = GetAllLineItemMasterIDs(QuoteID);
            foreach (Guid lineItemMasterID in lineItemMasterIDs)
                m_oRetry.ExecuteWithRetry(conn => DeleteLineItemMasterAttachments(lineItemMasterID, conn));
            // Masters are removed first, each with its child masters. The quote's preferences, its
            // parent and child links in both directions and its recent-quote entries follow, and
            // the Quotes row goes last, so rows that refer to the quote are gone before it.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                foreach (Guid lineItemMasterID in lineItemMasterIDs)
                    DeleteLineItemMaster(conn, lineItemMasterID, true, trans);
                foreach (string sql in new[] { "DELETE FROM QuotePreferences WHERE QuoteID = @QuoteID", "DELETE FROM QuotesToQuotes WHERE ChildQuoteID = @QuoteID OR ParentQuoteID = @QuoteID",
                    "DELETE FROM UserRecentQuotes WHERE QuotationID = @QuoteID", "DELETE FROM Quotes WHERE QuoteID = @QuoteID" })
                {
                    using (var cmd = new SqlCommand(sql, conn, trans))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                        cmd.ExecuteNonQuery();
                    }
                }
            });
            // Reports true once the transactional block returns; a failure inside the block is not
            // turned into false here.
            return true;
        }

        /// <summary>
        /// The top quote of QuoteID's family, as BuildQuoteTree starts its tree; null when there is no such quote.
        /// QuoteLimitedInfo carries no display fields, so the field metadata stays empty.
        /// </summary>
        private QuoteLimitedInfo GetRootQuoteAndMetaData(Guid QuoteID, bool loadChildren, SqlConnection conn, out DisplayFieldMetaDataList metaData)
        {
            metaData = new DisplayFieldMetaDataList();
            // FindParentQuoteID resolves QuoteID to the top quote of its family on the given
            // connection. The top quote is then loaded without children.
            QuoteLimitedInfo root = GetQuoteQuickInfo(FindParentQuoteID(QuoteID, conn), false);
            // The result is treated as missing when GetQuoteQuickInfo returns an object whose
            // QuoteID is Guid.Empty.
            return root.QuoteID == Guid.Empty ? null : root;
        }

        /// <summary>
        /// With loadChildren, hangs the children under info, and theirs under them.
        /// </summary>
        private void LoadQuoteLimitedInfo(QuoteLimitedInfo info, Guid QuoteID, DisplayFieldMetaDataList metaData, bool loadChildren, SqlConnection conn)
        {
            // Stops for a null node, when children are not wanted, or when the quote is flagged as
            // having no child quotes. HasChildQuotes is the flag UpdateChildQuoteFlag maintains.
            if (info == null || !loadChildren || !info.HasChildQuotes)
                return;
            // Each child is visited in turn, so the whole subtree is loaded. If root R has
            // children A and B and A has child C, then R.Children is [A, B] and A.Children is [C].
            info.Children = GetQuoteChildren(QuoteID);
            foreach (QuoteLimitedInfo child in info.Children)
                LoadQuoteLimitedInfo(child, child.QuoteID, metaData, true, conn);
        }
        #endregion

        #region Line item masters
        public override bool DeleteLineItemMaster(Guid oIMid, Guid QuoteID)
        {
            // The master and its child masters are deleted; QuoteID plays no part here.
            DeleteLineItemMaster(oIMid);
            return true;
        }

        private void DeleteLineItemMaster(Guid lineItemMasterID)
        {
            // Clears attachments in its own retry call, then deletes the master tree in a separate
            // transactional call, the same order DeleteQuote uses.
            m_oRetry.ExecuteWithRetry(conn => DeleteLineItemMasterAttachments(lineItemMasterID, conn));
            m_oRetry.ExecuteWithRetry((conn, trans) => DeleteLineItemMaster(conn, lineItemMasterID, true, trans));
        }

        /// <summary>
        /// Deletes the master's line items and its own rows; with deleteChildMasters, its child masters first.
        /// </summary>
        private void DeleteLineItemMaster(SqlConnection conn, Guid lineItemMasterID, bool deleteChildMasters, SqlTransaction trans)
        {
            if (deleteChildMasters)
            {
                // The child IDs are gathered and the reader disposed before recursing. Without
                // MARS, SqlClient allows only one open reader per connection, so the nested
                // deletes could not run while this reader is open.
                var childIDs = new List<Guid>();
                using (var cmd = new SqlCommand("SELECT LineItemMasterID FROM LineItemMaster WHERE ParentLineItemMasterID = @ParentLineItemMasterID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ParentLineItemMasterID", lineItemMasterID);
                    using (var reader = cmd.ExecuteReader())
                        while (reader.Read())
                            childIDs.Add(reader.GetGuid(0));
                }
                // The recursion goes depth-first: grandchildren are deleted before children, and
                // children before this master.
                foreach (Guid childID in childIDs)
                    DeleteLineItemMaster(conn, childID, true, trans);
            }
            // Dependent rows for this master are removed through the helpers before its
            // LineItemMaster row, all on the same transaction, so a failure in any step rolls back
            // the whole deletion.
            DeleteLineItemsForMaster(lineItemMasterID, null, null, conn, trans);
            DeleteLineItemMasterTouchQuoteTakeoffData(lineItemMasterID, conn, string.Empty, trans);
            DeleteLineItemMasterTouchQuoteTabletInformationData(lineItemMasterID, conn, trans);
            DeleteLineItemMasterSpecialOrderUnit(lineItemMasterID, conn, trans);
            DeleteLineItemMasterUnitDrawingImage(lineItemMasterID, conn, trans);
            DeleteLineItemMasterAdditionalDrawings(lineItemMasterID, conn, trans);
            using (var cmd = new SqlCommand("DELETE FROM LineItemMaster WHERE LineItemMasterID = @LineItemMasterID", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// The number of the line's master (the quote line), the line's description, and whether it is a child line; the values stay as passed when the line is missing.
        /// </summary>
        public override void GetLineItemInfo(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            // Lambdas cannot capture ref parameters, so the values are copied into locals, set
            // inside the delegate, and written back at the end. A missing line therefore leaves
            // the caller's values unchanged.
            string number = sLineItemNumber, description = sLineItemDesc;
            bool childLine = isLineItemChildLine;
            m_oRetry.ExecuteWithRetry(conn =>
            {
                // LineItems.* is joined to the master to get MasterNumber. The line's own fields
                // come from the LineItems row.
                using (var cmd = new SqlCommand("SELECT LineItems.*, LineItemMaster.LineNumber AS MasterNumber FROM LineItems INNER JOIN LineItemMaster ON LineItemMaster.LineItemMasterID = LineItems.LineItemMasterID WHERE LineItems.LineItemID = @LineItemID", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@LineItemID", gLineItemID);
                    using (var reader = cmd.ExecuteReader())
                    {
                        if (!reader.Read())
                            return;
                        number = reader["MasterNumber"].ToString();
                        // A stored compressed description takes precedence and is unzipped. The
                        // plain Description column is used only if the reader has that column and
                        // it is not NULL.
                        if (reader["DescriptionComp"] != DBNull.Value)
                            description = Zip.UnZipData((byte[])reader["DescriptionComp"]);
                        else if (DetermineIfFieldExistsInReader(reader, "Description") && reader["Description"] != DBNull.Value)
                            description = (string)reader["Description"];
                        // A line is a child line only when ParentLineItemID is neither NULL nor
                        // Guid.Empty.
                        childLine = reader["ParentLineItemID"] != DBNull.Value && (Guid)reader["ParentLineItemID"] != Guid.Empty;
                    }
                }
            });
            sLineItemNumber = number;
            sLineItemDesc = description;
            isLineItemChildLine = childLine;
        }
        #endregion

        #region Clients
        public override DataSet GetClientBilling2(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var cmd = new SqlCommand("SELECT Clients.* FROM Clients WHERE ClientID = @ClientID", conn))
                using (var adapter = new SqlDataAdapter(cmd))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);
                    var ds = new DataSet();
                    // The result is filled into a table named "Clients"; an unknown ClientID gives
                    // that table with no rows.
                    adapter.Fill(ds, "Clients");
                    return ds;
                }
            });
        }

        /// <summary>
        /// The client's billing data; a Clients object with its defaults when the client is missing.
        /// </summary>
        public override Clients GetClientBilling(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var client = new Clients();
                using (var cmd = new SqlCommand("SELECT * FROM Clients WHERE ClientID = @ClientID", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);
                    using (var reader = cmd.ExecuteReader())
                    {
                        if (!reader.Read())
                            return client;
                        // Returns null for a NULL column, so each ?? below keeps the Clients
                        // default for that field.
                        Func<string, string> text = column => reader[column] == DBNull.Value ? null : Convert.ToString(reader[column]);
                        client.ClientID = (Guid)reader["ClientID"];
                        if (reader["TaxExempt"] != DBNull.Value) client.TaxExempt = Convert.ToBoolean(reader["TaxExempt"]);
                        if (reader["DefaultSalesRep"] != DBNull.Value) client.DefaultSalesRep = (Guid)reader["DefaultSalesRep"];
                        client.ClientName = text("ClientName") ?? client.ClientName;
                        client.BillName = text("BillName") ?? client.BillName;
                        client.BillAddress1 = text("BillAddress1") ?? client.BillAddress1;
                        client.BillAddress2 = text("BillAddress2") ?? client.BillAddress2;
                        client.BillAddress3 = text("BillAddress3") ?? client.BillAddress3;
                        client.BillCity = text("BillCity") ?? client.BillCity;
                        client.BillCounty = text("BillCounty") ?? client.BillCounty;
                        client.BillState = text("BillState") ?? client.BillState;
                        client.BillZip = text("BillZip") ?? client.BillZip;
                        client.BillPhone = text("BillPhone") ?? client.BillPhone;
                        client.BillFax = text("BillFax") ?? client.BillFax;
                        client.Tax1 = text("Tax1") ?? client.Tax1;
                        client.Tax2 = text("Tax2") ?? client.Tax2;
                        client.IntegrationID = text("IntegrationID") ?? client.IntegrationID;
                        client.IntegrationID2 = text("IntegrationID2") ?? client.IntegrationID2;
                        client.IntegrationID3 = text("IntegrationID3") ?? client.IntegrationID3;
                        client.ExtraData = text("ExtraData") ?? client.ExtraData;
                        client.Comment = text("Comment") ?? client.Comment;
                        client.ClientTerms = text("ClientTerms") ?? client.ClientTerms;
                        if (reader["CreditHold"] != DBNull.Value) client.CreditHold = Convert.ToBoolean(reader["CreditHold"]);
                        if (reader["CreditLimit"] != DBNull.Value) client.CreditLimit = Convert.ToDouble(reader["CreditLimit"]);
                        if (reader["HasCreditLimit"] != DBNull.Value) client.HasCreditLimit = Convert.ToBoolean(reader["HasCreditLimit"]);
                        if (reader["ProductionPriority"] != DBNull.Value) client.ProductionPriority = Convert.ToInt32(reader["ProductionPriority"]);
                        if (reader["QuoteClientMarkupSetupChargePct"] != DBNull.Value) client.QuoteClientMarkupSetupCharge = Convert.ToDouble(reader["QuoteClientMarkupSetupChargePct"]);
                        string currencyCode = text("CurrencyCode");
                        // A numeric code is cast straight to CurrencyCodeTypes; "US", "USA" or
                        // "USD" map to US, and "CAN" or "CDN" map to CDN. A NULL or any other text
                        // fails int.TryParse and matches no name, so the default stays.
                        if (int.TryParse(currencyCode, out int code))
                            client.CurrencyCode = (CurrencyCodeTypes)code;
                        else if (currencyCode == "US" || currencyCode == "USA" || currencyCode == "USD")
                            client.CurrencyCode = CurrencyCodeTypes.US;
                        else if (currencyCode == "CAN" || currencyCode == "CDN")
                            client.CurrencyCode = CurrencyCodeTypes.CDN;
                        // Column ExtraField<i> fills ExtraFields[i - 1], so ExtraField3 goes to
                        // index 2. NULL columns leave their slot at its default.
                        for (int i = 1; i <= NumberOfExtraFields; i++)
                            if (reader["ExtraField" + i] != DBNull.Value)
                                client.ExtraFields[i - 1] = reader["ExtraField" + i].ToString();
                    }
                }
                return client;
            });
        }

        /// <summary>
        /// The set extra fields 1 to 5 of the shipping address, in order; an unknown ID gives an empty list.
        /// </summary>
        public override List<string> GetClientShippingExtraFields(Guid shippingID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var extraFields = new List<string>();
                using (var cmd = new SqlCommand("SELECT ExtraField1, ExtraField2, ExtraField3, ExtraField4, ExtraField5 FROM ClientsShipAddresses WHERE ID = @ID", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@ID", shippingID);
                    using (var reader = cmd.ExecuteReader())
                        if (reader.Read())
                            for (int i = 0; i < 5; i++)
                                if (!reader.IsDBNull(i))
                                    extraFields.Add(reader.GetString(i));
                }
                return extraFields;
            });
        }

        public override ClientShippingInfo GetConfiguratorClientShippingInfo(Guid ShippingID)
        {
            return m_oRetry.ExecuteWithRetry(conn => GetConfiguratorClientShippingInfo(ShippingID, conn));
        }

        private ClientShippingInfo GetConfiguratorClientShippingInfo(Guid ShippingID, SqlConnection conn)
        {
            var info = new ClientShippingInfo();
            // This stays Guid.Empty when the address is missing or has no branch, and then no
            // branch lookup is made.
            Guid shippingBranchID = Guid.Empty;
            using (var cmd = new SqlCommand("SELECT * FROM ClientsShipAddresses WHERE ID = @ID", conn))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@ID", ShippingID);
                // The reader is disposed before GetShippingBranches runs on the same connection,
                // since SqlClient without MARS rejects a second command while a reader is open.
                using (var reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        Func<string, string> text = column => reader[column] == DBNull.Value ? null : Convert.ToString(reader[column]);
                        info.Name = text("Name") ?? info.Name;
                        info.Country = text("Country") ?? info.Country;
                        info.State = text("State") ?? info.State;
                        info.Zip = text("Zip") ?? info.Zip;
                        if (reader["Tax1"] != DBNull.Value) info.Tax1 = Convert.ToDouble(reader["Tax1"]);
                        if (reader["Tax2"] != DBNull.Value) info.Tax2 = Convert.ToDouble(reader["Tax2"]);
                        info.TaxID = text("TaxID") ?? info.TaxID;
                        info.ExtraField1 = text("ExtraField1") ?? info.ExtraField1;
                        info.ExtraField2 = text("ExtraField2") ?? info.ExtraField2;
                        info.ExtraField3 = text("ExtraField3") ?? info.ExtraField3;
                        info.ExtraField4 = text("ExtraField4") ?? info.ExtraField4;
                        info.ExtraField5 = text("ExtraField5") ?? info.ExtraField5;
                        if (reader["ShippingBranchID"] != DBNull.Value) shippingBranchID = (Guid)reader["ShippingBranchID"];
                    }
                }
            }
            if (shippingBranchID != Guid.Empty)
            {
                ShippingBranchList branches = GetShippingBranches(false, shippingBranchID, conn);
                // Only the first returned branch's name is used. If no branch comes back,
                // ShippingBranchName keeps its default.
                if (branches.Count > 0)
                    info.ShippingBranchName = branches[0].Name;
            }
            return info;
        }
        #endregion

        #region Users, PK versions, messages
        public override DataSet GetUserCompanyInfo(Guid UserID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var cmd = new SqlCommand("SELECT CompanyName, CompanyAddress1, CompanyAddress2, CompanyAddress3, CompanyCity, CompanyState, CompanyFax, CompanyPhone, CompanyZip, CompanyEmail FROM Users WHERE UserID = @UserID", conn))
                using (var adapter = new SqlDataAdapter(cmd))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@UserID", UserID);
                    var ds = new DataSet();
                    // The company fields are returned as a table named "Users", which has no rows
                    // for an unknown UserID.
                    adapter.Fill(ds, "Users");
                    return ds;
                }
            });
        }

        /// <summary>
        /// The comment stored with the PK version; "" when it has none.
        /// </summary>
        public override string GetPKVersionComment(Guid VersionID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var cmd = new SqlCommand("SELECT Comment FROM Versions WHERE VersionID = @VersionID", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@VersionID", VersionID);
                    object value = cmd.ExecuteScalar();
                    // No row gives null and a NULL Comment gives DBNull.Value; both map to "".
                    return value == null || value == DBNull.Value ? "" : (string)value;
                }
            });
        }

        /// <summary>
        /// Queues each message for its user and machine, all in one transaction.
        /// </summary>
        public override bool SaveMessages(List<Message> alMessages)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Every message is added on the same connection and transaction, so if any
                // AddMessage throws, none of the messages is kept.
                foreach (Message m in alMessages)
                    AddMessage(m.UserID, m.MachineID, m.MessageText, m.MessageName, m.BackGroundProcessing, m.DisplayMessageToUser, conn, trans);
            });
            return true;
        }
        #endregion

        #region Names the pieces use that none holds
        /// <summary>
        /// The connection string under the name 111.cs reads it by (set by Initialize).
        /// </summary>
        private string m_sDatabaseConnection
        {
            get { return ConnectionString; }
        }

        /// <summary>
        /// The ClientID AddPKTestGroup stores for a group of no client; the readers take Guid.Empty as "no client".
        /// </summary>
        private static readonly Guid ACCEL_TABLE_GUID = Guid.Empty;

        /// <summary>
        /// Nothing in the suite licenses the queued search, so it stays refused.
        /// </summary>
        private bool DetermineIfQueuedSearchIsLicensed()
        {
            return false;
        }

        /// <summary>
        /// A search bound to no client takes the administrators' procedure.
        /// </summary>
        private bool DetermineIfChargeChangeIsAuthorized(Guid? clientID)
        {
            // Only a null clientID counts as unbound. Guid.Empty has a value, so it gives false.
            return !clientID.HasValue;
        }

        /// <summary>
        /// The names of the stored procedures GetLicenseSpecificQuotesForCharge runs.
        /// </summary>
        private static class SQLCommandStrings
        {
            internal const string GetAdminQuotesToOutput = "GetAdminQuotesToOutput";
            internal const string GetQuotesToOutput = "GetQuotesToOutput";
        }

        /// <summary>
        /// The filters LoadInstallationCharges passes to InstallationChargesGetAll, and the data access that loads each charge's ranges.
        /// </summary>
        private sealed partial class InstallationChargesQuery
        {
            /// <summary>
            /// The data access that loads each charge's ranges.
            /// </summary>
            internal RemoteDataAccessSQL dds;
            internal bool useLicenseFiltering;
            internal int licenseID;
            internal Guid? clientID;
            internal string chargeName;
        }
        #endregion

        /// <summary>
        /// Runs one statement with its parameters given as name, value pairs.
        /// </summary>
        private void ExecuteNonQuery(string sql, params object[] parameters)
        {
            // Runs in its own retry call with no transaction, so it cannot join work another
            // delegate has begun.
            m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var cmd = new SqlCommand(sql, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    // Parameters are read as name, value pairs: ("@ID", 5) binds @ID to 5. The
                    // array needs an even length, and every even-indexed entry must be a string.
                    // An odd length throws IndexOutOfRangeException on the last name, and no
                    // parameters runs the statement bare.
                    for (int i = 0; i < parameters.Length; i += 2)
                        cmd.Parameters.AddWithValue((string)parameters[i], parameters[i + 1]);
                    cmd.ExecuteNonQuery();
                }
            });
        }
    }

    /// <summary>
    /// Statement texts of the archive jobs. The quote number is the @QuoteNumber parameter, which the caller adds.
    /// </summary>
    internal static class XSQL
    {
        internal static string RemoveArchivedQuote(string QuoteNumber)
        {
            // The quote number is bound through the @QuoteNumber parameter, not placed in the
            // text, so the returned text is the same for every quote.
            return "EXEC dbo.RemoveArchivedQuote @QuoteNumber";
        }
    }

    /// <summary>
    /// The security permissions the contact search checks, by the names the user security XML holds.
    /// </summary>
    internal enum TablesAndPermissionNames
    {
        SeeAllContacts,
        SeeAllContactsForAssociatedClients
    }

    /// <summary>
    /// The @TransactionSource codes the inventory procedures (ReOrderDataToInventory) take; no file holds their
    /// values, so they are numbered in declaration order from 1.
    /// </summary>
    internal static class TransactionSourceConstant
    {
        internal static class Model
        {
            internal const int CancelLine = 1;
        }
    }

    internal enum OriginalReservationTransactionSource
    {
        QuoteData = 1
    }
}
