/*
 * Reads and writes quote-related data for the clsDataAccess data layer, building SQL text and
 * running it through DBFactory against the database type held in m_eCenterpointDBType. Customer
 * price items for a client are read in one reader pass and filtered to those active today. Each
 * kept item then gets its clients, discount codes and translated descriptions from separate
 * queries on the same connection. Disclaimers are added to QuoteAppPreferences through a DataSet
 * and a data adapter, configurator types are looked up in m_oDataAccessCache before the database,
 * and FillQuoteRow maps a clsQuotation onto a quote DataRow. Public methods open and dispose their
 * own connection, while private ones use the connection the caller passes in.
 */
using System;
using System.Data;
using System.Collections.Generic;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using System.Data.Common;
using System.Threading;
using System.Data.SqlServerCe;
using System.Text;
using System.Windows.Forms;
using System.Data.SQLite;


namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess
    {

        #region Private Methods

        /// <summary>
        /// Returns the price items linked to clientID through CustomerPriceItemClients whose Status
        /// is null or 0 and whose date range covers today, each with its related lists filled.
        /// quoteID takes no part in the queries.
        /// </summary>
        private CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID, DbConnection connection)
        {
            var arrayCustomerPriceItems = new CustomerPriceItemList();

            // An empty clientID runs no query and returns an empty list, never null.
            if (clientID != Guid.Empty)
            {
                CustomerPriceItem item;

                string sqlCustomerPriceItems = string.Empty;

                var sb = new System.Text.StringBuilder();
                sb.Append("SELECT * FROM CustomerPriceItems item ");
                sb.Append("INNER JOIN CustomerPriceItemClients itemClient ON item.ID = itemClient.CustomerPriceItemID ");
                // Status null and Status 0 both count as active. The join limits rows to links for
                // this client, so an item linked to several clients comes back once here.
                sb.Append("WHERE (item.Status is NULL OR item.Status = 0) AND itemClient.ClientID = ");
                sb.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID));

                sqlCustomerPriceItems = sb.ToString();

                // This reader is fully read and disposed before the loop below runs more commands
                // on the same connection.
                using (System.Data.Common.DbDataReader drCustomerPriceItems = DBFactory.GetCommand(m_eCenterpointDBType, sqlCustomerPriceItems, connection).ExecuteReader())
                {
                    while (drCustomerPriceItems.Read())
                    {
                        item = new CustomerPriceItem();

                        // Both dates are converted before any other column because they decide
                        // whether the row is kept. A DBNull in either column throws from
                        // Convert.ToDateTime rather than being skipped.
                        item.StartDate = Convert.ToDateTime(drCustomerPriceItems["StartDate"]);
                        item.EndDate = Convert.ToDateTime(drCustomerPriceItems["EndDate"]);

                        // Both ends are inclusive and compared with DateTime.Today, which is
                        // midnight. An EndDate of today at 17:00 passes, but a StartDate of today
                        // at 09:00 fails until tomorrow, because midnight is earlier than 09:00.
                        if (DateTime.Today >= item.StartDate && DateTime.Today <= item.EndDate)
                        {
                            item.ID = Convert.ToInt32(drCustomerPriceItems["ID"]);

                            item.Description = drCustomerPriceItems["Description"].ToString();

                            item.Promotional = Convert.ToBoolean(drCustomerPriceItems["Promotional"]);

                            item.Exclusive = Convert.ToBoolean(drCustomerPriceItems["Exclusive"]);

                            // The optional columns below keep the CustomerPriceItem defaults when
                            // they are DBNull.
                            if (drCustomerPriceItems["TieredThresholdValue"] != DBNull.Value)
                            {
                                item.TieredThresholdValue = Convert.ToDouble(drCustomerPriceItems["TieredThresholdValue"]);
                            }

                            if (drCustomerPriceItems["TieredThresholdType"] != DBNull.Value)
                            {
                                // This is an unboxing cast, so it succeeds only when the column's
                                // boxed value has exactly the enum's underlying type. Type,
                                // further down, uses a more tolerant conversion.
                                item.TieredThresholdType = (CustomerPriceItem.TieredThresholdTypes)drCustomerPriceItems["TieredThresholdType"];
                            }

                            if (drCustomerPriceItems["TieredDiscountValue"] != DBNull.Value)
                            {
                                item.TieredDiscountValue = Convert.ToDouble(drCustomerPriceItems["TieredDiscountValue"]);
                            }

                            if (drCustomerPriceItems["TieredDiscountType"] != DBNull.Value)
                            {
                                item.TieredDiscountType = (CustomerPriceItem.TieredDiscountTypes)drCustomerPriceItems["TieredDiscountType"];
                            }

                            if (drCustomerPriceItems["AutoApply"] != DBNull.Value)
                            {
                                item.AutoApply = Convert.ToBoolean(drCustomerPriceItems["AutoApply"]);
                            }

                            if (drCustomerPriceItems["BrandID"] != DBNull.Value)
                            {
                                item.BrandID = Convert.ToInt32(drCustomerPriceItems["BrandID"]);
                            }

                            if (drCustomerPriceItems["Type"] != DBNull.Value)
                            {
                                // Converting to Int16, then to its string form, then through
                                // Enum.Parse accepts any integral column type. A number with no
                                // named member still parses, to that numeric value.
                                item.Type = (CustomerPriceItem.Types)System.Enum.Parse(typeof(CustomerPriceItem.Types), Convert.ToInt16(drCustomerPriceItems["Type"]).ToString());
                            }

                            arrayCustomerPriceItems.Add(item);
                        }
                    }
                }

                // Each active item costs three more round trips, so N items mean 1 + 3N queries in
                // all.
                foreach (CustomerPriceItem item2 in arrayCustomerPriceItems)
                {
                    item2.Clients = GetClientsForCustomerPriceItem(item2, connection);
                    item2.DiscountCodes = GetDiscountCodesForCustomerPriceItem(item2, connection);
                    item2.TranslatedDescriptions = GetTranslationDescriptions(item2, connection);
                }
            }

            return arrayCustomerPriceItems;
        }

        /// <summary>
        /// Builds an LCID-to-description map from CustomerPriceItemsTranslations, matching that
        /// table's ID column against the price item's ID. A repeated LCID for the same item makes
        /// Dictionary.Add throw ArgumentException.
        /// </summary>
        private Dictionary<int, string> GetTranslationDescriptions(CustomerPriceItem item, DbConnection conn)
        {
            Dictionary<int, string> ht = new Dictionary<int, string>();
            string sql = string.Format("SELECT * FROM CustomerPriceItemsTranslations WHERE ID = {0}", item.ID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn);
            DbDataReader rdr = cmd.ExecuteReader();
            while (rdr.Read())
            {
                int lcid = -1;
                lcid = Convert.ToInt32(rdr["LCID"]);
                string name = rdr["Description"].ToString();
                ht.Add(lcid, name);
            }
            rdr.Close();
            return ht;
        }

        /// <summary>
        /// Lists the clients linked to one price item, ordered by IntegrationID. ClientID is
        /// unboxed straight to Guid, so the column must come back as a Guid.
        /// </summary>
        private ClientsList GetClientsForCustomerPriceItem(CustomerPriceItem item, DbConnection conn)
        {
            Clients oNewClients;
            ClientsList oClients = new ClientsList();
            string strSQL = "";
            strSQL = "SELECT ItemClients.*, AllClients.ClientName, AllClients.IntegrationID FROM CustomerPriceItemClients ItemClients ";
            strSQL = strSQL + "INNER JOIN Clients AllClients ON AllClients.ClientID = ItemClients.ClientID ";
            strSQL = strSQL + "WHERE ItemClients.CustomerPriceItemID = " + item.ID + " ";
            strSQL = strSQL + "ORDER BY AllClients.IntegrationID ";
            System.Data.Common.DbDataReader PointReader = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, conn).ExecuteReader();
            while (PointReader.Read())
            {
                oNewClients = new Clients();
                oNewClients.ClientID = (Guid)PointReader["ClientID"];
                oNewClients.ClientName = PointReader["ClientName"].ToString();
                oNewClients.IntegrationID = PointReader["IntegrationID"].ToString();
                oClients.Add(oNewClients);
            }
            PointReader.Close();
            return oClients;
        }

        /// <summary>
        /// Lists the discount codes attached to one price item, ordered by name. The per-item Value
        /// column becomes the code's Percent.
        /// </summary>
        private DiscountCodeList GetDiscountCodesForCustomerPriceItem(CustomerPriceItem item, DbConnection conn)
        {
            var discountCodes = new DiscountCodeList();

            string sql = "SELECT ItemCodes.DiscountCodeID, ItemCodes.Value, Disc.Name, Disc.Description, Disc.AutoGenerated FROM CustomerPriceItemDiscountCodes ItemCodes ";
            sql += "INNER JOIN DiscountCodes Disc ON Disc.DiscountCodeID = ItemCodes.DiscountCodeID ";
            sql = sql + "WHERE ItemCodes.CustomerPriceItemID = " + item.ID + " ";
            sql += "ORDER BY Disc.Name";

            using (var cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
            {
                using (var rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        var dc = new DiscountCode();

                        if (rdr["DiscountCodeID"] != DBNull.Value)
                        {
                            // A DBNull DiscountCodeID maps to Guid.Empty rather than skipping the
                            // row.
                            dc.ID = (Guid)rdr["DiscountCodeID"];
                        }
                        else
                        {
                            dc.ID = Guid.Empty;
                        }

                        dc.Name = rdr["Name"].ToString();

                        dc.Description = rdr["Description"].ToString();

                        dc.Percent = Convert.ToDouble(rdr["Value"]);

                        if (rdr["AutoGenerated"] != DBNull.Value)
                        {
                            // Parsing the string form accepts either a stored number or a member
                            // name.
                            dc.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), rdr["AutoGenerated"].ToString());
                        }

                        discountCodes.Add(dc);
                    }
                }
            }

            return discountCodes;
        }

        /// <summary>
        /// Adds a "disclaimer" preference row for QuoteID, taking its text from GetDisclaimer. The
        /// overload below copies an existing quote's disclaimer to another quote instead.
        /// </summary>
        private void CopyDisclaimer(Guid QuoteID, DbConnection pplusConn)
        {
            string strSQL;
            DbCommand oCommand;
            DataSet tblQuoteApps;
            DataRow dr;

            string strDisclaimer = GetDisclaimer();

            // Filling from this select gives the DataSet the QuoteAppPreferences column schema,
            // plus any rows whose quote ID is the empty Guid. BuildCommand then equips the adapter
            // so Update can write the new row.
            strSQL = "Select * from QuoteAppPreferences where quoteid = '" + System.Guid.Empty + "'";

            oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, pplusConn);
            oCommand.CommandType = System.Data.CommandType.Text;

            using (DbDataAdapter oDbDataAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCommand))
            {
                tblQuoteApps = new DataSet();
                DBFactory.BuildCommand(this.m_eCenterpointDBType, oDbDataAdapter);

                oDbDataAdapter.Fill(tblQuoteApps, "QuoteAppPreferences");

                // Tables[0] is the QuoteAppPreferences table filled just above.
                dr = tblQuoteApps.Tables[0].NewRow();
                dr["QuoteID"] = QuoteID;
                dr["Name"] = "disclaimer";

                // A null or empty disclaimer is stored as DBNull, never as an empty string.
                if (strDisclaimer != null && strDisclaimer.Length > 0)
                {
                    dr["Data"] = strDisclaimer;
                }
                else
                {
                    dr["Data"] = System.DBNull.Value;
                }

                // Each call adds a new row with a fresh ID. Existing disclaimer rows for the quote
                // are not looked up, so two calls leave two rows.
                dr["ID"] = Guid.NewGuid();
                tblQuoteApps.Tables[0].Rows.Add(dr);

                // Only the row added above is in the Added state, so Update inserts just that row
                // and leaves the filled rows alone.
                oDbDataAdapter.Update(tblQuoteApps, "QuoteAppPreferences");
            }
        }

        /// <summary>
        /// Reads the disclaimer already stored for the source QuoteID through GetQuoteDisclaimer
        /// and writes it as a new row under TargetID, using the same schema-fill and insert steps
        /// as the overload above.
        /// </summary>
        private void CopyDisclaimer(Guid QuoteID, Guid TargetID, DbConnection pplusConn)
        {
            string strSQL;
            DbCommand oCommand;
            DataSet tblQuoteApps;
            DataRow dr;

            string strDisclaimer = GetQuoteDisclaimer(QuoteID);

            strSQL = "Select * from QuoteAppPreferences where quoteid = '" + System.Guid.Empty + "'";

            oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, pplusConn);
            oCommand.CommandType = System.Data.CommandType.Text;

            using (DbDataAdapter oDbDataAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCommand))
            {
                tblQuoteApps = new DataSet();
                DBFactory.BuildCommand(this.m_eCenterpointDBType, oDbDataAdapter);

                oDbDataAdapter.Fill(tblQuoteApps, "QuoteAppPreferences");

                dr = tblQuoteApps.Tables[0].NewRow();
                dr["QuoteID"] = TargetID;
                dr["Name"] = "disclaimer";

                if (strDisclaimer != null && strDisclaimer.Length > 0)
                {
                    dr["Data"] = strDisclaimer;
                }
                else
                {
                    dr["Data"] = System.DBNull.Value;
                }

                dr["ID"] = Guid.NewGuid();
                tblQuoteApps.Tables[0].Rows.Add(dr);

                oDbDataAdapter.Update(tblQuoteApps, "QuoteAppPreferences");
            }
        }

        private DiscountCodeList GetUserDiscountCodes(DiscountCodesContext DiscountCodesContext, DbConnection pplusConn)
        {
            string sql;
            DbDataReader PointReader;
            DiscountCodeList arrayUserCodes = new DiscountCodeList();
            // The context picks the mapping table. CustomerPriceDiscountCodes reads
            // UsersToCustomerListPriceCodes, and any other value reads UsersToDiscountCodes. For
            // the second case the query starts "select
            // UsersToDiscountCodes.DiscountCodeID,UsersToDiscountCodes.Percentage,..." and the
            // same table prefixes every mapping column.
            string strMapping = DiscountCodesContext == DiscountCodesContext.CustomerPriceDiscountCodes ? "UsersToCustomerListPriceCodes" : "UsersToDiscountCodes";
            // limit to codes that match user
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.Append("select ");
            sb.Append(strMapping);
            sb.Append(".DiscountCodeID,");
            sb.Append(strMapping);
            sb.Append(".Percentage,DiscountCodes.Name,DiscountCodes.BrandID, DiscountCodes.AutoGenerated from ");
            sb.Append(strMapping);
            sb.Append(" inner join DiscountCodes on ");
            sb.Append(strMapping);
            sb.Append(".DiscountCodeID = DiscountCodes.DiscountCodeID where UserID = ");
            // Filters on the current instance's gUserID, so Percentage is the per-user value from
            // the mapping table, not a value on DiscountCodes.
            sb.Append(SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, this.gUserID));
            sql = sb.ToString();
            DbCommand cmdOptions = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
            cmdOptions.CommandType = System.Data.CommandType.Text;
            // build arraylist of valid discount codes for user
            PointReader = cmdOptions.ExecuteReader();
            while (PointReader.Read())
            {
                DiscountCode oDiscCode = new DiscountCode();
                oDiscCode.ID = ((System.Guid)(PointReader["DiscountCodeID"]));
                // A direct string cast, so a DBNull Name throws InvalidCastException.
                oDiscCode.Name = ((string)(PointReader["Name"]));

                oDiscCode.Percent = Convert.ToDouble(PointReader["Percentage"]);

                if (PointReader["BrandID"] != DBNull.Value)
                {
                    // BrandID is parsed from its string form, so any integral column type works.
                    oDiscCode.BrandID = int.Parse(PointReader["BrandID"].ToString());
                }

                if (PointReader["AutoGenerated"] != DBNull.Value)
                {
                    oDiscCode.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), PointReader["AutoGenerated"].ToString());
                }

                arrayUserCodes.Add(oDiscCode);
            }
            PointReader.Close();
            return arrayUserCodes;
        }

        #endregion Private Methods

        #region public DataAccess Methods

        #region Quote

        /// <summary>
        /// Holds m_oLockObject for the whole time a new connection is open and read, and disposes
        /// the connection when the list is returned.
        /// </summary>
        public DiscountCodeList GetUserDiscountCodes(DiscountCodesContext DiscountCodesContext)
        {
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    return GetUserDiscountCodes(DiscountCodesContext, pplusConn);
                }
            }
        }

        /// <summary>
        /// Uses a fresh connection and falls back to WindowAndDoor when no type is found.
        /// </summary>
        public ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID)
        {
            using (DbConnection conn = this.GetDBConnection())
            {
                return GetConfiguratorType(ConfiguratorID, true, conn);
            }
        }

        /// <summary>
        /// Same as above, but the caller decides whether a missing type becomes WindowAndDoor or
        /// stays ErrorCode.
        /// </summary>
        public ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID, bool ifNotFoundReturnWindowAndDoor)
        {
            using (DbConnection conn = this.GetDBConnection())
            {
                return GetConfiguratorType(ConfiguratorID, ifNotFoundReturnWindowAndDoor, conn);
            }
        }

        public ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID, bool ifNotFoundReturnWindowAndDoor, DbConnection Connection)
        {
            // ErrorCode is the sentinel for "no row found" and survives if the select returns
            // nothing.
            ConfiguratorTypes oReturnConfiguratorType = ConfiguratorTypes.ErrorCode;
            // The cache is read without taking m_oLockObject; only the database path below locks,
            // and only in VendorMode. A cached ErrorCode entry is treated as a miss, so it falls
            // through and queries again.
            if (m_oDataAccessCache != null && m_oDataAccessCache.DataCachedByConfiguratorID.ContainsKey(ConfiguratorID)
                && m_oDataAccessCache.DataCachedByConfiguratorID[ConfiguratorID].ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {

                oReturnConfiguratorType = m_oDataAccessCache.DataCachedByConfiguratorID[ConfiguratorID].ConfiguratorType;
            }
            else
            {
                // The lock is taken and released under the same VendorMode test, and the finally
                // block releases it even when the query throws.
                if (VendorMode)
                    Monitor.Enter(m_oLockObject);
                try
                {
                    string SQL = "Select ConfiguratorType from Configurators where ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID);
                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, SQL, Connection);
                    cmd.CommandType = System.Data.CommandType.Text;
                    DbDataReader reader = cmd.ExecuteReader();

                    if (reader.Read())
                    {
                        // GetInt32 requires the column to be stored as a 32-bit integer. A null
                        // ConfiguratorType value would throw here, not map to ErrorCode.
                        oReturnConfiguratorType = (ConfiguratorTypes)reader.GetInt32(0);
                    }
                    reader.Close();

                    // ErrorCode is never written to the cache. An unknown ConfiguratorID therefore
                    // hits the database on every call instead of caching a miss.
                    if (m_oDataAccessCache != null && oReturnConfiguratorType != ConfiguratorTypes.ErrorCode)
                    {
                        // The entry can already exist here when it held ErrorCode, since such an
                        // entry counts as a cache miss above. In that case it is updated in place
                        // instead of being added again.
                        if (!m_oDataAccessCache.DataCachedByConfiguratorID.ContainsKey(ConfiguratorID))
                        {
                            DataCachedByConfiguratorID oDataCachedByConfiguratorID = new DataCachedByConfiguratorID();
                            oDataCachedByConfiguratorID.ConfiguratorType = oReturnConfiguratorType;
                            m_oDataAccessCache.DataCachedByConfiguratorID.Add(ConfiguratorID, oDataCachedByConfiguratorID);
                        }
                        else
                        {
                            m_oDataAccessCache.DataCachedByConfiguratorID[ConfiguratorID].ConfiguratorType = oReturnConfiguratorType;
                        }
                    }
                }
                finally
                {
                    if (VendorMode)
                        Monitor.Exit(m_oLockObject);
                }
            }

            // The WindowAndDoor fallback is applied after caching, so the cache only ever holds the real
            // stored type, never this default.
            if (oReturnConfiguratorType == ConfiguratorTypes.ErrorCode && ifNotFoundReturnWindowAndDoor)
                return ConfiguratorTypes.WindowAndDoor;
            else
                return oReturnConfiguratorType;
        }
        /// <summary>
        /// Copies a clsQuotation onto a quote DataRow. Unset values (Guid.Empty, DateTime.MinValue,
        /// empty strings, zero currency) become DBNull or null, and booleans become 0 or 1. A
        /// non-null DirtyFlag sets Dirty and resets the upload try count. A null DirtyFlag leaves
        /// Dirty as it is.
        /// </summary>
        private void FillQuoteRow(DataRow myDataRow, clsQuotation oQD, LocalQuoteDirtyBit? DirtyFlag)
        {
            // The quote's own user ID wins, and the data layer's current user is used only when
            // the quote has none.
            if (oQD.PIT.gUserID != System.Guid.Empty)
                myDataRow["UserID"] = oQD.PIT.gUserID;
            else
                myDataRow["UserID"] = this.gUserID;

            // Stores whether the quote has child quotes as 0 or 1, from the count of ChildQuotes.
            myDataRow["HasChildQuotes"] = System.Convert.ToInt32(oQD.ChildQuotes.Count > 0);
            myDataRow["ClientID"] = oQD.ClientID;
            myDataRow["ErrorStatus"] = oQD.QuoteError;
            myDataRow["FlagStatus"] = oQD.QuoteFlag;
            myDataRow["ReadOnly"] = System.Convert.ToInt32(oQD.ReadOnly);
            myDataRow["HasNoManufacturerLines"] = System.Convert.ToInt32(oQD.HasNoManufacturerLines);
            myDataRow["HasLinesThatHaveNotBeenOrdered"] = System.Convert.ToInt32(oQD.HasLinesThatHaveNotBeenOrdered);
            myDataRow["ChildType"] = System.Convert.ToInt32(oQD.ChildType);//user for Nested Quote feature to find nested quote type 
            myDataRow["IsInvoiced"] = System.Convert.ToInt32(oQD.IsInvoiced);

            // DateTime.MinValue marks an unset date throughout this method and is stored as
            // DBNull.
            if (oQD.LastServerUpdate != DateTime.MinValue)
                myDataRow["LastServerUpdate"] = oQD.LastServerUpdate;
            else
                myDataRow["LastServerUpdate"] = System.DBNull.Value;
            if (oQD.TwoStepCompanyID != Guid.Empty)
                myDataRow["TwoStepCompanyID"] = oQD.TwoStepCompanyID;
            else
                myDataRow["TwoStepCompanyID"] = System.DBNull.Value;
            if (oQD.UserQuoteNumber == null || oQD.UserQuoteNumber.Length == 0)
            {
                myDataRow["QuoteNumber"] = null;
            }
            else
            {
                myDataRow["QuoteNumber"] = oQD.UserQuoteNumber;
            }
            // Any negative ProjectID is normalized to -1, so -5 is stored as -1. The project name
            // then comes from the quote's own ProjectName.
            if (oQD.ProjectID < 0)
            {
                myDataRow["ProjectID"] = -1;
                if (string.IsNullOrEmpty(oQD.ProjectName))
                    myDataRow["ProjectName"] = System.DBNull.Value;
                else
                    myDataRow["ProjectName"] = oQD.ProjectName;
            }
            else
            {
                // With a real project, the quote's ProjectName is used only when the config flag
                // is on and the name is present. Otherwise the name comes from ProjectInfo.
                myDataRow["ProjectID"] = oQD.ProjectID;

                // When multi-level is on and opportunities are used, set the project name to the opp name.
                if (m_oAppConfig != null && m_oAppConfig.ProjectLevelDataForOpportunities && !string.IsNullOrEmpty(oQD.ProjectName))
                {
                    myDataRow["ProjectName"] = oQD.ProjectName;
                }
                else
                {
                    if (string.IsNullOrEmpty(oQD.ProjectInfo.ProjectName))
                        myDataRow["ProjectName"] = System.DBNull.Value;
                    else
                        myDataRow["ProjectName"] = oQD.ProjectInfo.ProjectName;
                }
            }
            if (oQD.QuotationName == null || oQD.QuotationName.Length == 0)
            {
                myDataRow["QuoteName"] = null;
            }
            else
            {
                myDataRow["QuoteName"] = oQD.QuotationName;
            }
            if (oQD.SalesRepCode == null || oQD.SalesRepCode.Length == 0)
            {
                myDataRow["SalesRepCode"] = null;
            }
            else
            {
                myDataRow["SalesRepCode"] = oQD.SalesRepCode;
            }
            if (oQD.BookDate == DateTime.MinValue)
            {
                myDataRow["BookDate"] = System.DBNull.Value;
            }
            else
            {
                // BookDate is stored as text at minute precision, so a time of 14:05:37 is written
                // as "14:05" and the seconds are dropped.
                myDataRow["BookDate"] = oQD.BookDate.ToString("yyyy-MM-dd HH:mm");
            }
            if (oQD.CurrencyID != 0)
            {
                myDataRow["CurrencyID"] = oQD.CurrencyID;
            }
            else
            {
                myDataRow["CurrencyID"] = System.DBNull.Value;
            }
            // A non-null DirtyFlag always resets uploadtrycount to 0. With no flag, the count is
            // only seeded to 0 when the row has none yet, so an existing count is kept.
            if (DirtyFlag.HasValue)
            {
                myDataRow["Dirty"] = DirtyFlag.Value;
                myDataRow["uploadtrycount"] = System.Convert.ToInt32(0);
            }
            else if (myDataRow["uploadtrycount"] == System.DBNull.Value)
            {
                myDataRow["uploadtrycount"] = System.Convert.ToInt32(0);
            }

            myDataRow["Status"] = (int)oQD.Status;
            myDataRow["ManufacturingStatus"] = (int)oQD.ManufacturingStatus;
            myDataRow["WorkflowQueueStatus"] = oQD.WorkflowQueueQuoteStatus;
            myDataRow["QuoteLocation"] = (int)oQD.Location;

            myDataRow["PartialDataOnly"] = System.Convert.ToInt32(oQD.PartialDataOnly);


            // EarliestLRD keeps only the date part, with no time.
            if (oQD.EarliestLastRevisionDate == DateTime.MinValue)
                myDataRow["EarliestLRD"] = System.DBNull.Value;
            else
                myDataRow["EarliestLRD"] = oQD.EarliestLastRevisionDate.ToString("yyyy-MM-dd");

            myDataRow["AllLinesPastLRD"] = oQD.AllLinesPastLRD;

            object ContactID;
            object ContactName;
            object JobName;
            object JobName2;
            object JobAddress;
            object JobAddress2;
            object JobCity;
            object JobState;
            object JobZip;
            object BusinessPhone;
            object BusinessPhone2;
            object MobilePhone;
            object MobilePhone2;
            object JobPhone;

            if (oQD.clientinfo != null)
            {
                // ContactID is only written when non-empty. An empty ID, or a null clientinfo,
                // leaves the row's current value unchanged rather than clearing it.
                if (oQD.clientinfo.ClientID != System.Guid.Empty)
                    myDataRow["ContactID"] = oQD.clientinfo.ClientID;

                // The contact name is the forced ContactName when the config flag is on. Otherwise
                // it is the first non-blank of BillName, then ShipName, each trimmed, falling back
                // to ContactName.
                if (m_oAppConfig != null && m_oAppConfig.ForceUseOfQuoteContactName)
                {
                    ContactName = oQD.clientinfo.ContactName.Trim();
                }
                else if (oQD.clientinfo.BillName.Trim().Length > 0)
                {
                    ContactName = oQD.clientinfo.BillName.Trim();
                }
                else if (oQD.clientinfo.ShipName.Trim().Length > 0)
                {
                    ContactName = oQD.clientinfo.ShipName.Trim();
                }
                else
                {
                    ContactName = oQD.clientinfo.ContactName.Trim();
                }
                JobName = oQD.clientinfo.JobName;
                JobName2 = oQD.clientinfo.JobName2;
                JobAddress = oQD.clientinfo.JobAddress;
                JobAddress2 = oQD.clientinfo.JobAddress2;
                JobCity = oQD.clientinfo.JobCity;
                JobState = oQD.clientinfo.JobState;
                JobZip = oQD.clientinfo.JobZip;
                // Only the phone fields are cut to 50 characters. The job name and address fields
                // are copied as they are.
                BusinessPhone = StringExtensions.Truncate(oQD.clientinfo.JobBusinessPhone, 50);
                BusinessPhone2 = StringExtensions.Truncate(oQD.clientinfo.JobBusinessPhone2, 50);
                MobilePhone = StringExtensions.Truncate(oQD.clientinfo.JobMobilePhone, 50);
                MobilePhone2 = StringExtensions.Truncate(oQD.clientinfo.JobMobilePhone2, 50);
                JobPhone = StringExtensions.Truncate(oQD.clientinfo.JobPhone, 50);
            }
            else
            {
                ContactName = System.DBNull.Value;
                JobName = System.DBNull.Value;
                JobName2 = System.DBNull.Value;
                JobAddress = System.DBNull.Value;
                JobAddress2 = System.DBNull.Value;
                JobCity = System.DBNull.Value;
                JobState = System.DBNull.Value;
                JobZip = System.DBNull.Value;
                BusinessPhone = System.DBNull.Value;
                BusinessPhone2 = System.DBNull.Value;
                MobilePhone = System.DBNull.Value;
                MobilePhone2 = System.DBNull.Value;
                JobPhone = System.DBNull.Value;
            }
            myDataRow["ContactName"] = ContactName;
            myDataRow["JobName"] = JobName;
            myDataRow["JobName2"] = JobName2;
            myDataRow["JobAddress"] = JobAddress;
            myDataRow["JobAddress2"] = JobAddress2;
            myDataRow["JobCity"] = JobCity;
            myDataRow["JobState"] = JobState;
            myDataRow["JobZip"] = JobZip;
            myDataRow["JobBusinessPhone"] = BusinessPhone;
            myDataRow["JobBusinessPhone2"] = BusinessPhone2;
            myDataRow["JobMobilePhone"] = MobilePhone;
            myDataRow["JobMobilePhone2"] = MobilePhone2;
            myDataRow["JobPhone"] = JobPhone;

            // A PO number that is null or only whitespace is stored as DBNull. Otherwise the
            // untrimmed value is kept.
            if (oQD.PONumber != null && oQD.PONumber.Trim().Length > 0)
                myDataRow["PONumber"] = oQD.PONumber;
            else
                myDataRow["PONumber"] = System.DBNull.Value;


            // CreationDate is stored as text at second precision.
            if (oQD.CreationDate != DateTime.MinValue)
                myDataRow["CreationDate"] = oQD.CreationDate.ToString("yyyy-MM-dd HH:mm:ss");
            else
                myDataRow["CreationDate"] = System.DBNull.Value;

            myDataRow["TotalDealerPrice"] = oQD.TotalDealerPrice;
            myDataRow["TotalTwoStepPrice"] = oQD.TotalTwoStepPrice;
            myDataRow["TotalCustomerPrice"] = oQD.TotalCustomerPrice;
            myDataRow["QuoteType"] = System.Convert.ToInt32((QuoteTypes)oQD.QuoteType);

            // Only the first extra field is stored, trimmed, in Field1. An empty value leaves
            // Field1 unchanged.
            if (oQD.ExtraFields != null && oQD.ExtraFields[0] != null)
            {
                if (!string.IsNullOrEmpty(oQD.ExtraFields[0].ToString()))
                {
                    myDataRow["Field1"] = oQD.ExtraFields[0].ToString().Trim();
                }
            }

            myDataRow["QuoteShell"] = System.Convert.ToInt32(oQD.QuoteShell);

            // The opportunity is stored by its ID. A missing opportunity or an empty ID is stored
            // as DBNull.
            if (oQD.Opportunity != null && !string.IsNullOrEmpty(oQD.Opportunity.ID))
                myDataRow["Opportunity"] = oQD.Opportunity.ID;
            else
                myDataRow["Opportunity"] = System.DBNull.Value;

            // These three tablet-quote columns stay DBNull unless TouchQuote is set. Product
            // categories are converted to their flags form before being stored as an int.
            object WBCCategories = System.DBNull.Value;
            object FollowUpDate = System.DBNull.Value;
            object TabletQuoteType = System.DBNull.Value;

            if (oQD.TouchQuote != null)
            {
                WBCCategories = Convert.ToInt32(WBCProductCategoryStatic.ConvertFromNonFlagsToFlags(oQD.TouchQuote.ProductCategories));
                TabletQuoteType = Convert.ToInt32(oQD.TouchQuote.QuoteType);

                // FollowupDate is nullable, so FollowUpDate stays DBNull when TouchQuote has no
                // date.
                if (oQD.TouchQuote.FollowupDate != null)
                {
                    FollowUpDate = oQD.TouchQuote.FollowupDate.Value;
                }
            }

            myDataRow["WBCCategories"] = WBCCategories;
            myDataRow["FollowUpDate"] = FollowUpDate;
            myDataRow["TabletQuoteType"] = TabletQuoteType;

            // Only a null IntegrationID becomes DBNull, and an empty string is stored as it is.
            myDataRow["IntegrationID"] = oQD.IntegrationID == null ? (object)DBNull.Value : oQD.IntegrationID;

            // Both DateTime.MinValue and the small-datetime minimum from SQLHelper count as "no
            // site measurement" and are stored as DBNull.
            myDataRow["SiteMeasurementDate"] = oQD.SiteMeasurementDate == DateTime.MinValue || oQD.SiteMeasurementDate == SQLHelper.GetMinSmallDateTime() ? DBNull.Value : (object)oQD.SiteMeasurementDate;
        }//FillQuoteRow
        #endregion
        #endregion

    }//class

}//namespace
