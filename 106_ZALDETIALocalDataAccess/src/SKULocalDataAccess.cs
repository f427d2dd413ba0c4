// SKULocalDataAccess: the local counterpart of the SQL data access of stock units (196), on the stock unit tables of
// the local Centerpoint database of the folder. clsDataAccess makes one and hands it out as its StockUnitDataAccess;
// 168, 099 and 059 make their own on the application folder.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Text;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitDataAccess;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Reads stock units, their prices and price actions from a local database file found in a
    /// folder. Reads can be limited to a set of brands and to an override client. Initialize must
    /// run before any read, and each read opens its own connection and disposes it when done.
    /// </summary>
    public class SKULocalDataAccess : IStockUnitDataAccess
    {
        /// <summary>
        /// The folder searched for the database named centerpoint.
        /// </summary>
        private string m_sDirectory;
        private clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// When set, it takes the place of the client passed to searches, price lookups and hash
        /// matches.
        /// </summary>
        private ClientInfo m_oOverrideClient;
        /// <summary>
        /// Null means every brand may be read. Only Clone sets it.
        /// </summary>
        private List<int> m_lsAllowedBrandIDs;
        /// <summary>
        /// Together with the connection string, this is found on the first connection and reused
        /// until Initialize is called again.
        /// </summary>
        private DataProviderType m_eDBType;
        private string m_sConnectionString;

        /// <summary>The server's data access, which the stock unit screens hand over with the local database.</summary>
        public ZALDETIA.RemoteDataAccess.IRemoteDataAccess RemoteDataAccess { get; set; }

        /// <summary>
        /// The stock units are read from the folder's local database (centerpoint.sdf, .db3 or .mdb), once they are asked for.
        /// </summary>
        public void Initialize(string DataBaseDirectory, clsApplicationConfiguration appConfig)
        {
            Initialize(DataBaseDirectory, null, appConfig);
        }

        public void Initialize(string DataBaseDirectory, ClientInfo clientOverride, clsApplicationConfiguration appConfig)
        {
            m_sDirectory = DataBaseDirectory;
            m_oOverrideClient = clientOverride;
            m_oAppConfig = appConfig;
            // Clearing the cached string makes the next GetConnection search the folder again. A
            // re-initialized instance therefore never keeps the previous database.
            m_sConnectionString = null;
        }

        /// <summary>
        /// Nothing stays open between calls, because each method disposes its own connection.
        /// </summary>
        public void Dispose()
        {
        }

        private DbConnection GetConnection()
        {
            // The provider type and connection string are worked out once. Only the first call
            // after Initialize searches the folder.
            if (m_sConnectionString == null)
            {
                string path;
                m_eDBType = DBFactory.GetDataProviderTypeFromDirectory(m_sDirectory, "centerpoint", out path);
                // A folder with no matching file fails here, at the first read, not in Initialize.
                if (path == null)
                    throw new System.IO.FileNotFoundException("No local database in " + m_sDirectory);
                m_sConnectionString = DBFactory.GetConnectionString(m_eDBType, path, DBFactory.GetPassword(m_eDBType, path));
            }
            // Returned open; each caller owns it and disposes it with a using block.
            DbConnection conn = DBFactory.GetConnection(m_eDBType, m_sConnectionString);
            conn.Open();
            return conn;
        }

        private DbCommand GetCommand(string sql, DbConnection conn, params object[] nameValues)
        {
            DbCommand cmd = DBFactory.GetCommand(m_eDBType, sql, conn);
            for (int i = 0; i < nameValues.Length; i += 2)
                cmd.Parameters.Add(DBFactory.GetParameter(m_eDBType, (string)nameValues[i], nameValues[i + 1]));
            return cmd;
        }

        /// <summary>
        /// A brand outside the allowed brands (when the access was limited to some) may not be read.
        /// </summary>
        private void ValidateBrand(int BrandID)
        {
            // A null list allows every brand. A disallowed brand throws rather than returning an
            // empty result.
            if (m_lsAllowedBrandIDs != null && !m_lsAllowedBrandIDs.Contains(BrandID))
                throw new ApplicationException("SKU data access tried to access a brand that is not allowed.");
        }

        /// <summary>
        /// Returns null when no row matches. The inner join on versions means a unit without a
        /// version row is not found.
        /// </summary>
        public StockUnitDescription GetStockUnitDescription(int BrandID, int SKUID)
        {
            ValidateBrand(BrandID);
            using (DbConnection conn = GetConnection())
            using (DbDataReader reader = GetCommand("SELECT su.ID, su.SKUNumber, su.OverrideDescription, su.IntegrationID, suv.Version, su.BrandID, br.DisplayName FROM StockUnits su INNER JOIN StockUnitVersions suv ON su.ID = suv.SKUID LEFT JOIN Brands br ON su.BrandID = br.BrandID WHERE su.ID = @SKUID", conn, "@SKUID", SKUID).ExecuteReader())
                return reader.Read() ? ReadStockUnitDescription(reader, "OverrideDescription") : null;
        }

        /// <summary>
        /// Maps one row for every description query. A null brand reads as 0, and any other null
        /// column leaves that property at its default.
        /// </summary>
        private static StockUnitDescription ReadStockUnitDescription(DbDataReader reader, string descriptionColumn)
        {
            StockUnitDescription description = new StockUnitDescription(Convert.ToInt32(reader["ID"]), Convert.ToString(reader["SKUNumber"]));
            description.BrandID = reader["BrandID"] == DBNull.Value ? 0 : Convert.ToInt32(reader["BrandID"]);
            if (reader[descriptionColumn] != DBNull.Value)
                description.OverrideDescription = (string)reader[descriptionColumn];
            if (reader["Version"] != DBNull.Value)
                description.Version = Convert.ToInt32(reader["Version"]);
            if (reader["DisplayName"] != DBNull.Value)
                description.BrandName = reader["DisplayName"].ToString();
            if (reader["IntegrationID"] != DBNull.Value)
                description.IntegrationID = (string)reader["IntegrationID"];
            return description;
        }

        /// <summary>
        /// The undeleted units of the level, brands and client (and its parents) whose number and description hold the
        /// search texts (* and ? as wildcards), by number; optionally only the active ones and those effective today.
        /// </summary>
        public StockUnitDescriptionList GetStockUnitDescriptions(StockUnitDescriptionSearchOptions searchOptions)
        {
            // Every requested brand is checked before any SQL runs, so one disallowed brand fails
            // the whole search.
            if (searchOptions.BrandIDs != null)
                foreach (int brandID in searchOptions.BrandIDs)
                    ValidateBrand(brandID);

            StringBuilder sql = new StringBuilder("SELECT su.ID, su.SKUNumber, su.OverrideDescription, su.IntegrationID, suv.Version, su.BrandID, br.DisplayName FROM StockUnits su INNER JOIN StockUnitVersions suv ON su.ID = suv.SKUID LEFT JOIN Brands br ON su.BrandID = br.BrandID WHERE (su.Deleted = 0 OR su.Deleted IS NULL) AND su.StockUnitLevel = @Level");
            List<object> parameters = new List<object> { "@Level", searchOptions.SKULevel };
            // An empty brand array adds no brand condition, so it searches every brand, just as
            // null does.
            if (searchOptions.BrandIDs != null && searchOptions.BrandIDs.Length > 0)
                sql.Append(" AND su.BrandID " + SQLHelper.BuildInStatement(searchOptions.BrandIDs));
            // The override client, when set, wins over the client in the options.
            ClientInfo client = m_oOverrideClient ?? searchOptions.ClientInfo;
            if (client != null)
            {
                // For example, client A with parents P1 and P2 and ParentClientSKUs set searches
                // the units of A, P1 and P2.
                List<Guid> clientIDs = new List<Guid> { client.ClientID };
                if (searchOptions.ParentClientSKUs && client.ParentClientIDs != null)
                    clientIDs.AddRange(client.ParentClientIDs.Cast<NameGUID>().Select(parent => parent.ID));
                // Units with a null client are shared and match for any client.
                sql.Append(" AND (su.ClientID IS NULL OR su.ClientID " + SQLHelper.BuildInStatement(clientIDs) + ")");
            }
            if (!string.IsNullOrEmpty(searchOptions.SKUNumber))
            {
                sql.Append(" AND su.SKUNumber LIKE @SKUNumber");
                // After SQLHelper converts the wildcards, the text is wrapped in % on both sides,
                // so it matches anywhere in the number.
                parameters.AddRange(new object[] { "@SKUNumber", "%" + SQLHelper.MakeSQLStatementForWildCardSearch(searchOptions.SKUNumber) + "%" });
            }
            if (!string.IsNullOrEmpty(searchOptions.LineDescription))
            {
                sql.Append(" AND su.OverrideDescription LIKE @Description");
                parameters.AddRange(new object[] { "@Description", "%" + SQLHelper.MakeSQLStatementForWildCardSearch(searchOptions.LineDescription) + "%" });
            }
            if (!string.IsNullOrEmpty(searchOptions.Token))
            {
                // The token is matched exactly, not with LIKE.
                sql.Append(" AND su.Token = @Token");
                parameters.AddRange(new object[] { "@Token", searchOptions.Token });
            }
            if (searchOptions.OnlyIncludeActive)
                sql.Append(" AND (su.StockUnitStatus IS NULL OR su.StockUnitStatus = " + (byte)StockUnitStatuses.Active + ")");
            if (searchOptions.OnlyReturnEffectiveDatePassingUnits)
            {
                sql.Append(" AND (su.EffectiveFrom IS NULL OR su.EffectiveFrom <= @Today) AND (su.EffectiveTo IS NULL OR su.EffectiveTo >= @Today)");
                // DateTime.Today carries no time, and both bounds are inclusive, so a unit whose
                // range ends today still passes.
                parameters.AddRange(new object[] { "@Today", DateTime.Today });
            }
            sql.Append(" ORDER BY su.SKUNumber");

            StockUnitDescriptionList list = new StockUnitDescriptionList();
            using (DbConnection conn = GetConnection())
            using (DbDataReader reader = GetCommand(sql.ToString(), conn, parameters.ToArray()).ExecuteReader())
                while (reader.Read())
                    list.Add(ReadStockUnitDescription(reader, "OverrideDescription"));
            // Writes the row count back into the caller's options object.
            searchOptions.RecordCount = list.Count;
            return list;
        }

        /// <summary>
        /// The undeleted line units of a line item master unit, with their line numbers.
        /// </summary>
        public StockUnitDescriptionList GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(int LIMSKUID, int BrandID)
        {
            // Only the brand passed in is checked, not the brands of the child units returned.
            ValidateBrand(BrandID);
            StockUnitDescriptionList list = new StockUnitDescriptionList();
            using (DbConnection conn = GetConnection())
            using (DbDataReader reader = GetCommand("SELECT su.ID, su.SKUNumber, su.BrandID, su.IntegrationID, su.OverrideDescription, s2s.LineNumber, suv.Version, br.DisplayName FROM StockUnitsToStockUnits s2s INNER JOIN StockUnits su ON s2s.ChildSKUID = su.ID INNER JOIN StockUnitVersions suv ON su.ID = suv.SKUID LEFT JOIN Brands br ON su.BrandID = br.BrandID WHERE s2s.ParentSKUID = @ParentSKUID AND (su.Deleted = 0 OR su.Deleted IS NULL) AND (s2s.Deleted = 0 OR s2s.Deleted IS NULL)", conn, "@ParentSKUID", LIMSKUID).ExecuteReader())
            {
                while (reader.Read())
                {
                    StockUnitDescription description = ReadStockUnitDescription(reader, "OverrideDescription");
                    if (reader["LineNumber"] != DBNull.Value)
                        description.LineNumber = Convert.ToInt32(reader["LineNumber"]);
                    list.Add(description);
                }
            }
            return list;
        }

        /// <summary>
        /// Every undeleted price of the unit, whatever the client and the date.
        /// </summary>
        public StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID)
        {
            // Null client and null date add no filters, and false loads the full prices with their
            // actions.
            return GetStockUnitPricing(SKUID, BrandID, null, null, false);
        }

        /// <summary>
        /// The unit's prices for the client (those of no client included) in effect on the date; a unit of no PK vendor
        /// is priced for the override client when there is one.
        /// </summary>
        public StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID, Guid ClientID, DateTime EffectiveDate)
        {
            // This costs an extra query for the PK vendor before the prices are read. The given
            // client is replaced only when the unit has no PK vendor and an override client is
            // set.
            if (GetSKUPKVendor(SKUID, BrandID) == null && m_oOverrideClient != null)
                ClientID = m_oOverrideClient.ClientID;
            return GetStockUnitPricing(SKUID, BrandID, ClientID, EffectiveDate, false);
        }

        /// <summary>
        /// With OnlyLoadIDs set, only ID and SKUID are filled and the actions query is skipped.
        /// DatesHaveSamePricing uses this to compare price sets.
        /// </summary>
        private StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID, Guid? ClientID, DateTime? EffectiveDate, bool OnlyLoadIDs)
        {
            ValidateBrand(BrandID);
            StockUnitPriceList prices = new StockUnitPriceList();
            StringBuilder sql = new StringBuilder("SELECT * FROM StockUnitPricing WHERE SKUID = @SKUID AND (Deleted = 0 OR Deleted IS NULL)");
            List<object> parameters = new List<object> { "@SKUID", SKUID };
            if (ClientID.HasValue)
            {
                // A price applies when its child client is null, the empty Guid or the given
                // client; prices of other clients are left out.
                sql.Append(" AND (ChildClientID IS NULL OR ChildClientID = @NoClient OR ChildClientID = @ClientID)");
                parameters.AddRange(new object[] { "@NoClient", Guid.Empty, "@ClientID", ClientID.Value });
            }
            if (EffectiveDate.HasValue)
            {
                // Both bounds are inclusive, so a price whose range ends on the date is still
                // found.
                sql.Append(" AND (EffectiveFrom IS NULL OR EffectiveFrom <= @Date) AND (EffectiveTo IS NULL OR EffectiveTo >= @Date)");
                parameters.AddRange(new object[] { "@Date", EffectiveDate.Value });
            }

            // One connection serves both reads. The first reader is disposed before the second
            // query runs on the same connection.
            using (DbConnection conn = GetConnection())
            {
                using (DbDataReader reader = GetCommand(sql.ToString(), conn, parameters.ToArray()).ExecuteReader())
                {
                    while (reader.Read())
                    {
                        StockUnitPrice price = new StockUnitPrice();
                        price.ID = Convert.ToInt32(reader["ID"]);
                        price.SKUID = SKUID;
                        if (!OnlyLoadIDs)
                        {
                            if (reader["ChildClientID"] != DBNull.Value)
                                price.ChildClientID = DBFactory.GetGUID(m_eDBType, reader["ChildClientID"]);
                            if (reader["EffectiveFrom"] != DBNull.Value)
                                price.EffectiveFrom = Convert.ToDateTime(reader["EffectiveFrom"]);
                            if (reader["EffectiveTo"] != DBNull.Value)
                                price.EffectiveTo = Convert.ToDateTime(reader["EffectiveTo"]);
                            if (reader["OverrideDealerPrice"] != DBNull.Value)
                                price.OverrideDealerPrice = Convert.ToSingle(reader["OverrideDealerPrice"]);
                        }
                        prices.Add(price);
                    }
                }

                // Skipped when no prices were found, so the IN list is never empty.
                if (prices.Count > 0 && !OnlyLoadIDs)
                {
                    // Sorting by price and then ModOrder means each price's actions are appended
                    // in their order.
                    string actions = "SELECT ID, StockUnitPricingID, ModName, ModOrder, Action, ActionAmount FROM StockUnitPriceModActions WHERE (Deleted = 0 OR Deleted IS NULL) AND StockUnitPricingID "
                        + SQLHelper.BuildInStatement(prices.Select(price => price.ID)) + " ORDER BY StockUnitPricingID, ModOrder";
                    using (DbDataReader reader = GetCommand(actions, conn).ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            StockUnitPriceModAction action = new StockUnitPriceModAction();
                            action.ID = Convert.ToInt32(reader["ID"]);
                            action.ModName = (string)reader["ModName"];
                            action.ModOrder = Convert.ToInt32(reader["ModOrder"]);
                            action.Action = (StockUnitPriceModActions)Convert.ToInt32(reader["Action"]);
                            if (reader["ActionAmount"] != DBNull.Value)
                                action.ActionAmount = Convert.ToSingle(reader["ActionAmount"]);
                            // The IN list holds only the IDs just loaded, so every action row
                            // finds its price.
                            prices.FindByID(Convert.ToInt32(reader["StockUnitPricingID"])).PriceModActions.Add(action);
                        }
                    }
                }
            }
            return prices;
        }

        /// <summary>
        /// Returns null when the unit is missing or deleted. Every column read below that is null
        /// leaves the unit's property at its default.
        /// </summary>
        public StockUnit GetStockUnit(int SKUID, int BrandID)
        {
            ValidateBrand(BrandID);
            using (DbConnection conn = GetConnection())
            using (DbDataReader reader = GetCommand("SELECT * FROM StockUnits INNER JOIN StockUnitVersions ON StockUnits.ID = StockUnitVersions.SKUID WHERE StockUnits.ID = @SKUID AND (StockUnits.Deleted = 0 OR StockUnits.Deleted IS NULL)", conn, "@SKUID", SKUID).ExecuteReader())
            {
                if (!reader.Read())
                    return null;
                StockUnit unit = new StockUnit();
                unit.SKUID = Convert.ToInt32(reader["ID"]);
                if (reader["MigrationID"] != DBNull.Value)
                    unit.MigrationID = DBFactory.GetGUID(m_eDBType, reader["MigrationID"]);
                if (reader["SKUNumber"] != DBNull.Value)
                    unit.SKUNumber = (string)reader["SKUNumber"];
                if (reader["ClientID"] != DBNull.Value)
                    unit.ClientID = DBFactory.GetGUID(m_eDBType, reader["ClientID"]);
                if (reader["StockUnitLevel"] != DBNull.Value)
                    unit.StockUnitLevel = Convert.ToInt32(reader["StockUnitLevel"]);
                if (reader["ConfiguratorType"] != DBNull.Value)
                    unit.ConfiguratorType = Convert.ToInt32(reader["ConfiguratorType"]);
                if (reader["BrandID"] != DBNull.Value)
                    unit.BrandID = Convert.ToInt32(reader["BrandID"]);
                if (reader["Token"] != DBNull.Value)
                    unit.Token = (string)reader["Token"];
                if (reader["OriginalDescription"] != DBNull.Value)
                    unit.OriginalDescription = (string)reader["OriginalDescription"];
                if (reader["OverrideDescription"] != DBNull.Value)
                    unit.OverrideDescription = (string)reader["OverrideDescription"];
                if (reader["UnitConfigurationComp"] != DBNull.Value)
                    unit.UnitConfigurationComp = (byte[])reader["UnitConfigurationComp"];
                if (reader["UnitConfigHashCode"] != DBNull.Value)
                    unit.UnitConfigHashCode = (string)reader["UnitConfigHashCode"];
                if (reader["UnitConfigHashCodeCheckDigit"] != DBNull.Value)
                    unit.UnitConfigHashCodeCheckDigit = Convert.ToInt32(reader["UnitConfigHashCodeCheckDigit"]);
                if (reader["Notes"] != DBNull.Value)
                    unit.Notes = (string)reader["Notes"];
                if (reader["ReferenceDrawing"] != DBNull.Value)
                    unit.ReferenceDrawing = (string)reader["ReferenceDrawing"];
                if (reader["LastModified"] != DBNull.Value)
                    unit.LastModified = Convert.ToDateTime(reader["LastModified"]);
                if (reader["EffectiveFrom"] != DBNull.Value)
                    unit.EffectiveFrom = Convert.ToDateTime(reader["EffectiveFrom"]);
                if (reader["EffectiveTo"] != DBNull.Value)
                    unit.EffectiveTo = Convert.ToDateTime(reader["EffectiveTo"]);
                if (reader["Version"] != DBNull.Value)
                    unit.Version = Convert.ToInt32(reader["Version"]);
                if (reader["IntegrationID"] != DBNull.Value)
                    unit.IntegrationID = (string)reader["IntegrationID"];
                // Stored as a byte and cast to the status enum.
                if (reader["StockUnitStatus"] != DBNull.Value)
                    unit.Status = (StockUnitStatuses)Convert.ToByte(reader["StockUnitStatus"]);
                return unit;
            }
        }

        /// <summary>
        /// Only the date part of DateToCheck is compared, and both bounds are inclusive.
        /// </summary>
        public bool IsStockUnitEffective(int SKUID, int BrandID, DateTime DateToCheck)
        {
            ValidateBrand(BrandID);
            using (DbConnection conn = GetConnection())
            {
                object found = GetCommand("SELECT 1 FROM StockUnits WHERE ID = @SKUID AND (EffectiveFrom IS NULL OR EffectiveFrom <= @Date) AND (EffectiveTo IS NULL OR EffectiveTo >= @Date)", conn, "@SKUID", SKUID, "@Date", DateToCheck.Date).ExecuteScalar();
                // ExecuteScalar gives null when no row matches.
                return found != null && found != DBNull.Value;
            }
        }

        /// <summary>
        /// Whether the same prices of the unit hold on both dates.
        /// </summary>
        public bool DatesHaveSamePricing(int SKUID, int BrandID, Guid ClientID, DateTime FirstDate, DateTime SecondDate)
        {
            // When an override client is set, it replaces the given client for both dates.
            if (m_oOverrideClient != null)
                ClientID = m_oOverrideClient.ClientID;
            StockUnitPriceList first = GetStockUnitPricing(SKUID, BrandID, ClientID, FirstDate, true);
            StockUnitPriceList second = GetStockUnitPricing(SKUID, BrandID, ClientID, SecondDate, true);
            // The sets are compared by price ID only. For example, {4,7} and {7,4} are the same,
            // while {4,7} and {4,9} are not.
            return first.Count == second.Count && first.All(price => second.FindByID(price.ID) != null);
        }

        /// <summary>
        /// Null when the unit is not found or has no PK vendor.
        /// </summary>
        public int? GetSKUPKVendor(int SKUID, int BrandID)
        {
            using (DbConnection conn = GetConnection())
            {
                object vendor = GetCommand("SELECT PKVendorID FROM StockUnits WHERE ID = @SKUID", conn, "@SKUID", SKUID).ExecuteScalar();
                return vendor == null || vendor == DBNull.Value ? (int?)null : Convert.ToInt32(vendor);
            }
        }

        /// <summary>
        /// A data access on the same database limited to the brands (and to no brand, 0); none given keeps this one's limit.
        /// </summary>
        public IStockUnitDataAccess Clone(List<int> BrandIDs)
        {
            // Null inherits this instance's limit; null on an unlimited instance gives an
            // unlimited clone.
            if (BrandIDs == null && m_lsAllowedBrandIDs != null)
                BrandIDs = new List<int>(m_lsAllowedBrandIDs);
            // A clone cannot widen access. With {3,0} allowed here, Clone({3}) works and
            // Clone({5}) throws.
            if (BrandIDs != null)
                foreach (int brandID in BrandIDs)
                    ValidateBrand(brandID);
            SKULocalDataAccess clone = new SKULocalDataAccess();
            // The clone shares the folder, override client and configuration, but finds its own
            // connection string.
            clone.Initialize(m_sDirectory, m_oOverrideClient, m_oAppConfig);
            if (BrandIDs != null)
                clone.m_lsAllowedBrandIDs = new List<int>(BrandIDs) { 0 };
            return clone;
        }

        /// <summary>
        /// The first active, undeleted unit of the brand, of the client or its parents, effective on the date, whose
        /// hash matches; 0 when there is none or no client.
        /// </summary>
        public int GetFirstHashCodeMatchID(StockUnitHashCode HashCode, ClientInfo Client, int BrandID, DateTime EffectiveDate)
        {
            ValidateBrand(BrandID);
            // The parent IDs come from the passed client, before any override swap. With an
            // override client set, the search covers the override client plus the passed client's
            // parents.
            List<Guid> clientIDs = new List<Guid>();
            if (Client != null && Client.ParentClientIDs != null)
                clientIDs.AddRange(Client.ParentClientIDs.Cast<NameGUID>().Select(parent => parent.ID));
            if (m_oOverrideClient != null)
                Client = m_oOverrideClient;
            // No client, or an empty client ID, returns 0 without any query.
            if (Client == null || Client.ClientID == Guid.Empty)
                return 0;
            clientIDs.Add(Client.ClientID);

            // Brand 0 matches units whose brand is null or 0; any other brand must match exactly.
            // All listed client IDs are matched, and a unit with a null client is not.
            string sql = "SELECT su.ID FROM StockUnitHashes suh INNER JOIN StockUnits su ON suh.SKUID = su.ID"
                + " WHERE suh.HashingMethod = @Method AND suh.HashCode = @HashCode AND suh.Checksum = @Checksum"
                + (BrandID == 0 ? " AND (su.BrandID IS NULL OR su.BrandID = 0)" : " AND su.BrandID = @BrandID")
                + " AND su.ClientID " + SQLHelper.BuildInStatement(clientIDs)
                + " AND (su.EffectiveFrom IS NULL OR su.EffectiveFrom <= @Date) AND (su.EffectiveTo IS NULL OR su.EffectiveTo >= @Date)"
                + " AND (su.Deleted IS NULL OR su.Deleted = 0) AND (suh.Deleted IS NULL OR suh.Deleted = 0)"
                + " AND (su.StockUnitStatus IS NULL OR su.StockUnitStatus = " + (byte)StockUnitStatuses.Active + ")";
            using (DbConnection conn = GetConnection())
            {
                // A null hash code is sent as an empty string. @BrandID is always passed, even
                // when the brand 0 condition does not use it.
                object id = GetCommand(sql, conn, "@Method", (int)HashCode.HashMethod, "@HashCode", HashCode.HashCode ?? string.Empty,
                    "@Checksum", HashCode.Checksum, "@BrandID", BrandID, "@Date", EffectiveDate).ExecuteScalar();
                // The first column of the first row returned, or 0 when there is no match.
                return id == null || id == DBNull.Value ? 0 : Convert.ToInt32(id);
            }
        }
    }
}
