/*
 * Reads and writes pricing and account reference data in SQL Server: login synchronization flags,
 * groups, accessory management entries, discount codes, and customer price items (promotions) with
 * their client, discount code and translation links. Each public method passes its work as a
 * lambda to m_oRetry.ExecuteWithRetry and uses the SqlConnection it is given; the save and delete
 * paths also receive a SqlTransaction. Price item reads happen in two phases: first the main rows
 * are read into objects, then, once that reader is closed, the private helpers run one query per
 * item to attach clients, discount codes and translated descriptions. Saves write the main row
 * first, take the ID it returns, and then sync the link tables against that ID.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL: ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Runs the GetLoginSynchronizationCategories procedure with the three flags and returns
        /// the bit set the procedure writes to its output parameter. PKVendorID is not sent to the
        /// procedure.
        /// </summary>
        public override LoginSynchronizationCategories GetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, int PKVendorID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                LoginSynchronizationCategories rtnCategories = 0;
                using (SqlCommand oCmd = new SqlCommand("GetLoginSynchronizationCategories", conn))
                {
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;

                    SqlParameter oParam;
                    oParam = new SqlParameter("@IsExternalUser", SqlDbType.Bit);
                    oParam.Value = IsExternalUser;
                    oCmd.Parameters.Add(oParam);

                    oParam = new SqlParameter("@IsClientSync", SqlDbType.Bit);
                    oParam.Value = IsClientSync;
                    oCmd.Parameters.Add(oParam);

                    oParam = new SqlParameter("@IsOnlyClientSync", SqlDbType.Bit);
                    oParam.Value = IsOnlyClientSync;
                    oCmd.Parameters.Add(oParam);

                    // The bigint output parameter carries the result and is only filled in after
                    // ExecuteNonQuery has run.
                    oParam = new SqlParameter("@CategoriesToSynchronize", SqlDbType.BigInt);
                    oParam.Direction = System.Data.ParameterDirection.Output;
                    oCmd.Parameters.Add(oParam);

                    oCmd.ExecuteNonQuery();
                    // The cast unboxes the returned bigint. It works only if
                    // LoginSynchronizationCategories has a long underlying type and the procedure
                    // sets a non-null value; a DBNull here makes the cast throw.
                    rtnCategories = (LoginSynchronizationCategories) oParam.Value;
                }

                return rtnCategories;
            });  
        }

        /// <summary>
        /// Looks up the client database name for a vendor on the caller's connection, which must
        /// already be open; no retry wrapper is used here. A vendor ID of 0 returns null without a
        /// database call. Null is also returned when the procedure gives no row or a null
        /// DatabaseName.
        /// </summary>
        private string GetPKVendorClientDatabaseName(int vendorID, SqlConnection centerPointConn)
        {
            if (vendorID == 0)
            {
                // Not a client user
                return null;
            }
            // Load the database name for the vendor
            SqlCommand getDB = new SqlCommand("GetPKVendorClientDatabaseName", centerPointConn);
            getDB.CommandType = System.Data.CommandType.StoredProcedure;
            getDB.Parameters.AddWithValue("@VendorID", vendorID);
            // Only the first row is used; any further rows the procedure returns are ignored.
            using (SqlDataReader reader = getDB.ExecuteReader())
            {
                if (reader.Read() && reader["DatabaseName"] != DBNull.Value)
                {
                    return reader["DatabaseName"].ToString();
                }
                else
                {
                    return null;
                }
            }
        }


        /// <summary>
        /// Loads every row of the groups table into a GroupList; an empty table gives an empty
        /// list.
        /// </summary>
        public override GroupList GetAllGroups()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                GroupList grplist = new GroupList();
                using (SqlCommand sqlProfileCommand = new SqlCommand("Select * from groups", conn))
                {
                    sqlProfileCommand.CommandType = System.Data.CommandType.Text;
                    using (SqlDataReader reader = sqlProfileCommand.ExecuteReader())
                    {
                        Group grp;
                        if (reader.HasRows)
                        {
                            while (reader.Read())
                            {
                                grp = new Group();
                                // These are direct casts, so a NULL in any of these columns raises
                                // InvalidCastException instead of leaving a default value.
                                grp.Description = (string)reader["groupDescription"];
                                grp.GroupID = (Guid)reader["groupId"];
                                grp.Name = (string)reader["groupName"];
                                grp.SecurityLevel = (Int32)reader["groupSecurityLevel"];
                                grp.SecurityXML = (string)reader["groupSecurityXML"];

                                grplist.Add(grp);
                            }
                        }
                    }
                }
                return grplist;
            });   
        }

        /// <summary>
        /// creates a list of all possible accessory managements
        // It does not load their associations, as this is not needed.
        /// </summary>
        public override List<AccessoryManagementInformation> GetAccessoryManagement()
        {
            // Maps each row from dbo.GetAccessoryManagement to an AccessoryManagementInformation,
            // keeping the order the procedure returns. Convert.ToInt32 and Convert.ToDateTime
            // throw if a required column is DBNull.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                List<AccessoryManagementInformation> accessoryManagementList = new List<AccessoryManagementInformation>();
                SqlCommand cmdAccessoryManagement = new SqlCommand("dbo.GetAccessoryManagement", conn);
                cmdAccessoryManagement.CommandType = CommandType.StoredProcedure;
                using (SqlDataReader reader = cmdAccessoryManagement.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        AccessoryManagementInformation accessoryManagementInfo = new AccessoryManagementInformation();
                        accessoryManagementInfo.AccessoryManagementID = Convert.ToInt32(reader["AccessoryManagementID"]);
                        accessoryManagementInfo.Code = reader["Code"].ToString();
                        accessoryManagementInfo.Description = reader["Description"].ToString();
                        accessoryManagementInfo.OrderBy = Convert.ToInt32(reader["OrderBy"]);

                        // Security is the only nullable column handled here; when it is NULL the
                        // property keeps whatever default the constructor sets.
                        if (reader["Security"] != DBNull.Value)
                        {
                            accessoryManagementInfo.Security = reader["Security"].ToString();
                        }
                        accessoryManagementInfo.LastUpdated = Convert.ToDateTime(reader["LastUpdated"]);
                        accessoryManagementInfo.Deleted = Convert.ToInt32(reader["Deleted"]);

                        accessoryManagementList.Add(accessoryManagementInfo);
                    }
                }

                return accessoryManagementList;
            });
        }
        /// <summary>
        /// These three overloads just hand the retry connection to DiscountCodeDataAccess and
        /// return its result unchanged.
        /// </summary>
        public override DiscountCodeList GetDiscountCodes()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                return DiscountCodeDataAccess.GetDiscountCodes(conn); 
            });   
        }
        public override DiscountCodeList GetDiscountCodes(int brandID, ZALDETIA.CommonLibrary.NameValue.DiscountCode.AutoGeneratedTypes autoGeneratedType)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                return DiscountCodeDataAccess.GetDiscountCodes(conn, brandID, autoGeneratedType);
            });
        }
        public override DiscountCodeList GetDiscountCodesForBrand(int brandID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                return DiscountCodeDataAccess.GetDiscountCodesForBrand(conn, brandID);
            });
        }


        #region Customer Promotions

        /// <summary>
        /// Convenience overload: today's date as the effective date and no brand filter.
        /// </summary>
        public override CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID)
        {
            return GetQuoteCustomerPriceItems(clientID, quoteID, DateTime.Today, null);
        }

        /// <summary>
        /// Wraps the private worker in the retry policy. The connection from m_oRetry is passed on
        /// to every nested helper query.
        /// </summary>
        public CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID, DateTime effectiveDate, int? brandID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                return GetQuoteCustomerPriceItems(clientID, quoteID, conn, effectiveDate, brandID);
                
            });
        }


        // Gets the customer promotions/price items for a specific client/quote. Returns back all CustomerPriceItems that either
        // A: Are tied to the client, B: No clients are specified(so it's global),
        // AND C: We've loaded them into the quote manually. They are flagged as manual if they've been loaded in.
        // If Quote is none, it only returns the global/client data
        // Made private and converted logic to a function that takes a connection as opposed to connection string
        private CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID, SqlConnection connection, DateTime effectiveDate, int? brandID)
        {
            effectiveDate = effectiveDate.Date; // No time portion (comparing start and end dates)
            CustomerPriceItemList alCustomerPriceItems = new CustomerPriceItemList();

            // No client or quote, we know there are no promotions.
            // Changed to only check the client, as the quote doesn't need to exist yet.
            if (clientID != Guid.Empty)
            {
                // All per-item filtering (effective date, brand) happens here in code after the
                // rows arrive, not in the procedure call.
                string sCommand = "GetCustomerPriceItemsForClient";
                using (SqlCommand cmd = new SqlCommand(sCommand, connection))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {	
                            CustomerPriceItem item = new CustomerPriceItem();
                            // The dates are read before any other column so that rows out of range
                            // are skipped without reading the rest. The range is inclusive on both
                            // ends: with a midnight effectiveDate, an item whose EndDate is
                            // midnight of that same day passes, because the two values are equal
                            // and neither comparison is true.
                            item.StartDate = Convert.ToDateTime(reader["StartDate"]);
                            item.EndDate = Convert.ToDateTime(reader["EndDate"]);
                            // Check to see if the effective date is not within the start-end date range. If true, continue (skip this item).
                            if (effectiveDate < item.StartDate || effectiveDate > item.EndDate)
                            {
                                continue;
                            }

                            item.ID = Convert.ToInt32(reader["ID"]);
                            item.Description = reader["Description"].ToString();
                            item.Promotional = Convert.ToBoolean(reader["Promotional"]);
                            item.Exclusive = Convert.ToBoolean(reader["Exclusive"]);
                            if (reader["TieredThresholdValue"] != DBNull.Value)
                            {
                                item.TieredThresholdValue = Convert.ToDouble(reader["TieredThresholdValue"]);
                            }
                            if (reader["TieredThresholdType"] != DBNull.Value)
                            {
                                // A direct cast unboxes the column value, so the column's CLR type
                                // must match the enum's underlying type or the cast throws.
                                item.TieredThresholdType = (CustomerPriceItem.TieredThresholdTypes)reader["TieredThresholdType"];
                            }
                            if (reader["TieredDiscountValue"] != DBNull.Value)
                            {
                                item.TieredDiscountValue = Convert.ToDouble(reader["TieredDiscountValue"]);
                            }
                            if (reader["TieredDiscountType"] != DBNull.Value)
                            {
                                item.TieredDiscountType = (CustomerPriceItem.TieredDiscountTypes)reader["TieredDiscountType"];
                            }
                            if (reader["AutoApply"] != DBNull.Value)
                            {
                                item.AutoApply = Convert.ToBoolean(reader["AutoApply"]);
                            }
                            if (reader["BrandID"] != DBNull.Value)
                            {
                                item.BrandID = Convert.ToInt32(reader["BrandID"]);
                            }
                            // When a brand is given, an item whose BrandID column was NULL keeps
                            // the property default and is dropped unless that default equals
                            // brandID. When brandID is null, every brand is kept.
                            if (brandID.HasValue && item.BrandID != brandID.Value)
                            {
                                //If brand is provided filter it out because it will not apply
                                continue;
                            }
                            if (reader["Type"] != DBNull.Value)
                            {
                                // The short is turned into a numeric string for Enum.Parse, which
                                // accepts a number even if no named member has that value.
                                item.Type = (CustomerPriceItem.Types)Enum.Parse(typeof(CustomerPriceItem.Types),Convert.ToInt16(reader["Type"]).ToString());

                            }
                            
                            alCustomerPriceItems.Add(item);
                        }
                    }
                } 
                // Manual-application flags are read through a second m_oRetry call that supplies
                // its own conn2, not the outer connection. Only items already in the date- and
                // brand-filtered list get flagged; manual rows pointing at other items are
                // ignored.
                if (quoteID != Guid.Empty)
                {
                    // Flag the manual items in the list
                    m_oRetry.ExecuteWithRetry(conn2 =>
                    {

                        StringBuilder sbCommand = new StringBuilder();
                        sbCommand.Append("SELECT * FROM QuoteManualCustomerPriceItems where QuoteID = @QuoteID");

                        sCommand = sbCommand.ToString();

                        using (SqlCommand cmd = new SqlCommand(sCommand, conn2))
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.AddWithValue("@QuoteID", quoteID);

                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    int itemID = Convert.ToInt32(reader["CustomerPriceItemID"]);
                                    // SingleOrDefault throws InvalidOperationException if two list
                                    // entries share this ID, for example if the procedure returned
                                    // the same item twice.
                                    CustomerPriceItem item = alCustomerPriceItems.SingleOrDefault(i => i.ID == itemID);
                                    if (item != null)
                                    {
                                        item.ManuallyApplied = true;
                                    }
                                }
                            }
                        }
                    });

                }
                // Enrichment runs only after the item reader's using block has closed, because
                // each helper opens its own reader on the same connection. A connection without
                // multiple active result sets allows only one open reader at a time.
                foreach (CustomerPriceItem item in alCustomerPriceItems)
                {
                    item.Clients = this.GetClientsForCustomerPriceItem(item, connection);
                    item.DiscountCodes = this.GetDiscountCodesForCustomerPriceItem(item, connection);
                    item.TranslatedDescriptions = this.GetTranslationDescriptions(item, connection);
                }
            }

            // If clientID is Guid.Empty, no query runs and an empty list is returned, whatever
            // quoteID is.
            return alCustomerPriceItems;
        }

        // Gets a list of all promotions/price items, for all clients, not based on any clients.
        public override CustomerPriceItemList GetAllCustomerPriceItems()
        {
            // Returns every price item that is not soft-deleted, with clients, discount codes and
            // translations attached. No date, client or brand filter is applied.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                CustomerPriceItemList alCustomerPriceItems = new CustomerPriceItemList();

                // Status 1 is the value DeleteCustomerPriceItem sets, so deleted items are left
                // out here; rows with NULL or 0 are treated as active.
                string sCommand = "SELECT * FROM CustomerPriceItems WHERE Status is NULL OR Status = 0";

                using (SqlCommand cmd = new SqlCommand(sCommand, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            CustomerPriceItem item = this.GetCustomerPriceItemFromReader(reader);
                            alCustomerPriceItems.Add(item);
                        }
                    }
                }

                // As in the quote path, each item costs three more queries, run after the main
                // reader is closed.
                foreach (CustomerPriceItem item in alCustomerPriceItems)
                {
                    item.Clients = this.GetClientsForCustomerPriceItem(item, conn);
                    item.DiscountCodes = this.GetDiscountCodesForCustomerPriceItem(item, conn);
                    item.TranslatedDescriptions = this.GetTranslationDescriptions(item, conn);
                }
                return alCustomerPriceItems;
            }); 
        }

        // Gets an individual promotion, with the client and discount code information, given it's ID.
        public override CustomerPriceItem GetCustomerPriceItem(int itemID)
        {
            // Loads one item by ID whatever its Status, so a soft-deleted item can still be
            // fetched this way.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                CustomerPriceItem item = new CustomerPriceItem();
                using (SqlCommand cmd = new SqlCommand("SELECT * FROM CustomerPriceItems WHERE ID = @ItemID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ItemID", itemID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // If no row matches, the new empty CustomerPriceItem created above is
                        // returned and its link lists are still queried using its default ID. If
                        // several rows match, the last one read wins.
                        while (reader.Read())
                        {
                            item = this.GetCustomerPriceItemFromReader(reader);
                        }
                    }
                }

                item.Clients = this.GetClientsForCustomerPriceItem(item, conn);
                item.DiscountCodes = this.GetDiscountCodesForCustomerPriceItem(item, conn);
                item.TranslatedDescriptions = this.GetTranslationDescriptions(item, conn);

                return item;
            }); 
        }

        // Saves a promotion/price item, including all client and discount code associations.
        public override bool SaveCustomerPriceItem(CustomerPriceItem item)
        {
            // Inserts or updates an item and replaces its client and discount code links, all
            // within the transaction supplied by the retry wrapper. Returns true once both link
            // saves have run.
            return m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
                {
                using (SqlCommand cmd = new SqlCommand("AddEditCustomerPriceItem", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ID", item.ID);
                    cmd.Parameters.AddWithValue("@Desc", item.Description);
                    cmd.Parameters.AddWithValue("@StartDate", item.StartDate);
                    cmd.Parameters.AddWithValue("@EndDate", item.EndDate);
                    cmd.Parameters.AddWithValue("@Type", item.Type);
                    cmd.Parameters.AddWithValue("@Promotional", item.Promotional);
                    cmd.Parameters.AddWithValue("@Exclusive", item.Exclusive);
                    cmd.Parameters.AddWithValue("@AutoApply", item.AutoApply);
                    cmd.Parameters.AddWithValue("@BrandID", item.BrandID);
                    cmd.Parameters.AddWithValue("@TieredThresholdValue", item.TieredThresholdValue);
                    cmd.Parameters.AddWithValue("@TieredThresholdType", item.TieredThresholdType);
                    cmd.Parameters.AddWithValue("@TieredDiscountValue", item.TieredDiscountValue);
                    cmd.Parameters.AddWithValue("@TieredDiscountType", item.TieredDiscountType);
                   

                    // The procedure's first result column is taken as the item's ID and written
                    // back onto the object. For a new item this is the ID that the two link saves
                    // below use, so they must run after this line.
                    item.ID = (int)cmd.ExecuteScalar();
                }
                // Clients are synced before discount codes. Both read item.ID, which was just set,
                // so reordering them relative to the insert would link rows to the wrong ID.
                this.SaveClientsForCustomerPriceItem(item, conn, trans);
                this.SaveDiscountCodesForCustomerPriceItem(item, conn, trans);

                return true;
            });
        }

        // Deletes a promotion from the system and all client/discount code associations.
        public override void DeleteCustomerPriceItem(int itemToDelete)
        {
            // Soft-deletes one price item and removes all rows that refer to it, in a single text
            // batch inside the retry wrapper's transaction.
            m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
                {

                StringBuilder sbCommand = new StringBuilder();
                // Each fragment ends in a space so the appended statements don't run together when
                // joined into one batch.
                sbCommand.Append("UPDATE CustomerPriceItems SET Status = 1 WHERE ID = @ItemID ");

                sbCommand.Append("DELETE CustomerPriceItemClients WHERE CustomerPriceItemID = @ItemID ");
                sbCommand.Append("DELETE CustomerPriceItemDiscountCodes WHERE CustomerPriceItemID = @ItemID ");
                sbCommand.Append("DELETE QuoteManualCustomerPriceItems WHERE CustomerPriceItemID = @ItemID ");
                sbCommand.Append("DELETE CustomerPriceItemsTranslations WHERE ID = @ItemID ");
                // Update the last updated timestamp for all users
                sbCommand.Append("EXEC dbo.UpdateAllUsersLastUpdated");
                    // All six statements share the single @ItemID parameter and run as one
                    // ExecuteNonQuery within the transaction.
                    using (SqlCommand cmd = new SqlCommand(sbCommand.ToString(), conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ItemID", itemToDelete);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        #region Promotion/PriceItem Helper Methods

        /// <summary>
        /// Maps the current reader row of CustomerPriceItems to an object. It reads the same
        /// columns as the quote path but applies no date or brand filtering; nullable columns left
        /// NULL keep the constructor's defaults.
        /// </summary>
        private CustomerPriceItem GetCustomerPriceItemFromReader(SqlDataReader oReader)
        {
            CustomerPriceItem item = new CustomerPriceItem();
            item.ID = Convert.ToInt32(oReader["ID"]);
            item.Description = oReader["Description"].ToString();
            item.StartDate = Convert.ToDateTime(oReader["StartDate"]);
            item.EndDate = Convert.ToDateTime(oReader["EndDate"]);
            item.Promotional = Convert.ToBoolean(oReader["Promotional"]);
            item.Exclusive = Convert.ToBoolean(oReader["Exclusive"]);
            if (oReader["TieredThresholdValue"] != DBNull.Value)
            {
                item.TieredThresholdValue = Convert.ToDouble(oReader["TieredThresholdValue"]);
            }
            if (oReader["TieredThresholdType"] != DBNull.Value)
            {
                item.TieredThresholdType = (CustomerPriceItem.TieredThresholdTypes)oReader["TieredThresholdType"];
            }
            if (oReader["TieredDiscountValue"] != DBNull.Value)
            {
                item.TieredDiscountValue = Convert.ToDouble(oReader["TieredDiscountValue"]);
            }
            if (oReader["TieredDiscountType"] != DBNull.Value)
            {
                item.TieredDiscountType = (CustomerPriceItem.TieredDiscountTypes)oReader["TieredDiscountType"];
            }
            if (oReader["AutoApply"] != DBNull.Value)
            {
                item.AutoApply = Convert.ToBoolean(oReader["AutoApply"]);
            }
            if (oReader["BrandID"] != DBNull.Value)
            {
                item.BrandID = Convert.ToInt32(oReader["BrandID"]);
            }
            if(oReader["Type"] != DBNull.Value)
            {
                // Same numeric-string Enum.Parse conversion as in the quote path, so unnamed
                // numeric values are kept.
                item.Type = (CustomerPriceItem.Types)Enum.Parse(typeof(CustomerPriceItem.Types),Convert.ToInt16(oReader["Type"]).ToString());
            }

            return item;
        }

        // Gets all the associated clients for a specific promotion/price item.
        private ClientsList GetClientsForCustomerPriceItem(CustomerPriceItem item, SqlConnection conn)
        {
            // Reads an item's client links joined to dbo.Clients. The inner join drops any link
            // whose client row no longer exists.
            ClientsList clients = new ClientsList();

            StringBuilder sbCommand = new StringBuilder();
            sbCommand.Append("SELECT ItemClients.*, AllClients.ClientName, AllClients.IntegrationID FROM CustomerPriceItemClients ItemClients ");
            sbCommand.Append("INNER JOIN dbo.Clients AllClients ON AllClients.ClientID = ItemClients.ClientID ");
            sbCommand.Append("WHERE ItemClients.CustomerPriceItemID = @PromoID ");

            using (SqlCommand cmd = new SqlCommand(sbCommand.ToString(), conn))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@PromoID", item.ID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Clients oClient = new Clients();
                        oClient.ClientID = (Guid)reader["ClientID"];
                        // ToString on DBNull gives an empty string, so a NULL name or integration
                        // ID becomes "" instead of throwing.
                        oClient.ClientName = (string)reader["ClientName"].ToString();
                        oClient.IntegrationID = (string)reader["IntegrationID"].ToString();
                        clients.Add(oClient);
                    }
                    reader.Close();
                }
            }
            return clients;
        }


        // Gets all the associated discount codes for a specific promotion/price item.
        private DiscountCodeList GetDiscountCodesForCustomerPriceItem(CustomerPriceItem item, SqlConnection conn)
        {
            // Reads an item's discount code links, sorted by code name. The join leaves out links
            // whose code is missing from dbo.DiscountCodes.
            DiscountCodeList alDiscountCodes = new DiscountCodeList();

            StringBuilder sbCommand = new StringBuilder();
            sbCommand.Append("SELECT ItemCodes.DiscountCodeID, ItemCodes.Value, Disc.Name, Disc.Description, Disc.AutoGenerated FROM CustomerPriceItemDiscountCodes ItemCodes ");
            sbCommand.Append("JOIN dbo.DiscountCodes Disc ON Disc.DiscountCodeID = ItemCodes.DiscountCodeID ");
            sbCommand.Append("WHERE ItemCodes.CustomerPriceItemID = @ItemID ");
            sbCommand.Append("ORDER BY Disc.Name");
            using (SqlCommand cmd = new SqlCommand(sbCommand.ToString(), conn))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@ItemID", item.ID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        DiscountCode promoCode = new DiscountCode();
                        if (reader["DiscountCodeID"] != DBNull.Value)
                        {
                            promoCode.ID = (Guid)reader["DiscountCodeID"];
                        }
                        else
                        {
                            promoCode.ID = Guid.Empty;
                        }
                        promoCode.Name = reader["Name"].ToString();
                        promoCode.Description = reader["Description"].ToString();
                        // Percent comes from the per-item Value on the link row, not from the
                        // discount code table. This is why the same code can carry a different
                        // value on each price item.
                        promoCode.Percent = Convert.ToDouble(reader["Value"]);	

                        if (reader["AutoGenerated"] != DBNull.Value)
                        {
                            // The column is turned into a string and parsed, which accepts either
                            // a member name or a numeric value.
                            promoCode.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes),reader["AutoGenerated"].ToString());
                        }
                        alDiscountCodes.Add(promoCode);
                    }
                }
            }
            return alDiscountCodes;
        }
        // Gets all the translated descriptions for a specific promotion/price item, keyed by LCID.
        private Dictionary<int, string> GetTranslationDescriptions(CustomerPriceItem item, SqlConnection conn)
        {
            // Builds an LCID-to-description map of an item's translations, read in LCID order.
            Dictionary<int, string> alTranslatedDescriptions = new Dictionary<int, string>();
        
                SqlCommand cmd = new SqlCommand("select CPT.* from dbo.CustomerPriceItemsTranslations CPT WHERE CPT.ID = @ItemID ORDER BY LCID", conn);
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@ItemID", item.ID);
                SqlDataReader reader = cmd.ExecuteReader();
                while (reader.Read())
                {
                    int lcid = -1;
                    {
                        lcid = Convert.ToInt32(reader["LCID"]);
                        string sDescription = reader["Description"].ToString();
                        // Dictionary.Add throws ArgumentException if the table holds two rows with
                        // the same LCID for this item.
                        alTranslatedDescriptions.Add(lcid, sDescription);
                    }
                }
                reader.Close();
            return alTranslatedDescriptions;
        }

        // Saves all the client associations
        private void SaveClientsForCustomerPriceItem(CustomerPriceItem item, SqlConnection conn, SqlTransaction trans)
        {
            // Makes the stored client links match item.Clients by computing the difference in a
            // DataSet and letting the adapter write only the changes. For example, stored {A, B}
            // and wanted {B, C} gives: A deleted, B kept, C inserted.
            ClientsList clientList = new ClientsList();
            string sCommand = "SELECT * FROM CustomerPriceItemClients WHERE CustomerPriceItemID = @ItemID";
            SqlCommand oCmd = new SqlCommand(sCommand, conn, trans);
            oCmd.CommandType = CommandType.Text;

            oCmd.Parameters.AddWithValue("@ItemID", item.ID);

            SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
            SqlCommandBuilder oBuilder = new SqlCommandBuilder(oAdapter);

            DataSet oDataSet = new DataSet();
            // AddWithKey loads the table's primary key during Fill. SqlCommandBuilder needs that
            // key to generate the UPDATE and DELETE commands that oAdapter.Update runs at the end.
            oAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
            oAdapter.Fill(oDataSet, "CustomerPriceItemClients");
            clientList.AddRange(item.Clients);

            // Each stored row is matched against a working copy of the wanted clients. A match is
            // removed from the copy, so what remains afterwards is only the clients that still
            // need inserting. If item.Clients lists the same client twice, one copy matches the
            // stored row and the other is inserted as a new row.
            foreach (DataRow row in oDataSet.Tables[0].Rows)
            {
                Clients oClient = null;
                foreach (Clients clients in clientList)
                {
                    if (clients.ClientID == (Guid)row["ClientID"])
                    {
                        oClient = clients;
                        break;
                    }
                }

                if (oClient != null)
                {
                    clientList.Remove(oClient);
                    row["CustomerPriceItemID"] = item.ID;
                    row["ClientID"] = oClient.ClientID;
                }
                else
                {
                    // The delete is only marked on the DataRow here; oAdapter.Update turns it into
                    // a DELETE statement.
                    row.Delete();
                }
            }

            // The clients left over have no stored row yet; each becomes an added row that Update
            // inserts under the current item.ID.
            foreach (Clients oClient in clientList)
            {
                DataRow row = oDataSet.Tables[0].NewRow();
                row["CustomerPriceItemID"] = item.ID;
                row["ClientID"] = oClient.ClientID;
                oDataSet.Tables[0].Rows.Add(row);
            }

            // Update the DataSet with the Command Builder
            oAdapter.Update(oDataSet, "CustomerPriceItemClients");
        }

        // Saves all the discount codes from a promotion/price item
        private void SaveDiscountCodesForCustomerPriceItem(CustomerPriceItem item, SqlConnection conn, SqlTransaction trans)
        {
            // Syncs the discount code links in the same way as the client links, matching on
            // DiscountCodeID. It also writes the current Percent into Value, so kept links pick up
            // any changed value.
            DiscountCodeList alDiscountCodes = new DiscountCodeList();

            string sCommand = "SELECT * FROM CustomerPriceItemDiscountCodes WHERE CustomerPriceItemID = @PromoID";
            SqlCommand oCmd = new SqlCommand(sCommand, conn, trans);
            oCmd.CommandType = CommandType.Text;

            oCmd.Parameters.AddWithValue("@PromoID", item.ID);

            SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
            SqlCommandBuilder oBuilder = new SqlCommandBuilder(oAdapter);

            DataSet oDataSet = new DataSet();
            oAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
            oAdapter.Fill(oDataSet, "CustomerPriceItemDiscountCodes");
            
            alDiscountCodes.AddRange(item.DiscountCodes);

            foreach (DataRow row in oDataSet.Tables[0].Rows)
            {
                DiscountCode oCodes = null;
                foreach (DiscountCode oDisCode in alDiscountCodes)
                {
                    if (oDisCode.ID == (Guid)row["DiscountCodeID"])
                    {
                        oCodes = oDisCode;
                        break;
                    }
                }

                if (oCodes != null)
                {
                    alDiscountCodes.Remove(oCodes);
                    row["CustomerPriceItemID"] = item.ID;
                    row["DiscountCodeID"] = oCodes.ID;
                    // Kept rows are given the object's current Percent, so a changed value on an
                    // existing link is saved as an update, not as a delete followed by an insert.
                    row["Value"] = oCodes.Percent;
                }
                else
                {
                    row.Delete();
                }
            }

            // Codes that didn't match a stored row are inserted as new links, each carrying its
            // Percent as Value.
            foreach (DiscountCode oDisCode in alDiscountCodes)
            {
                DataRow row = oDataSet.Tables[0].NewRow();
                row["CustomerPriceItemID"] = item.ID;
                row["DiscountCodeID"] = oDisCode.ID;
                row["Value"] = oDisCode.Percent;
                oDataSet.Tables[0].Rows.Add(row);
            }

            // Update the DataSet with the Command Builder
            oAdapter.Update(oDataSet, "CustomerPriceItemDiscountCodes");
        }
        #endregion

        #endregion

    }
}
