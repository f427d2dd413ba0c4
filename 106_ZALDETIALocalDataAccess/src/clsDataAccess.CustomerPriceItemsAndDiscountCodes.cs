/*
 * Reads and rewrites the local tables behind customer price items, discount codes, dealer payment
 * terms, dealer vendors and workflow statuses, and collects a client's active promotions with
 * their discount percentages. Most public writers come in pairs: one overload takes m_oLockObject,
 * opens a connection with GetDBConnection, calls the overload that takes a DbConnection and then
 * closes the connection, so callers that already hold a connection can run several writes on it.
 * Most writers replace a whole table: they delete its rows, then insert through one command whose
 * parameter objects are reused, with only their Value changed per row. Because the SQL uses
 * positional "?" placeholders, parameters must be added in the same order as the column list.
 * Payment terms are merged through a DataAdapter instead, keeping and updating existing rows.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections;
using System.Collections.Generic;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        /// <summary>
        /// Fills Promotions and Discounts for ClientID by running three queries in turn on one
        /// command: the client's promotions, their discounts, then client-specific percentage
        /// overrides. A promotion is kept if EffectiveDate lies within its StartDate and StopDate,
        /// bounds included, or if its ID is in forcedPromotions. Only discounts and overrides whose
        /// PromotionID was kept are used. Both out lists are always assigned, even when nothing
        /// matches.
        /// </summary>
        private void GetActivePromotionsFromDatabase(Guid ClientID, DateTime EffectiveDate,
            out PromotionList Promotions, out DiscountInfoList Discounts, List<int> forcedPromotions, DbConnection pplusConn)
        {
            Promotions = new PromotionList();
            Discounts = new DiscountInfoList();
            // Used only as a set of the kept promotion IDs; the stored values are null and never
            // read.
            SortedList<int, object> slPromotions = new SortedList<int, object>();
            string extraWhere = string.Empty;
            // Forced IDs are OR-ed into the SQL so they pass the SelectedOnQuoteHeader filter; the
            // date range is bypassed for them later, in the C# test. A null or empty
            // forcedPromotions adds nothing.
            if (forcedPromotions != null && forcedPromotions.Count > 0)
            {
                extraWhere = " OR Promotions.ID IN (" + HelperFunctions.ConvertIntListToCommaDelimitedList(forcedPromotions) + ")";
            }
            // ClientID is written into the SQL text with SQLHelper.GetGuidSyntax, which formats it
            // for the current provider type.
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT Promotions.* FROM Promotions INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID WHERE Promotions.Deleted = 0 AND PromotionsToClients.ClientID = " +
                        SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + "  and (Promotions.SelectedOnQuoteHeader <> 1" + extraWhere + ")", pplusConn);
            oCommand.CommandType = CommandType.Text;
            using (DbDataReader sqlApplicablePromotions = oCommand.ExecuteReader())
                {
                    while (sqlApplicablePromotions.Read())
                    {
                        DateTime StartDate = (DateTime)sqlApplicablePromotions["StartDate"];
                        DateTime StopDate = (DateTime)sqlApplicablePromotions["StopDate"];
                        int nID = Convert.ToInt32(sqlApplicablePromotions["ID"]);

                        // Bounds are inclusive, so a promotion whose StopDate equals EffectiveDate
                        // is still active; one whose StopDate falls before EffectiveDate is
                        // skipped unless forced.
                        if ((EffectiveDate >= StartDate && EffectiveDate <= StopDate) || (forcedPromotions != null && forcedPromotions.Contains(nID)))
                        {
                            Promotion oPromotion = new Promotion();
                            oPromotion.ID = nID;
                            oPromotion.Name = sqlApplicablePromotions["Name"].ToString();
                            oPromotion.StartDate = StartDate;
                            oPromotion.StopDate = StopDate;
                            oPromotion.Description = sqlApplicablePromotions["Description"].ToString();
                            oPromotion.LastUpdated = (DateTime) sqlApplicablePromotions["LastUpdated"];
                            // Nullable columns are only copied when present, so DBNull leaves the
                            // Promotion's own defaults in place.
                            if (sqlApplicablePromotions["BackendName"] != DBNull.Value)
                                oPromotion.BackendName = (string) sqlApplicablePromotions["BackendName"];
                            if (sqlApplicablePromotions["SelectedOnQuoteHeader"] != DBNull.Value)
                                oPromotion.SelectedOnQuoteHeader = Convert.ToBoolean(sqlApplicablePromotions["SelectedOnQuoteHeader"]);

                            Promotions.Add(oPromotion);
                            // Records the ID so the two later queries can skip discounts of
                            // promotions that were filtered out by date.
                            slPromotions[nID] = null;
                        }
                    }
                }

            // With no kept promotions no discount can match, so the two remaining queries are
            // skipped and Discounts stays empty.
            if (Promotions.Count == 0)
                return;

            // The same command object is reused after the first reader has been closed by its
            // using block. This query returns discounts of every non-deleted promotion of the
            // client regardless of date; the slPromotions check below does the filtering.
            oCommand.CommandText = "SELECT PromotionsToDiscounts.*, Discounts.DiscountName " +
                "FROM ((Promotions INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID) " +
                "INNER JOIN PromotionsToDiscounts ON Promotions.ID = PromotionsToDiscounts.PromotionID) " +
                "INNER JOIN Discounts ON Discounts.DiscountID = PromotionsToDiscounts.DiscountID WHERE Promotions.Deleted = 0 AND PromotionsToClients.ClientID = " +
                        SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            using (DbDataReader sqlDiscounts = oCommand.ExecuteReader())
            {
                while (sqlDiscounts.Read())
                {
                    int PromotionID = Convert.ToInt32(sqlDiscounts["PromotionID"]);
                    if (slPromotions.ContainsKey(PromotionID))
                    {
                        DiscountInfo oInfo = new DiscountInfo();
                        oInfo.Source = DiscountInfo.DiscountSourceEnum.Promotion;
                        oInfo.PromotionID = PromotionID;
                        oInfo.Name = sqlDiscounts["DiscountName"].ToString();
                        oInfo.ID = (Guid)sqlDiscounts["DiscountID"];
                        // Stored percentages are turned into fractions, e.g. a DiscountPercentage
                        // of 15 becomes 0.15.
                        oInfo.Value = (Convert.ToSingle(sqlDiscounts["DiscountPercentage"]) / 100);
                        Discounts.Add(oInfo);
                    }
                }
            }

            // Overrides are matched on both promotion and client, so only overrides for this
            // ClientID are returned.
            oCommand.CommandText = "SELECT PromotionClientDiscountOverrides.PromotionID, PromotionClientDiscountOverrides.DiscountID, PromotionClientDiscountOverrides.DiscountPercentage " +
                "FROM (Promotions INNER JOIN PromotionsToClients ON PromotionsToClients.PromotionID = Promotions.ID) INNER JOIN PromotionClientDiscountOverrides " +
                "ON PromotionClientDiscountOverrides.PromotionID = Promotions.ID AND PromotionsToClients.ClientID = PromotionClientDiscountOverrides.ClientID " +
                "WHERE Promotions.Deleted = 0 AND PromotionsToClients.ClientID = " +
                        SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            using (DbDataReader sqlDiscounts = oCommand.ExecuteReader())
            {
                while (sqlDiscounts.Read())
                {
                    int PromotionID = Convert.ToInt32(sqlDiscounts["PromotionID"]);
                    if (slPromotions.ContainsKey(PromotionID))
                    {
                        Guid DiscountID = (Guid)sqlDiscounts["DiscountID"];
                        // Only an existing DiscountInfo with the same discount ID and promotion ID
                        // is changed; an override with no matching base discount is ignored. The
                        // first match is updated and the search stops.
                        foreach (DiscountInfo info in Discounts)
                        {
                            if (info.ID == DiscountID && info.PromotionID == PromotionID)
                            {
                                // The override value replaces the base value, again converted from
                                // a percentage to a fraction.
                                info.Value = (Convert.ToSingle(sqlDiscounts["DiscountPercentage"]) / 100);
                                break;
                            }
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Serializes access on m_oLockObject and runs the connection overload on a freshly opened
        /// connection, closing it afterwards.
        /// </summary>
        public bool AddCustomerPriceItems(CustomerPriceItemList itemList)
        {
            lock (m_oLockObject)
            {
                DbConnection dbCn = GetDBConnection();
                bool result = AddCustomerPriceItems(itemList, dbCn);
                CloseDBConnection(dbCn);
                return result;
            }
        }

        /// <summary>
        /// Clears all rows of the four price-item tables, not only those of the items in itemList,
        /// then inserts every item with its clients, discount codes and translations. An empty list
        /// leaves all four tables empty. It returns true whenever it finishes; failures come out as
        /// exceptions from the commands.
        /// </summary>
        public bool AddCustomerPriceItems(CustomerPriceItemList itemList, DbConnection Connection)
        {
            string sCommand = "DELETE FROM CustomerPriceItems";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            oCommand.ExecuteNonQuery();

            sCommand = "DELETE FROM CustomerPriceItemDiscountCodes";
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            oCommand.ExecuteNonQuery();

            sCommand = "DELETE FROM CustomerPriceItemClients";
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            oCommand.ExecuteNonQuery();

            sCommand = "DELETE FROM CustomerPriceItemsTranslations";
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            oCommand.ExecuteNonQuery();

            // Placeholders are positional, so the parameters below must be added in exactly this
            // column order; moving one Add call would shift every later value into the wrong
            // column.
            sCommand = "INSERT INTO CustomerPriceItems(ID, Description, StartDate, EndDate, Type, Promotional, Exclusive, Status, LastUpdated, BrandID, TieredThresholdValue, TieredThresholdType, TieredDiscountValue, TieredDiscountType, AutoApply)" +
                        " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)";
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            DbParameter itemIDParm = DBFactory.GetParameter(m_eCenterpointDBType);
            itemIDParm.DbType = DbType.Int32;
            oCommand.Parameters.Add(itemIDParm);
            DbParameter descriptionParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            descriptionParameter.DbType = DbType.String;
            oCommand.Parameters.Add(descriptionParameter);
            DbParameter startParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            startParameter.DbType = DbType.DateTime;
            oCommand.Parameters.Add(startParameter);
            DbParameter endParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            endParameter.DbType = DbType.DateTime;
            oCommand.Parameters.Add(endParameter);
            DbParameter typeParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            typeParameter.DbType = DbType.Int16;
            oCommand.Parameters.Add(typeParameter);
            DbParameter promotionalParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            promotionalParameter.DbType = DbType.Boolean;
            oCommand.Parameters.Add(promotionalParameter);
            DbParameter exclusiveParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            exclusiveParameter.DbType = DbType.Boolean;
            oCommand.Parameters.Add(exclusiveParameter);
            DbParameter statusParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            statusParameter.DbType = DbType.Int16;
            oCommand.Parameters.Add(statusParameter);

            // The LastUpdated value is fixed once before the loop, so every inserted item gets the
            // same timestamp.
            DbParameter timeStampParm = DBFactory.GetParameter(m_eCenterpointDBType);
            timeStampParm.DbType = DbType.DateTime;
            if (m_eCenterpointDBType == DataProviderType.OleDb)
            {
                //MS Access time parameters must be enclosed by "#".
                string sTimeStamp = DateTime.Now.ToString("yyyy-MM-dd hh:mm:ss tt");
                sTimeStamp = "#" + sTimeStamp + "#";
                timeStampParm.Value = sTimeStamp;
            }
            else
                timeStampParm.Value = DateTime.Now;
            oCommand.Parameters.Add(timeStampParm);

            DbParameter brandIDParm = DBFactory.GetParameter(m_eCenterpointDBType);
            brandIDParm.DbType = DbType.Int32;
            oCommand.Parameters.Add(brandIDParm);
            DbParameter tieredThresholdValueParm = DBFactory.GetParameter(m_eCenterpointDBType);
            tieredThresholdValueParm.DbType = DbType.Single;
            oCommand.Parameters.Add(tieredThresholdValueParm);
            DbParameter tieredThresholdTypeParm = DBFactory.GetParameter(m_eCenterpointDBType);
            tieredThresholdTypeParm.DbType = DbType.Int32;
            oCommand.Parameters.Add(tieredThresholdTypeParm);
            DbParameter tieredDiscountValueParm = DBFactory.GetParameter(m_eCenterpointDBType);
            tieredDiscountValueParm.DbType = DbType.Single;
            oCommand.Parameters.Add(tieredDiscountValueParm);
            DbParameter tieredDiscountTypeParm = DBFactory.GetParameter(m_eCenterpointDBType);
            tieredDiscountTypeParm.DbType = DbType.Int32;
            oCommand.Parameters.Add(tieredDiscountTypeParm);
            DbParameter autoApplyParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            autoApplyParameter.DbType = DbType.Boolean;
            oCommand.Parameters.Add(autoApplyParameter);
            // Only Value changes between rows; the command and its parameter collection are built
            // once and executed once per item.
            for (int i = 0; i < itemList.Count; i++)
            {
                CustomerPriceItem item = itemList[i];

                itemIDParm.Value = item.ID;
                descriptionParameter.Value = item.Description;
                if (m_eCenterpointDBType == DataProviderType.OleDb)
                {
                    //MS Access dates must be enclosed in "#" characters
                    string sTimestamp = item.StartDate.ToString("yyyy-MM-dd hh:mm:ss tt");
                    sTimestamp = "#" + sTimestamp + "#";
                    startParameter.Value = sTimestamp;

                    sTimestamp = item.EndDate.ToString("yyyy-MM-dd hh:mm:ss tt");
                    sTimestamp = "#" + sTimestamp + "#";
                    endParameter.Value = sTimestamp;
                }
                else
                {
                    startParameter.Value = item.StartDate;
                    endParameter.Value = item.EndDate;
                }

                // Type and ItemStatus are converted to Int16 to match the Int16 parameters
                // declared above.
                typeParameter.Value = Convert.ToInt16(item.Type);
                promotionalParameter.Value = item.Promotional;
                exclusiveParameter.Value = item.Exclusive;
                statusParameter.Value = Convert.ToInt16(item.ItemStatus);
                brandIDParm.Value = item.BrandID;
                tieredThresholdTypeParm.Value = item.TieredThresholdType;
                tieredThresholdValueParm.Value = item.TieredThresholdValue;
                tieredDiscountTypeParm.Value = item.TieredDiscountType;
                tieredDiscountValueParm.Value = item.TieredDiscountValue;
                autoApplyParameter.Value = item.AutoApply;
                oCommand.ExecuteNonQuery();
            }

            // Child rows are written in a second pass, after every parent row of
            // CustomerPriceItems is already in place.
            foreach (CustomerPriceItem item in itemList)
            {
                AddClientsForCustomerPriceItem(item, Connection);
                AddDiscountCodesForCustomerPriceItem(item, Connection);
                AddTranslationsForCustomerPriceItem(item, Connection);
            }

            return true;
        }

        /// <summary>
        /// Inserts one CustomerPriceItemClients row per client of the item; the item ID parameter
        /// is set once, and an item with no clients adds no rows.
        /// </summary>
        private void AddClientsForCustomerPriceItem(CustomerPriceItem item, DbConnection Connection)
        {
            string sCommand = "INSERT INTO CustomerPriceItemClients(CustomerPriceItemID, ClientID) VALUES (?, ?)";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            DbParameter itemIDParm = DBFactory.GetParameter(m_eCenterpointDBType);
            itemIDParm.DbType = DbType.Int32;
            itemIDParm.Value = item.ID;
            oCommand.Parameters.Add(itemIDParm);
            DbParameter clientIDParm = DBFactory.GetParameter(m_eCenterpointDBType);
            clientIDParm.DbType = DbType.Guid;
            oCommand.Parameters.Add(clientIDParm);
            foreach (Clients client in item.Clients)
            {
                clientIDParm.Value = client.ClientID;
                oCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Inserts one row per discount code of the item, storing code.Percent as given in the
        /// bracketed Value column.
        /// </summary>
        private void AddDiscountCodesForCustomerPriceItem(CustomerPriceItem item, DbConnection Connection)
        {
            string sCommand = "INSERT INTO CustomerPriceItemDiscountCodes(CustomerPriceItemID, DiscountCodeID, [Value]) VALUES (?, ?, ?)";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            DbParameter itemIDParm = DBFactory.GetParameter(m_eCenterpointDBType);
            itemIDParm.DbType = DbType.Int32;
            itemIDParm.Value = item.ID;
            oCommand.Parameters.Add(itemIDParm);
            DbParameter discountCodeIDParm = DBFactory.GetParameter(m_eCenterpointDBType);
            discountCodeIDParm.DbType = DbType.Guid;
            oCommand.Parameters.Add(discountCodeIDParm);
            DbParameter discountValueParm = DBFactory.GetParameter(m_eCenterpointDBType);
            discountValueParm.DbType = DbType.Double;
            oCommand.Parameters.Add(discountValueParm);
            foreach (DiscountCode code in item.DiscountCodes)
            {
                discountCodeIDParm.Value = code.ID;
                discountValueParm.Value = code.Percent;
                oCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Inserts one translated description per entry of TranslatedDescriptions, keyed by LCID
        /// with the item ID fixed for all rows.
        /// </summary>
        private void AddTranslationsForCustomerPriceItem(CustomerPriceItem item, DbConnection Connection)
        {
            string sCommand = "INSERT INTO CustomerPriceItemsTranslations(LCID, ID, [Description]) VALUES (?, ?, ?)";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);
            DbParameter lcidParm = DBFactory.GetParameter(m_eCenterpointDBType);
            lcidParm.DbType = DbType.Int32;
            oCommand.Parameters.Add(lcidParm);
            DbParameter idParm = DBFactory.GetParameter(m_eCenterpointDBType);
            idParm.DbType = DbType.Int32;
            idParm.Value = item.ID;
            oCommand.Parameters.Add(idParm);
            DbParameter descriptionParm = DBFactory.GetParameter(m_eCenterpointDBType);
            descriptionParm.DbType = DbType.String;
            oCommand.Parameters.Add(descriptionParm);
            foreach (KeyValuePair<int, string> kvp in item.TranslatedDescriptions)
            {
                lcidParm.Value = kvp.Key;
                descriptionParm.Value = kvp.Value;
                oCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Replaces the DiscountCodes table with alDiscountCodes, then remaps references. The old
        /// codes are read before the delete so that, for each new code whose ID was not present
        /// before, the first old code with the same Name can have its references in
        /// ContactsToDiscountCodes and UsersToDiscountCodes moved to the new ID. For example, if a
        /// code named X kept its name but got a new guid, links that pointed at the old guid now
        /// point at the new one.
        /// </summary>
        public bool AddDiscountCodes(DiscountCodeList alDiscountCodes, DbConnection Connection)
        {
            //Get the discount codes that exist in the DiscountCodes table.
            DiscountCodeList oldDiscountCodes = GetAllDiscountCodes(Connection);
            //Remove those discount codes from the DiscountCodes table.

            DeleteDiscountCodes(Connection);
            string sCommand = "INSERT INTO DiscountCodes (DiscountCodeID, Name, Description, BrandID, AutoGenerated)" +
                " VALUES (?, ?, ?, ?, ?)";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, Connection);

            DbParameter IDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            IDParameter.DbType = DbType.Guid;
            oCommand.Parameters.Add(IDParameter);
            DbParameter nameParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            nameParameter.DbType = DbType.String;
            oCommand.Parameters.Add(nameParameter);
            DbParameter descriptionParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            descriptionParameter.DbType = DbType.String;
            oCommand.Parameters.Add(descriptionParameter);
            DbParameter brandIDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            brandIDParameter.DbType = DbType.Int32;
            oCommand.Parameters.Add(brandIDParameter);
            DbParameter autoGeneratedParameter = DBFactory.GetParameter(m_eCenterpointDBType);
            autoGeneratedParameter.DbType = DbType.Int32;
            oCommand.Parameters.Add(autoGeneratedParameter);
            
            for (int i = 0; i < alDiscountCodes.Count; i++)
            {
                DiscountCode code = alDiscountCodes[i];
                IDParameter.Value = code.ID;
                nameParameter.Value = code.Name;
                // A null or empty description is stored as NULL rather than as an empty string.
                if(!String.IsNullOrEmpty(code.Description))
                    descriptionParameter.Value = code.Description;
                else
                    descriptionParameter.Value = DBNull.Value;

                // A BrandID of -1 is stored as NULL.
                if (code.BrandID != -1)
                    brandIDParameter.Value = code.BrandID;
                else
                    brandIDParameter.Value = DBNull.Value;
                autoGeneratedParameter.Value = Convert.ToInt32(code.AutoGenerated);
                oCommand.ExecuteNonQuery();
            }

            //Once we are done inserting the new discount codes and not having any errors
            //look at the old discount code list to see if any of the guids are not available in the
            //new discount code list. If the guid is different, we will update all references
            //to the old guid so that they point to the new one.
            foreach (DiscountCode code in alDiscountCodes)
            {
                // First checks for an exact ID match; codes whose ID already existed need no
                // remapping.
                bool found = false;
                foreach (DiscountCode oldCode in oldDiscountCodes)
                {
                    if (code.ID == oldCode.ID)
                    {
                        found = true;
                        break;
                    }
                }

                if (!found)
                {
                    //Let's see if the code is similar, but the ID is just different.
                    foreach (DiscountCode oldCode in oldDiscountCodes)
                    {
                        // Names are compared with ordinary string equality, so the match is
                        // case-sensitive.
                        if (code.Name == oldCode.Name)
                        {
                            // sCommand holds the shared SET and WHERE part; the leading spaces
                            // keep it apart from the table name prefixed to it below, so the same
                            // tail serves both UPDATE statements.
                            sCommand = "  set DiscountCodeID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, code.ID) +
                                " where DiscountCodeID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oldCode.ID);

                            DbCommand oUpdater = DBFactory.GetCommand(m_eCenterpointDBType, "update ContactsToDiscountCodes" + sCommand, Connection);
                            oUpdater.ExecuteNonQuery();
                            oUpdater.CommandText = "update UsersToDiscountCodes" + sCommand;
                            oUpdater.ExecuteNonQuery();

                            // Only the first old code with a matching name is remapped.
                            break;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Serializes access on m_oLockObject and runs the connection overload on its own
        /// connection, closing it afterwards.
        /// </summary>
        public bool AddDiscountCodes(DiscountCodeList alDiscountCodes)
        {
            lock (m_oLockObject)
            {
                DbConnection dbCn = GetDBConnection();
                bool result = AddDiscountCodes(alDiscountCodes, dbCn);
                CloseDBConnection(dbCn);
                return result;
            }
        }

        /// <summary>
        /// Works in three steps on one connection. First it inserts or updates payment term
        /// definitions keyed by PaymentTermsID, leaving rows not in the list untouched. Then it
        /// syncs the client-to-term links of the clients linked to gUserID with guidIntList. Last
        /// it deletes term definitions that no link refers to anymore. The order matters: the
        /// cleanup relies on the link changes already being saved.
        /// </summary>
        public bool AddDealerCustomerPaymentTerms(DealerCustomerPaymentTermList dealerCustomerPaymentTermList, GuidIntList guidIntList, DbConnection Connection)
        {
            DbCommand oCommand;
            DbParameter oParam;

            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT PaymentTermsID,PaymentTermCode,PaymentTermDesc,StdFlag,DueType,DueValue,DiscountType,DiscountValue,DiscountAmtType,DiscountAmtValue,PrePaid FROM DealerCustomerPaymentTerms", Connection);

            // Insert/Update into table
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
            {
                DataTable oTable = new DataTable();
                // AddWithKey loads the primary key into the DataTable, which lets Rows be edited
                // in place and the adapter write the changes back by key.
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oAdapter.Fill(oTable);

                Dictionary<int, DataRow> rows = new Dictionary<int, DataRow>();
                foreach (DataRow row in oTable.Rows)
                {
                    // Column 0 is PaymentTermsID, the first column of the SELECT; the map finds
                    // existing rows by ID.
                    rows[Convert.ToInt32(row[0])] = row;
                }

                for (int i = 0; i < dealerCustomerPaymentTermList.Count; i++)
                {
                    DealerCustomerPaymentTerm dealerCustomerPaymentTerm = dealerCustomerPaymentTermList[i];

                    int paymentTermsID = dealerCustomerPaymentTerm.PaymentTermsID;
                    DataRow oRow;
                    // A term missing from the table becomes a new row; an existing row is edited
                    // in place and Update writes it back as a change.
                    bool isNew = !rows.TryGetValue(paymentTermsID, out oRow);
                    if (isNew)
                    {
                        oRow = oTable.NewRow();
                        oRow[0] = paymentTermsID;
                    }
                    // Columns are written by position, so this sequence must follow the column
                    // order of the SELECT above, starting after PaymentTermsID.
                    int nCol = 1;
                    // Null or empty strings are stored as NULL; the same rule applies to the
                    // description, DueValue and DiscountValue.
                    oRow[nCol++] = (dealerCustomerPaymentTerm.PaymentTermCode != null && dealerCustomerPaymentTerm.PaymentTermCode != "" ? (object)dealerCustomerPaymentTerm.PaymentTermCode : DBNull.Value);
                    oRow[nCol++] = (dealerCustomerPaymentTerm.PaymentTermDesc != null && dealerCustomerPaymentTerm.PaymentTermDesc != "" ? (object)dealerCustomerPaymentTerm.PaymentTermDesc : DBNull.Value);
                    oRow[nCol++] = Convert.ToInt32(dealerCustomerPaymentTerm.StdFlag);
                    oRow[nCol++] = Convert.ToInt32(dealerCustomerPaymentTerm.DueType);
                    oRow[nCol++] = (dealerCustomerPaymentTerm.DueValue != null && dealerCustomerPaymentTerm.DueValue != "" ? (object)dealerCustomerPaymentTerm.DueValue : DBNull.Value);
                    oRow[nCol++] = Convert.ToInt32(dealerCustomerPaymentTerm.DiscountType);
                    oRow[nCol++] = (dealerCustomerPaymentTerm.DiscountValue != null && dealerCustomerPaymentTerm.DiscountValue != "" ? (object)dealerCustomerPaymentTerm.DiscountValue : DBNull.Value);
                    oRow[nCol++] = Convert.ToInt32(dealerCustomerPaymentTerm.DiscountAmtType);
                    // DiscountAmtValue is written as it is, with no empty-value check.
                    oRow[nCol++] = dealerCustomerPaymentTerm.DiscountAmtValue;
                    oRow[nCol++] = Convert.ToInt32(dealerCustomerPaymentTerm.PrePaid);

                    // Only new rows need adding; edited rows already belong to the table.
                    if (isNew)
                    {
                        oTable.Rows.Add(oRow);
                    }
                }
                // The adapter is prepared with DBFactory.BuildCommand before Update sends the
                // inserted and modified rows.
                DBFactory.BuildCommand(m_eCenterpointDBType, oAdapter);
                oAdapter.Update(oTable);
            }

            // Maps each of the user's clients to its currently linked payment terms, keyed by term
            // ID, with each link's DataRow as the value.
            Dictionary<Guid, Dictionary<int, DataRow>> userClients = new Dictionary<Guid, Dictionary<int, DataRow>>();

            // Only clients linked to gUserID are loaded; links of other clients are never touched.
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT ClientID FROM UsersToClients WHERE UserID = ?", Connection);
            oParam = DBFactory.GetParameter(m_eCenterpointDBType);
            oParam.DbType = DbType.Guid;
            oParam.Value = gUserID;
            oCommand.Parameters.Add(oParam);
            using (DbDataReader oReader = oCommand.ExecuteReader())
            {
                while (oReader.Read())
                {
                    // Each of the user's clients starts with an empty map, so a client with no
                    // links still counts as one of the user's clients below.
                    userClients[(Guid)oReader[0]] = new Dictionary<int, DataRow>();
                }
            }


            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT DealerCustomerPaymentTermsList.ClientID,DealerCustomerPaymentTermsList.PaymentTermsID FROM DealerCustomerPaymentTermsList INNER JOIN UsersToClients ON DealerCustomerPaymentTermsList.ClientID = UsersToClients.ClientID WHERE UsersToClients.UserID = ?", Connection);
            oParam = DBFactory.GetParameter(m_eCenterpointDBType);
            oParam.DbType = DbType.Guid;
            oParam.Value = gUserID;
            oCommand.Parameters.Add(oParam);
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
            {
                DataTable oTable = new DataTable();
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oAdapter.Fill(oTable);

                Guid clientID;
                Dictionary<int, DataRow> knownPaymentTerms;
                foreach (DataRow row in oTable.Rows)
                {
                    clientID = (Guid)row[0];

                    // Rows are filed under their client only if that client is one of the user's;
                    // each entry marks an existing link.
                    if (userClients.TryGetValue(clientID, out knownPaymentTerms))
                    {
                        knownPaymentTerms[Convert.ToInt32(row[1])] = row;
                    }
                }

                // Compares the wanted pairs with the existing links: a link that already exists is
                // removed from the map so it survives, and a missing one is added as a new row.
                // Pairs for clients not linked to the user are ignored.
                foreach (GuidInt guidInt in guidIntList)
                {
                    clientID = guidInt.GuidKey;
                    if (userClients.TryGetValue(clientID, out knownPaymentTerms))
                    {
                        int paymentTermID = guidInt.IntKey;
                        if (knownPaymentTerms.ContainsKey(paymentTermID))
                        {
                            knownPaymentTerms.Remove(paymentTermID);
                        }
                        else
                        {
                            DataRow row = oTable.NewRow();
                            row[0] = clientID;
                            row[1] = paymentTermID;
                            oTable.Rows.Add(row);
                        }
                    }
                }

                // Whatever is still in the maps was not in guidIntList, so it is deleted. For
                // example, if a client is linked to terms 1 and 2 and the list holds that client
                // with 2 and 3, then 2 stays, 3 is inserted and 1 is deleted.
                foreach (Dictionary<int, DataRow> knownPaymentTerms2 in userClients.Values)
                {
                    foreach (DataRow row in knownPaymentTerms2.Values)
                    {
                        row.Delete();
                    }
                }

                DBFactory.BuildCommand(m_eCenterpointDBType, oAdapter);
                oAdapter.Update(oTable);
            }



            // Runs after the link Update, so terms that just lost their last link are removed too;
            // a term still used by any client, of this user or not, stays.
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "DELETE FROM DealerCustomerPaymentTerms WHERE NOT EXISTS (SELECT 1 FROM DealerCustomerPaymentTermsList WHERE DealerCustomerPaymentTerms.PaymentTermsID = DealerCustomerPaymentTermsList.PaymentTermsID)", Connection);
            oCommand.ExecuteNonQuery();


            // Always returns true once all three steps have finished.
            return true;
        }

        /// <summary>
        /// Replaces the DealerVendors table: existing rows are deleted, then one row per list entry
        /// is added to an empty DataTable and inserted by the adapter.
        /// </summary>
        public bool AddDealerVendors(DealerVendorLoginSyncList list, DbConnection Connection)
        {
            DeleteDealerVendors(Connection);

            DbCommand oCommand;
            // WHERE 1=0 returns no rows, only the table's schema, so the DataTable can create rows
            // with the right columns.
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT * FROM DealerVendors WHERE 1=0", Connection);
            oCommand.CommandType = CommandType.Text;
            

            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
            {
                DataSet oDS = new DataSet();
                // Here the adapter is prepared with BuildCommand before Fill, while the
                // payment-term method does it just before Update.
                DBFactory.BuildCommand(m_eCenterpointDBType, oAdapter);
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oAdapter.Fill(oDS, "DealerVendors");
                DataRow oRow;
                for (int i = 0; i < list.Count; i++)
                {
                    oRow = oDS.Tables[0].NewRow();
                    DealerVendorLoginSync dvls = list[i];
                    oRow["ID"] = dvls.ID;
                    oRow["Name"] = dvls.Name;
                    // The list's Type value goes into the VendorType column.
                    oRow["Status"] = dvls.Status;
                    oRow["VendorType"] = dvls.Type;
                    oRow["IconComp"] = dvls.IconComp;
                    oDS.Tables[0].Rows.Add(oRow);
                }
                // Every row was added after Fill, so Update sends only inserts.
                oAdapter.Update(oDS, "DealerVendors");
            }

            return true;
        }

        /// <summary>
        /// Serializes access on m_oLockObject and runs the connection overload on its own
        /// connection, closing it afterwards.
        /// </summary>
        public bool AddDealerVendors(DealerVendorLoginSyncList list)
        {
            lock (m_oLockObject)
            {
                DbConnection dbCn = GetDBConnection();
                bool result = AddDealerVendors(list, dbCn);
                CloseDBConnection(dbCn);
                return result;
            }
        }

        /// <summary>
        /// Delegates to LocalCPDatabaseShared.AddPKVendors under m_oLockObject; the finally block
        /// closes the connection whether the call returns or throws.
        /// </summary>
        public bool AddPKVendors(PKVendorList list)
        {
            lock (this.m_oLockObject)
            {
                DbConnection dbConnection = null;
                try
                {
                    dbConnection = this.GetDBConnection();
                    return LocalCPDatabaseShared.AddPKVendors(list, dbConnection);
                }
                finally
                {
                    this.CloseDBConnection(dbConnection);
                }
            }
        }

        /// <summary>
        /// Replaces the WorkflowStatuses table using the same pattern as AddDealerVendors: delete
        /// all rows, load an empty schema, add one row per status, then insert them with Update.
        /// </summary>
        public bool AddWorkflowStatuses(WorkflowStatusList wsl, DbConnection Connection)
        {
            DeleteWorkflowStatuses(Connection);

            DbCommand oCommand;
            oCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT * FROM WorkflowStatuses WHERE 1=0", Connection);
            oCommand.CommandType = CommandType.Text;
            

            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
            {
                DataSet oDS = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oAdapter);
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oAdapter.Fill(oDS, "WorkflowStatuses");
                DataRow oRow;
                for (int i = 0; i < wsl.Count; i++)
                {
                    oRow = oDS.Tables[0].NewRow();
                    WorkflowStatus org = wsl[i];
                    // StatusID and StatusName are written to the ID and Name columns.
                    oRow["ID"] = org.StatusID;
                    oRow["Name"] = org.StatusName;
                    oRow["Type"] = org.StatusType;
                    oRow["StatusOrder"] = org.StatusOrder;
                    oDS.Tables[0].Rows.Add(oRow);
                }
                oAdapter.Update(oDS, "WorkflowStatuses");
            }

            return true;
        }
    }
}
