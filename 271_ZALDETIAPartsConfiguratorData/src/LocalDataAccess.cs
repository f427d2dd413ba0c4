/*
 * Reads parts, the parts tree and related lookup data from local OLE DB database files: one main
 * file, plus one file for each brand whose file sits in the same folder. Initialize must run
 * first. It opens each file once to detect its schema level and stores a PartsDatabaseInfo per
 * file, keyed by PK brand ID. It also precomputes the security, brand, type and token filters as
 * SQL fragments. Most query methods then walk that map, skip files whose AdditionalDatabaseID does
 * not match the request, and build SQL using only the columns and joins the detected schema
 * supports. They open a fresh connection per file and append results across files. MasterClientID,
 * when set, widens the client-based stock filters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Text;
using System.IO;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;

namespace ZALDETIA.PartsConfigurator.Data
{
    /// <summary>
    /// Data access for the local version of Parts Configurator
    /// </summary>
    public class LocalDataAccess : IDataAccess
    {
        /// <summary>
        /// Debug mode
        /// </summary>
        private bool m_DebugMode;        
        /// <summary>
        /// User passed to Initialize; it may be null, in which case _partsOnlyDealer keeps its
        /// default of false.
        /// </summary>
        private ZALDETIA.User.clsUser m_User;
        /// <summary>
        /// Settings read by the query methods: the token filtering switch, the non-stock part type
        /// text, and the options Initialize uses to build the brand and type filters.
        /// </summary>
        private PartsAppConfig m_AppConfig;
        /// <summary>
        /// SQL fragment derived from the security XML. It is appended to the root, child and spacer
        /// tree queries and passed to the full-tree builder.
        /// </summary>
        private string m_sSecurityRestrictionForTree;
        /// <summary>
        /// Security fragment for part queries, handed to GetBasePartSearchWhereClause by
        /// GetPartList and ExtendedSearch.
        /// </summary>
        private string m_sSecurityRestrictionForSearch;
        /// <summary>
        /// Brand fragment, appended to the root-node query and passed to the full-tree builder.
        /// GetTreeChildren and GetSpacerChildren do not add it, so children are filtered only
        /// through their parents.
        /// </summary>
        private string m_sBrandRestriction;
        /// <summary>
        /// Search-side brand fragment, filled through the out parameter of the same
        /// BrandRestriction call that sets m_sBrandRestriction.
        /// </summary>
        private string m_sBrandRestrictionForSearch;
        /// <summary>
        /// Empty unless the behavior type is ElectricalComponent; only GetTreeChildren appends it.
        /// </summary>
        private string m_sTypeRestriction;
        /// <summary>
        /// Never null after Initialize. It is used to locate brand database files and to turn PK
        /// brand IDs back into backend names.
        /// </summary>
        private BrandList m_oBrands;
        /// <summary>
        /// One entry per opened database: key 0 is the main file, and other keys are the BrandIDs
        /// whose brand file exists. Every query enumerates these values, so any entry added here is
        /// searched by all methods that do not filter it out by AdditionalDatabaseID.
        /// </summary>
        private Dictionary<int, PartsDatabaseInfo> m_oPKBrandIdToConnection;
        /// <summary>
        /// Copied from Initialize; when false, GetAdditionalDataBaseID(int) always returns 0.
        /// </summary>
        private bool _enableBrands;
        /// <summary>
        /// True when the user's security XML grants PartsOnlyDealer. Tree and part queries then add
        /// an AvailableForPartsOnlyDealer = true condition.
        /// </summary>
        private bool _partsOnlyDealer;
        /// <summary>
        /// Token node ID looked up from the token name; it stays 0 when no name was given or the
        /// name was not found.
        /// </summary>
        private int _tokenID;
        public LocalDataAccess()
        {
        }

        /// <summary>
        /// Builds the connection map and every filter string, so it must be called before any other
        /// method. The main file must exist, or VerifyDataBase throws FileNotFoundException;
        /// missing brand files are simply skipped. The main entry is added before the brand loop
        /// because GetAdditionalDataBaseID reads key 0. GetPartBrandIDsForPKBrand and
        /// GetTokenNodeID run only after the map is complete, because they query the files it
        /// holds.
        /// </summary>
        public void Initialize(string dataBasePath, bool debugMode, ZALDETIA.User.clsUser user, PartsAppConfig appConfig, string securityXML, int currentPKBrandID, BrandList brands, bool enableBrands, List<int> customAllowedBrandIDs, ClientInfo client, DiscountInfoList discounts, string tokenName, bool vendorPKUsesVendorClients, Dictionary<string, ConfiguratorInfoByPKVendor> pkVendorConfiguratorInfoByBackendName)
        {
            if (user != null)
            {
                // Checked only when a user is supplied; the result later adds the
                // parts-only-dealer condition to tree and part queries.
                _partsOnlyDealer = ZALDETIA.User.UserSecurityParser.ValidateSecurity(user.SecurityXML, "PartsOnlyDealer");
            }
            // A null brand list is replaced with an empty one, so the brand loop and name lookups
            // need no null checks.
            m_oBrands = brands != null ? brands : new BrandList();
            m_oPKBrandIdToConnection = new Dictionary<int, PartsDatabaseInfo>();
            // Throws before any connection string is built if the main file is absent.
            VerifyDataBase(dataBasePath, true);
            PartsDatabaseInfo info = new PartsDatabaseInfo();
            info.DatabaseConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" + dataBasePath + ";";
            info.DataProviderType = DataProviderType.OleDb;
            using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
            {
                // This connection is used only to detect the schema and is closed at the end of
                // the using block; every later method opens its own connection.
                connection.Open();
                info.SchemaVersion = GetCurrentVersion(connection);
            }
            info.SetClientInfoAndDiscounts(client, discounts, vendorPKUsesVendorClients, pkVendorConfiguratorInfoByBackendName);
            // Key 0 is reserved for the main file. Brand keys come from BrandIDs above 0, so they
            // never collide with it, but two brands with the same BrandID would make
            // Dictionary.Add throw ArgumentException.
            m_oPKBrandIdToConnection.Add(0, info);
            m_User = user;
            m_DebugMode = debugMode;
            m_AppConfig = appConfig;
            bool isPKBrandSetFromBrandForMainDatabase = false;
            List<int> partBrandIDsFromPKBrand = null;
            _enableBrands = enableBrands;
            if (enableBrands)
            {
                // Brand files are probed only when brands are enabled; otherwise the map holds
                // just the main file.
                foreach (Brand oBrand in m_oBrands)
                {
                    if (oBrand.BrandID <= 0)
                    {
                        continue; // ignore Worldwide brand at 0
                    }
                    // This verifies that it exists, if not we'll just ignore this brand since it might not be purchased for this user
                    string brandDatabasePath = dataBasePath.Substring(0, dataBasePath.LastIndexOf("\\")) + "\\" + oBrand.BackendName + ".ParadigmPlusParts.mdb";
                    // With ThrowError false a missing file returns false instead of throwing, so
                    // the brand is just left out of the map.
                    bool brandDBExists = VerifyDataBase(brandDatabasePath, false);
                    if (brandDBExists)
                    {
                        info = new PartsDatabaseInfo();
                        info.DatabaseConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" + brandDatabasePath + ";";
                        info.PKVendor = oBrand.PKVendorBackendName;
                        info.SetClientInfoAndDiscounts(client, discounts, vendorPKUsesVendorClients, pkVendorConfiguratorInfoByBackendName);
                        info.DataProviderType = DataProviderType.OleDb;
                        // The entry is added before AdditionalDatabaseID and SchemaVersion are
                        // set. Because the map holds this same object, the assignments below are
                        // still seen through it.
                        m_oPKBrandIdToConnection.Add(oBrand.BrandID, info);

                        // If we don't do this, certain tokenized items won't be found
                        if (!String.IsNullOrEmpty(oBrand.PKVendorBackendName))
                        {
                            // Looks the vendor up in the main file's AdditionalPartsDatabases
                            // table. The result is 0 when there is no row or the main file
                            // predates that table.
                            info.AdditionalDatabaseID = GetAdditionalDataBaseID(oBrand.PKVendorBackendName);
                        }


                        //get version of database schema
                        using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                        {
                            connection.Open();
                            info.SchemaVersion = GetCurrentVersion(connection);
                        }
                    }
                }
            }

            // A positive PK brand narrows the brand filter to the part brands mapped to it.
            // GetPartBrandIDsForPKBrand returns an empty list when that brand has no file in the
            // map.
            if (currentPKBrandID > 0)
            {
                isPKBrandSetFromBrandForMainDatabase = true;
                partBrandIDsFromPKBrand = GetPartBrandIDsForPKBrand(currentPKBrandID);
            }

            m_sSecurityRestrictionForTree = DataAccessCommon.SecurityRestrictionForTree(securityXML);
            m_sSecurityRestrictionForSearch = DataAccessCommon.SecurityRestrictionForSearch(securityXML);
            // The flag passed is the inverse of ReturnAllBrandsIfNoneSpecifiedInSecurity. The
            // search-side fragment comes back through the out argument, and customAllowedBrandIDs
            // is forwarded unchanged.
            m_sBrandRestriction = DataAccessCommon.BrandRestriction(securityXML, !appConfig.ReturnAllBrandsIfNoneSpecifiedInSecurity, isPKBrandSetFromBrandForMainDatabase, partBrandIDsFromPKBrand, out m_sBrandRestrictionForSearch, customAllowedBrandIDs);
            m_sTypeRestriction = "";
            if (appConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.ElectricalComponent)
            {
                m_sTypeRestriction = DataAccessCommon.TypeRestriction();
            }
            // A null, empty or whitespace token name leaves _tokenID at 0.
            if (!String.IsNullOrWhiteSpace(tokenName))
            {
                _tokenID = GetTokenNodeID(tokenName);
            }
        }

        /// <summary>
        /// Probes one table or column at a time and returns the version tied to the first probe
        /// that runs, so the order of the checks decides the result. For example, a file that has
        /// Parts.LeadTime but neither Parts.FractionalQuantityAvailable nor a PartClientGroupings
        /// table yields LeadTime. A file that passes none of the probes yields Initial.
        /// </summary>
        private PartSchemaVersion GetCurrentVersion(OleDbConnection connection)
        {
            if (DoesQueryExecute("SELECT FractionalQuantityAvailable FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.FractionalQuantityAvailable;
            if (DoesQueryExecute("SELECT 1 FROM PartClientGroupings WHERE 1=0", connection))
                return PartSchemaVersion.PartClientGroups;
            if (DoesQueryExecute("SELECT LeadTime FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.LeadTime;
            if (DoesQueryExecute("SELECT PartID FROM PartsToClients WHERE 1=0", connection))
                return PartSchemaVersion.PartTreeFiltering;
            if (DoesQueryExecute("SELECT ImageLocation FROM Brands WHERE 1=0", connection))
                return PartSchemaVersion.TreeImages;
            if (DoesQueryExecute("SELECT DiscountCodeName FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.DiscountCodeName;
            if (DoesQueryExecute("SELECT 1 FROM AdditionalPartsDatabases WHERE 1=0", connection))
                return PartSchemaVersion.AdditionalPartsDBs;
            if (DoesQueryExecute("SELECT ReplacementItemMasterCode FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.ReplacementItemMasterCode;
            if (DoesQueryExecute("SELECT CutLengthUnitOfMeasure FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.CutLengthUnit;
            if (DoesQueryExecute("SELECT DiscountName FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.DiscountName;
            if (DoesQueryExecute("SELECT PKBrandID FROM PKBrandsToBrands WHERE 1=0", connection))
                return PartSchemaVersion.PKBrandsToBrands;
            if (DoesQueryExecute("SELECT DXFFileName,PPXFileName FROM Parts WHERE 1=0", connection))
                return PartSchemaVersion.StockUnitColumns;
            if (DoesQueryExecute("SELECT ID FROM TokenNodes WHERE 1=0", connection))
                return PartSchemaVersion.TokensAndTags;
            return PartSchemaVersion.Initial;
        }

        /// <summary>
        /// Reports only whether the query ran. Every caller uses WHERE 1=0, which returns no rows,
        /// so the test succeeds exactly when the referenced table and columns exist.
        /// </summary>
        private bool DoesQueryExecute(string sQuery, OleDbConnection connection)
        {
            bool retValue = false;
            try
            {
                using (OleDbCommand command = new OleDbCommand(sQuery, connection))
                {
                    command.ExecuteScalar();
                }
                retValue = true;
                return true;
            }
            catch { }
            // Any exception, such as a missing table or column, is swallowed and reported as
            // false.
            return retValue;
        }

        /// <summary>
        /// Doubles single quotes so a value can be placed inside a quoted SQL literal
        /// </summary>
        private static string EscapeSqlText(string value)
        {
            // Null passes through as null; for example, it's becomes it''s, which Jet SQL reads
            // back as a single quote.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Throws an exception if the database cannot be found
        /// </summary>
        /// <param name="DataBasePath"></param>
        /// <returns></returns>
        private bool VerifyDataBase(string DataBasePath, bool ThrowError)
        {
            bool blnReturn = true;
            // When the file is missing the result is false, and it becomes an exception only if
            // ThrowError is true.
            if (!File.Exists(DataBasePath))
            {
                blnReturn = false;

                if (ThrowError)
                {
                    throw new FileNotFoundException("Database " + DataBasePath + " is missing");
                }
            }
            return blnReturn;
        }
        /// <summary>
        /// DebugMode
        /// </summary>
        public bool DebugMode
        {
            get
            {
                return m_DebugMode;
            }
            set
            {
                m_DebugMode = value;
            }
        }

        /// <summary>
        /// Returns the part brand IDs that belong to a PK brand, read from that PK brand's own
        /// file. A key missing from the map gives an empty list, not an error.
        /// </summary>
        public List<Int32> GetPartBrandIDsForPKBrand(int iPkBrandID)
        {
            List<int> oReturn = new List<int>();

            if (!m_oPKBrandIdToConnection.ContainsKey(iPkBrandID))
                return oReturn;

            string strSQL = "SELECT ID FROM Brands";
            // Key 0, or a file without the PKBrandsToBrands table, returns every ID in that file's
            // Brands table. For example, PK brand 5 whose file maps brands 12 and 13 yields [12,
            // 13].
            if (iPkBrandID > 0 && m_oPKBrandIdToConnection[iPkBrandID].HasSchema(PartSchemaVersion.PKBrandsToBrands))
            {
                strSQL = "SELECT BrandID AS ID FROM PKBrandsToBrands WHERE PKBrandID = " + iPkBrandID.ToString();
            }

            using (OleDbConnection connection = new OleDbConnection(m_oPKBrandIdToConnection[iPkBrandID].DatabaseConnectionString))
            {
                connection.Open();
                using (OleDbCommand command = new OleDbCommand(strSQL, connection))
                {
                    command.CommandType = CommandType.Text;
                    using (OleDbDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            oReturn.Add(Convert.ToInt32(reader["ID"]));
                        }
                        reader.Close();
                    }
                }
            }
            return oReturn;
        }

        /// <summary>
        /// Finds the PK brand that owns a part brand. Only files with the PKBrandsToBrands schema
        /// and a matching AdditionalDatabaseID are asked, and the first file that returns a row
        /// decides the answer. The result is 0 when none match.
        /// </summary>
        public int GetPKBrandID(int iPartBrandID, int AdditionalDatabaseID)
        {
            int iPKBrandID = 0;
            bool boolStop = false;

            string strSQL = "SELECT TOP 1 PKBrandID FROM PKBrandsToBrands WHERE BrandID = " + iPartBrandID.ToString();
                                     
            foreach (PartsDatabaseInfo oInfo in m_oPKBrandIdToConnection.Values)
            {
                if (oInfo.HasSchema(PartSchemaVersion.PKBrandsToBrands) && oInfo.AdditionalDatabaseID == AdditionalDatabaseID)
                { // Not all databases might have this versioned schema yet!
                    using (OleDbConnection colCon = new OleDbConnection(oInfo.DatabaseConnectionString))
                    {
                        colCon.Open();
                        using (OleDbCommand command = new OleDbCommand(strSQL, colCon))
                        {
                            command.CommandType = CommandType.Text;

                            using (OleDbDataReader DR = command.ExecuteReader())
                            {
                                if (DR.Read())
                                {
                                    iPKBrandID = Convert.ToInt32(DR["PKBrandID"]);
                                    boolStop = true;
                                }
                            }

                            // This break sits inside the foreach, so it ends the search over files
                            // once a row has been found.
                            if (boolStop) break;
                        }
                    }
                }
            }
            return iPKBrandID;
        }
        /// <summary>
        /// Turns the PK brand ID into that brand's BackendName. The result is an empty string when
        /// the ID is 0 or no brand in the list has it.
        /// </summary>
        public string GetPKBrandName(int iPartBrandID, int AdditionalDatabaseID)
        {
            string strReturn = string.Empty;
            int iPKBrandID = GetPKBrandID(iPartBrandID, AdditionalDatabaseID);

            if (iPKBrandID > 0)
            {
                foreach (Brand oBrand in m_oBrands)
                {
                    if (oBrand.BrandID == iPKBrandID)
                    {
                        strReturn = oBrand.BackendName;
                        break;
                    }
                }
            }
            return strReturn;
        }


        #region Parts

        /// <summary>
        /// Get the part information for a single part
        /// </summary>
        /// <param name="partID">PartID (Parts.ID)</param>
        /// <returns>Part</returns>
        public Part GetPart(int partID, int AdditionalDataBaseID)
        {
            // The WHERE fragment is built from an integer, so it needs no quoting; GetPart then
            // limits the search to the given database ID.
            return GetPart("Parts.ID = " + partID.ToString(), AdditionalDataBaseID);
        }

        public List<PartsConfigurator.Part> SelectByNumber(string PartNumber)
        {
            // Searches every file, because no database ID is passed, with no client filter.
            // Non-stock items are included and each match also gets its tree position loaded.
            string strWhere = " Parts.PartNumber = '" + EscapeSqlText(PartNumber) + "'";
            return GetPartList(strWhere, null /*AdditionalDataBaseID*/, null, false, true, true);
        }

        public List<PartsConfigurator.Part> SelectByNumber(string PartNumber, Guid clientID, bool includeNonStockItems)
        {
            string strWhere = " Parts.PartNumber = '" + EscapeSqlText(PartNumber) + "'";
            // Same search as above, but the client ID switches on stock ordering and filtering in
            // files that have the PartTreeFiltering schema.
            return GetPartList(strWhere, null, clientID, false, true, includeNonStockItems);
        }

        /// <summary>
        /// Core part loader, called by GetPart, SelectByNumber and GetAllParts. For each file in
        /// the map it builds a SELECT whose extra columns and joins follow the file's schema,
        /// appends the caller's WHERE text, the shared base filter and any client filter, and then
        /// maps each row to a Part. Where is raw SQL text, so callers must escape any values they
        /// put in it.
        /// </summary>
        private List<Part> GetPartList(string Where, int? AdditionalDatabaseID, Guid? clientID, bool singlePart, bool loadTree, bool includeNonStockItems)
        {
            List<Part> oReturn = new List<Part>();
            Part oPart = null;

            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                // A null AdditionalDatabaseID queries every file; a value queries only the files
                // with that ID.
                if (AdditionalDatabaseID.HasValue && info.AdditionalDatabaseID != AdditionalDatabaseID.Value)
                {
                    continue;
                }

                StringBuilder strSQL = new StringBuilder();

                strSQL.AppendLine("SELECT Parts.*, Brands.BrandName, Catalogs.CatalogName, Products.ProductName, StylesShapes.StyleShapeName ");

                if (info.HasSchema(PartSchemaVersion.TokensAndTags))
                {
                    strSQL.AppendLine(", Brands.TokenID as BToken, Catalogs.TokenID as CToken, Products.TokenID as PToken, StylesShapes.TokenID as SToken ");
                }
                // With a client, Stock is true on rows whose PartsToClients link belongs to that
                // client. Without a client, newer files report false, and older files have no
                // Stock column at all.
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering) && clientID.HasValue && clientID.Value != Guid.Empty)
                {
                    strSQL.AppendLine(", IIF(PartsToClients.ClientID = @ClientID, true, false) AS Stock ");
                }
                else if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                {
                    strSQL.AppendLine(", false AS Stock ");
                }
                if (info.HasSchema(PartSchemaVersion.PKBrandsToBrands))
                {
                    strSQL.AppendLine(", PKBrandsToBrands.PKBrandID ");
                }
                // Access needs one opening parenthesis in front of Parts for each join, and every
                // join line below ends with ")". For example, with both optional joins the count
                // is 4 + 2 = 6, giving "FROM ((((((Parts".
                int fromParts = 4;
                StringBuilder joins = new StringBuilder();
                joins.AppendLine("LEFT JOIN Brands on Parts.BrandID = Brands.ID) ");
                joins.AppendLine("LEFT JOIN Catalogs on Parts.CatalogID = Catalogs.ID) ");
                joins.AppendLine("LEFT JOIN Products on Parts.ProductID = Products.ID) ");
                joins.AppendLine("LEFT JOIN StylesShapes on Parts.StyleShapeID = StylesShapes.ID) ");
                if (info.HasSchema(PartSchemaVersion.PKBrandsToBrands))
                {
                    fromParts++;
                    joins.AppendLine("LEFT JOIN PKBrandsToBrands ON Brands.ID = PKBrandsToBrands.BrandID) ");
                }
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering) && clientID.HasValue && clientID != Guid.Empty)
                {
                    fromParts++;
                    joins.AppendLine("LEFT OUTER JOIN PartsToClients ON Parts.ID = PartsToClients.PartID) ");
                }

                // Append('(', fromParts) writes the opening parentheses in one call, so they
                // always match the joins collected above.
                strSQL.Append("FROM ").Append('(', fromParts).AppendLine("Parts ");
                strSQL.Append(joins);
                strSQL.AppendLine(" WHERE " + Where);

                string order = String.Empty;
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering) && clientID.HasValue && clientID.Value != Guid.Empty)
                {
                    // Puts the client's own link rows before any master-client rows.
                    order = " ORDER BY IIF(PartsToClients.ClientID = @ClientID, 0, 1) ASC";
                }

                // The returned builder already holds the shared visibility conditions; the client
                // filter is appended to it so it lands after the caller's WHERE text.
                StringBuilder OuterWhere = DataAccessCommon.GetBasePartSearchWhereClause(
                    _partsOnlyDealer, _tokenID, m_AppConfig.UseTokenFiltering, m_sSecurityRestrictionForSearch, m_sBrandRestrictionForSearch, info);

                // There are three cases. If non-stock items are excluded, only the client's links
                // whose PartType is not the non-stock type are kept. If they are included and a
                // master client exists, links of either client are kept. Otherwise only the
                // client's links are kept.
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering) && clientID.GetValueOrDefault(Guid.Empty) != Guid.Empty)
                {
                    OuterWhere.AppendLine(" AND (PartsToClients.ClientID = @ClientID ");
                    if (!includeNonStockItems)
                    {
                        // The non-stock type is inserted as an escaped literal here rather than as
                        // a parameter.
                        OuterWhere.AppendLine(" AND (PartType IS NULL OR NOT(PartType = '" + EscapeSqlText(m_AppConfig.NonStockPartType) + "'))) ");
                    }
                    else if (MasterClientID != Guid.Empty)
                    {
                        OuterWhere.AppendLine(" OR PartsToClients.ClientID = '" + MasterClientID.ToString() + "')");
                    }
                    else
                    {
                        OuterWhere.AppendLine(" ) ");
                    }
                }

                using (OleDbConnection colCon = new OleDbConnection(info.DatabaseConnectionString))
                {
                    colCon.Open();
                    using (OleDbCommand command = new OleDbCommand(strSQL + OuterWhere.ToString() + order, colCon))
                    {
                        command.CommandType = CommandType.Text;

                        if (info.HasSchema(PartSchemaVersion.PartTreeFiltering) && clientID.HasValue && clientID.Value != Guid.Empty)
                        {
                            // Added under the same condition that put @ClientID into the SELECT,
                            // WHERE and ORDER BY text. Jet treats repeated uses of one named
                            // parameter as a single value.
                            command.Parameters.AddWithValue("@ClientID", clientID.Value.ToString());
                        }

                        using (OleDbDataReader DR = command.ExecuteReader())
                        {
                            while (DR.Read())
                            {
                                // The part carries its file's AdditionalDatabaseID, so follow-up
                                // calls such as tree or stock lookups go back to the same file.
                                oPart = new Part(info.AdditionalDatabaseID);

                                // Set properties from database
                                oPart.PartID = (int)DR["ID"];
                                // ID and PartNumber are cast without a DBNull check, so a row
                                // missing either throws InvalidCastException. Every other column
                                // is read only when it is not DBNull.
                                oPart.PartNumber = (string)DR["PartNumber"];

                                if (DR["BrandName"] != DBNull.Value) oPart.Brand = (string)DR["BrandName"];
                                if (DR["CatalogName"] != DBNull.Value) oPart.Catalog = (string)DR["CatalogName"];
                                if (DR["ProductName"] != DBNull.Value) oPart.Product = (string)DR["ProductName"];
                                if (DR["StyleShapeName"] != DBNull.Value) oPart.StyleShape = (string)DR["StyleShapeName"];
                                if (DR["BrandID"] != DBNull.Value) oPart.BrandID = (int)DR["BrandID"];
                                if (DR["CatalogID"] != DBNull.Value) oPart.CatalogID = (int)DR["CatalogID"];
                                if (DR["ProductID"] != DBNull.Value) oPart.ProductID = (int)DR["ProductID"];
                                if (DR["StyleShapeID"] != DBNull.Value) oPart.StyleShapeID = (int)DR["StyleShapeID"];
                                if (DR["PartExtendedDescription"] != DBNull.Value) oPart.Description = (string)DR["PartExtendedDescription"];
                                if (DR["UnitOfMeasure"] != DBNull.Value) oPart.UnitOfMeasure = (string)DR["UnitOfMeasure"];
                                if (DR["PartListPrice"] != DBNull.Value) oPart.ListPricePerUnit = Convert.ToSingle(DR["PartListPrice"]);
                                if (DR["PartListPriceAdder"] != DBNull.Value) oPart.ListPriceAdder = Convert.ToSingle(DR["PartListPriceAdder"]);
                                if (DR["AvailableDate"] != DBNull.Value) oPart.AvailableDate = (DateTime)DR["AvailableDate"];
                                if (DR["EndMfgDate"] != DBNull.Value) oPart.EndManufactureDate = (DateTime)DR["EndMfgDate"];
                                if (DR["ObsoleteDate"] != DBNull.Value) oPart.ObsoleteDate = (DateTime)DR["ObsoleteDate"];
                                if (DR["CutLengthAvailable"] != DBNull.Value) oPart.AllowsCutLength = (bool)DR["CutLengthAvailable"];
                                if (DR["Configurable"] != DBNull.Value) oPart.Configurable = (bool)DR["Configurable"];
                                if (DR["DrawingImageSVG"] != DBNull.Value) oPart.ImageFileNameSVG = (string)DR["DrawingImageSVG"];
                                if (DR["DrawingImagePNG"] != DBNull.Value) oPart.ImageFileNamePNG = (string)DR["DrawingImagePNG"];
                                if (info.HasSchema(PartSchemaVersion.TokensAndTags))
                                {
                                    // The first token found in the order style/shape, product,
                                    // catalog, brand is used. For example, a part whose product
                                    // and brand both have tokens takes the product's.
                                    if (DR["SToken"] != DBNull.Value) oPart.TokenID = (int)DR["SToken"];
                                    else if (DR["PToken"] != DBNull.Value) oPart.TokenID = (int)DR["PToken"];
                                    else if (DR["CToken"] != DBNull.Value) oPart.TokenID = (int)DR["CToken"];
                                    else if (DR["BToken"] != DBNull.Value) oPart.TokenID = (int)DR["BToken"];
                                }
                                if(info.HasSchema(PartSchemaVersion.StockUnitColumns))
                                {
                                    if (DR["DXFFileName"] != DBNull.Value) oPart.StockUnitDXFImage = (string)DR["DXFFileName"];
                                    if (DR["PPXFileName"] != DBNull.Value) oPart.StockUnitPPXName = (string)DR["PPXFileName"];
                                }
                                if(info.HasSchema(PartSchemaVersion.DiscountName) && DR["DiscountName"] != DBNull.Value)
                                {
                                    oPart.DiscountName = (string)DR["DiscountName"];
                                }
                                if (info.HasSchema(PartSchemaVersion.CutLengthUnit))
                                {
                                    if (DR["CutLengthUnitOfMeasure"] != DBNull.Value)
                                    {
                                        oPart.CutLengthUnitOfMeasure = DR["CutLengthUnitOfMeasure"].ToString();
                                    }
                                    if (DR["PricingUnitOfMeasureSource"] != DBNull.Value)
                                    {
                                        // The column holds a small integer that is converted to a
                                        // byte and then cast to the unit-of-measure source enum.
                                        oPart.PricingUnitOfMeasureSource = (PartUnitOfMeasureSource)Convert.ToByte(DR["PricingUnitOfMeasureSource"]);
                                    }
                                    if (DR["StockLength"] != DBNull.Value)
                                    {
                                        oPart.StockLength = Convert.ToSingle(DR["StockLength"]);
                                    }
                                }
                                if (info.HasSchema(PartSchemaVersion.LeadTime))
                                {
                                    if (DR["LeadTime"] != DBNull.Value)
                                    {
                                        oPart.LeadTime = (int)DR["LeadTime"];
                                    }
                                }
                                if (info.HasSchema(PartSchemaVersion.ReplacementItemMasterCode))
                                {
                                    if (DR["ReplacementItemMasterCode"] != DBNull.Value)
                                    {
                                        oPart.ReplacementItemMasterCode = Convert.ToString(DR["ReplacementItemMasterCode"]);
                                    }
                                }
                                if (info.HasSchema(PartSchemaVersion.DiscountCodeName))
                                {
                                    if (DR["DiscountCodeName"] != DBNull.Value)
                                    {
                                        oPart.DiscountCodeName = Convert.ToString(DR["DiscountCodeName"]);
                                    }
                                }
                                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                                {
                                    if (DR["IntegrationID"] != DBNull.Value)
                                    {
                                        oPart.IntegrationID = Convert.ToString(DR["IntegrationID"]);
                                    }
                                    // Without a client ID the SELECT forces Stock to false, so on
                                    // files with this schema every part comes out as NonStock.
                                    if (DR["Stock"] != DBNull.Value)
                                    {
                                        if (Convert.ToBoolean(DR["Stock"]))
                                        {
                                            oPart.PartType = PartType.Stock;
                                        }
                                        else
                                        {
                                            oPart.PartType = PartType.NonStock;
                                        }
                                    }
                                }
                                if (info.HasSchema(PartSchemaVersion.PKBrandsToBrands) && DR["PKBrandID"] != DBNull.Value)
                                {
                                    oPart.PKBrandID = Convert.ToInt32(DR["PKBrandID"]);

                                    // The backend name is filled only when the PK brand ID is
                                    // positive and found in the brand list; otherwise PKBrandName
                                    // keeps its default.
                                    if (oPart.PKBrandID > 0 && m_oBrands != null && m_oBrands.Count > 0)
                                    {
                                        foreach (Brand oBrand in m_oBrands)
                                        {
                                            if (oBrand.BrandID == oPart.PKBrandID)
                                            {
                                                oPart.PKBrandName = oBrand.BackendName;
                                                break;
                                            }
                                        }
                                    }
                                }
                                if (info.HasSchema(PartSchemaVersion.FractionalQuantityAvailable))
                                {
                                    if (DR["FractionalQuantityAvailable"] != DBNull.Value)                                    
                                        oPart.AllowsFractionalQuantity = (bool)DR["FractionalQuantityAvailable"];                                    
                                }

                                // Tree loading runs two more lookups for every row returned, which
                                // is why GetAllParts turns it off.
                                if (loadTree)
                                {
                                    // Tree positions are read from the database the part came
                                    // from.
                                    List<ListTreeParent> position = GetPartTreePosition(oPart.PartID, info.AdditionalDatabaseID);
                                    List<PartTreeNode> allTreeNodes = GetAllTreeNodes(info.AdditionalDatabaseID);
                                    DataAccessCommon.BuildPartParentTreeNodes(oPart, position, allTreeNodes);
                                }

                                oReturn.Add(oPart);

                                // This leaves only the row loop for the current file. Other
                                // matching files are still queried, and GetPart then keeps the
                                // first element.
                                if (singlePart)
                                    break;
                            }
                        }
                    }
                }
            }
            return oReturn;
        }

        /// <summary>
        /// Does the work of getting part information
        /// </summary>
        /// <param name="Where">Where clause for SQL</param>
        /// <returns>Part</returns>
        private Part GetPart(string Where, int AdditionalDatabaseID)
        {
            // Asks for one part from the given database, with no client filter and non-stock items
            // allowed. The result is null when nothing matches.
            List<Part> parts = GetPartList(Where, AdditionalDatabaseID, null, true, true, true);
            if(parts.Count > 0)
            {
                return parts[0];
            }
            return null;
        }

        #endregion

        #region Part Searching

        /// <summary>
        /// Search the database for parts that match search options
        /// </summary>
        /// <param name="options">Options for the search</param>
        /// <returns>List of parts that match</returns>
        public PartSearchResults ExtendedSearch(PartSearchOptions options)
        {
            // Runs the option-driven search against every file and appends the rows. Each file's
            // rows are sorted by brand, catalog, product and style/shape, but the rows are not
            // sorted again across files.
            PartSearchResults searchResults = new PartSearchResults();

            Dictionary<string, object> ClientGroupSearchTermList = null;
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                string SQL = @"SELECT Parts.ID, Parts.PartNumber, Parts.PartExtendedDescription, Brands.BrandName, Catalogs.CatalogName, " +
                             @"Products.ProductName, StylesShapes.StyleShapeName, Parts.AvailableDate, Parts.EndMfgDate, Parts.ObsoleteDate";

                // With a client, Stock comes from a subquery that finds a non-stock-excluded link
                // for that client. That subquery yields NULL when no link exists.
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                {
                    if(options.ClientID.HasValue)
                    {
                        SQL += ", (SELECT TOP 1 IIF(ClientID IS NOT NULL, true, false) FROM PartsToClients WHERE ClientID =  @ClientID AND (PartType IS NULL OR NOT(PartType = @NonStockPartType)) AND PartID = Parts.ID) AS Stock";
                    }
                    else if(!options.ClientID.HasValue)
                    {
                        SQL += ", false AS Stock ";
                    }
                }
                else
                {
                    // Files older than PartTreeFiltering have no client links, so every part is
                    // reported as stock.
                    SQL += ", true AS Stock ";
                }


                string FromBase = @" FROM ((((Parts LEFT JOIN Brands ON Parts.BrandID = Brands.ID) " + 
                                  @" LEFT JOIN Catalogs ON Parts.CatalogID = Catalogs.ID) " + 
                                  @"LEFT JOIN Products ON Parts.ProductID = Products.ID) " + 
                                  @" LEFT JOIN StylesShapes ON Parts.StyleShapeID = StylesShapes.ID) ";
                // The 1=1 lets every later fragment start with AND, whether or not any filter is
                // added.
                string WhereBase = " WHERE 1=1 ";

                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                {
                    // Stock keeps only parts the client links with a PartType that is not the
                    // non-stock type. With no client ID no stock filter is added, whatever
                    // StockOption says.
                    if( options.ClientID.HasValue && options.StockOption == StockItemSearchOption.Stock)
                    {
                        WhereBase += " AND (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = @ClientID AND (PartType IS NULL OR NOT(PartType = @NonStockPartType)))) ";
                    }
                    else if(options.ClientID.HasValue && options.StockOption == StockItemSearchOption.NonStock)
                    { 
                        // NonStock: parts the client links as non-stock, or, when a master
                        // client exists, parts the master links that the client has no link to at
                        // all.
                        WhereBase += " AND (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = @ClientID AND PartType = @NonStockPartType)" ;
                        //if we have a master client, append the part id result from that client
                        if(MasterClientID != Guid.Empty)
                        {
                            WhereBase += " OR ((Parts.ID IN (SELECT PartID FROM PartsToClients WHERE (ClientID = '" + MasterClientID.ToString() + "' )))";
                            WhereBase += " AND (Parts.ID NOT IN (SELECT PartID FROM PartsToClients WHERE (ClientID = @ClientID ))))";
                        }
                        WhereBase += " ) ";
                    }
                    else if(options.ClientID.HasValue && options.StockOption == StockItemSearchOption.Both)
                    {
                        WhereBase += " AND (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = @ClientID) ";
                        //if we have a master client, append the part id result from that client, else append nothing in this case
                        if(MasterClientID != Guid.Empty)
                        {
                            WhereBase += " OR (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = '" + MasterClientID.ToString() + "' )) ";
                        }
                        WhereBase += ")" ;
                    }
                }
                
                // Adds the option conditions and returns, through the out argument, the named
                // values those conditions need as parameters.
                string Where = WhereBase + DataAccessCommon.BuildPartSearchOptionsWhereClause(options, out ClientGroupSearchTermList);

                string order = " ORDER BY Brands.BrandName, Catalogs.CatalogName, Products.ProductName, StylesShapes.StyleShapeName";

                StringBuilder OuterWhere = DataAccessCommon.GetBasePartSearchWhereClause(_partsOnlyDealer, _tokenID,
                    m_AppConfig.UseTokenFiltering, m_sSecurityRestrictionForSearch,
                    m_sBrandRestrictionForSearch, info);

                using (OleDbConnection colCon = new OleDbConnection(info.DatabaseConnectionString))
                {
                    colCon.Open();
                    // The final text is the columns, joins, client and option conditions, the
                    // shared base filter, and then the ORDER BY.
                    using (OleDbCommand comTemp = new OleDbCommand(SQL + FromBase + Where + OuterWhere.ToString() + order, colCon))
                    {
                        if(info.HasSchema(PartSchemaVersion.PartTreeFiltering) && options.ClientID.HasValue)
                        {
                            comTemp.Parameters.AddWithValue("@ClientID", options.ClientID.Value.ToString());

                            // @NonStockPartType is added only when the text actually uses it. The
                            // NonStock and Both branches can build text with just @ClientID.
                            if (comTemp.CommandText.Contains("@NonStockPartType"))
                            {
                                comTemp.Parameters.AddWithValue("@NonStockPartType", m_AppConfig.NonStockPartType);
                            }
                        }


                        // The term list is reassigned on every pass of the file loop, so each
                        // command receives the parameters built for its own WHERE text.
                        foreach (KeyValuePair<string, object> t in ClientGroupSearchTermList)
                            comTemp.Parameters.AddWithValue(t.Key, t.Value);

                        using (OleDbDataReader DR = comTemp.ExecuteReader())
                        {
                            while (DR.Read())
                            {
                                searchResults.Add(DataAccessCommon.LoadPartSearchData(DR, info.AdditionalDatabaseID));
                            }
                        }
                    }
                }
            }
            return searchResults;
        }

        #endregion

        #region Tree

        /// <summary>
        /// Get the Tree hierarchy
        /// </summary>
        /// <returns>Hierarchial List of TreeNodes</returns>
        public List<PartTreeNode> GetAllTreeNodes(int AdditionalDatabaseID)
        {
            // Builds the tree for one database ID through the shared full-tree builder, then
            // flattens spacer nodes before returning it.
            List<PartTreeNode> oReturn = DataAccessCommon.GetFullTree(m_oPKBrandIdToConnection.Values, m_sBrandRestriction, _tokenID, m_AppConfig.UseTokenFiltering, m_sSecurityRestrictionForTree, _partsOnlyDealer, false, false, AdditionalDatabaseID);
            DataAccessCommon.FlattenSpacerNodes(oReturn);
            return oReturn;
        }

        public List<PartTreeNode> GetTreeRootNodes()
        {
            List<PartTreeNode> nodes = new List<PartTreeNode>();
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                // Image, tooltip and question columns are selected only when the file has the
                // TreeImages schema.
                string SQL = info.HasSchema(PartSchemaVersion.TreeImages) ? "SELECT ID, Label, ParentID, ImageLocation, ImageToolTip, QuestionName FROM Tree WHERE ParentID = 0" : "SELECT ID, Label, ParentID FROM Tree WHERE ParentID = 0";
                
                // Only root rows (ParentID 0) whose Status is false are kept.
                SQL += " AND Status = false";

                if (_partsOnlyDealer)
                {
                    SQL += " AND AvailableForPartsOnlyDealer = true";
                }

                if (m_AppConfig.UseTokenFiltering && info.HasSchema(PartSchemaVersion.TokensAndTags))
                {
                    SQL += DataAccessCommon.TokenRestrictionForTree(_tokenID);
                }
                // The security and brand fragments are appended as-is; each is expected to begin
                // with its own AND or to be empty.
                SQL += m_sSecurityRestrictionForTree;
                SQL += m_sBrandRestriction;
                // Filter by PartClientGroup
                string PartClientGroupingRestriction = "";
                if (info.HasSchema(PartSchemaVersion.PartClientGroups))
                {
                    // Fills the file's brand exclusions for client grouping before they are read
                    // just below.
                    DataAccessCommon.LoadBrandsExcludedByClientGroup(info);

                    if (info.BrandExclusionsForClientGrouping != null && info.BrandExclusionsForClientGrouping.Count > 0)
                    {
                        // For example, exclusions {3, 7} add "AND ID IN (SELECT TreeID FROM Brands
                        // WHERE ID NOT IN (3,7))", which drops the roots of those brands.
                        PartClientGroupingRestriction = " AND ID IN (SELECT TreeID FROM Brands WHERE ID NOT IN (" + string.Join(",", info.BrandExclusionsForClientGrouping) + "))";
                    }
                }
                SQL += PartClientGroupingRestriction;
                SQL += " ORDER BY Label";

                nodes.AddRange(DataAccessCommon.QueryTreeNodes(SQL, info));
            }

            return nodes;
        }

        public List<PartTreeNode> GetFullTree()
        {
            // Covers all files, since null is passed as the database ID, and, unlike
            // GetAllTreeNodes, does not flatten spacer nodes.
            return DataAccessCommon.GetFullTree(m_oPKBrandIdToConnection.Values, m_sBrandRestriction, _tokenID, m_AppConfig.UseTokenFiltering, m_sSecurityRestrictionForTree, _partsOnlyDealer, true, true, null);
        }

        public List<Part> GetAllParts()
        {
            // 1=1 matches every row the base filter allows. Tree loading is off, so no extra
            // lookups run per part.
            return GetPartList("1=1", null, null, false, false, true);
        }

        /// <summary>
        /// Get the product group for a given tree node
        /// </summary>
        /// <param name="TreeID">The tree node id</param>
        /// <returns></returns>
        public List<string> GetProductGroups(int TreeID)
        {
            List<string> oReturn = new List<string>();

            // The tree ID is passed as a parameter. Names are gathered from every file, and
            // duplicates are kept.
            string SQLtemp = @"Select Name from ProductGroupsToPartTree where TreeID = @TreeID";

            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                using (OleDbConnection colCon = new OleDbConnection(info.DatabaseConnectionString))
                {
                    colCon.Open();
                    using (OleDbCommand comTemp = new OleDbCommand(SQLtemp, colCon))
                    {
                        comTemp.Parameters.AddWithValue("@TreeID", TreeID);
                        using (OleDbDataReader DR = comTemp.ExecuteReader())
                        {
                            while (DR.Read())
                            {
                                if (DR["Name"] != DBNull.Value)
                                {
                                    string productGroupString = DR["Name"].ToString();
                                    oReturn.Add(productGroupString);
                                }
                            }
                        }
                    }
                }
            }
            return oReturn;
        }

        public List<PartTreeNode> GetTreeChildren(PartTreeNode parent)
        {
            List<PartTreeNode> oReturn = new List<PartTreeNode>();
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                // Children are read only from the file the parent came from, matched on
                // AdditionalDatabaseID.
                if (info.AdditionalDatabaseID != parent.AdditionalDatabaseID)
                {
                    continue;
                }

                string SQL = info.HasSchema(PartSchemaVersion.TreeImages) ? "SELECT ID, Label, ParentID, ImageLocation, ImageToolTip, QuestionName FROM Tree WHERE " : "SELECT ID, Label, ParentID FROM Tree WHERE ";
                SQL += DataAccessCommon.ParentRestrictionForTree(parent);
                SQL += " AND Status = false";
                if (_partsOnlyDealer)
                {
                    SQL += " AND AvailableForPartsOnlyDealer = true";
                }
                if (m_AppConfig.UseTokenFiltering && info.HasSchema(PartSchemaVersion.TokensAndTags))
                {
                    SQL += DataAccessCommon.TokenRestrictionForTree(_tokenID);
                }
                SQL += m_sSecurityRestrictionForTree;
                // The type fragment is non-empty only for ElectricalComponent behavior. The brand
                // fragment is not applied at this level.
                SQL += m_sTypeRestriction;
                // Sorting by Type first groups nodes of the same type before the alphabetical
                // order.
                SQL += " ORDER BY Type, Label";

                oReturn.AddRange(DataAccessCommon.QueryTreeNodes(SQL, info));
            }

            return oReturn;
        }

        public List<PartTreeNode> GetSpacerChildren(PartTreeNode parent)
        {
            List<PartTreeNode> oReturn = new List<PartTreeNode>();
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != parent.AdditionalDatabaseID)
                {
                    continue;
                }

                string SQL = info.HasSchema(PartSchemaVersion.TreeImages) ? "SELECT ID, Label, ParentID, ImageLocation, ImageToolTip, QuestionName FROM Tree WHERE " : "SELECT ID, Label, ParentID FROM Tree WHERE ";
                SQL += DataAccessCommon.ParentRestrictionForTree(parent);
                SQL += " AND Status = false";
                if (_partsOnlyDealer)
                {
                    SQL += " AND AvailableForPartsOnlyDealer = true";
                }
                if (m_AppConfig.UseTokenFiltering && info.HasSchema(PartSchemaVersion.TokensAndTags))
                {
                    SQL += DataAccessCommon.TokenRestrictionForTree(_tokenID);
                }
                SQL += m_sSecurityRestrictionForTree;
                // Restricts the result to nodes of Type 0, in place of the type fragment used by
                // GetTreeChildren.
                SQL += " AND Type=0";
                SQL += " ORDER BY Label";

                oReturn.AddRange(DataAccessCommon.QueryTreeNodes(SQL, info));
            }
            return oReturn;
        }

        public List<PartTreeNode> GetChildParts(PartTreeNode parent)
        {
            // Part nodes have no children, so an empty list is returned without touching any file.
            if (parent.Type == PartTreeNodeType.Part)
                return new List<PartTreeNode>(0);

            // Stock is always NULL in this overload, because no client is involved.
            string sql = @"SELECT Parts.ID, Parts.PartNumber, Parts.PartExtendedDescription, Parts.ObsoleteDate, NULL AS Stock ";
            sql += " FROM Tree2Parts INNER JOIN Parts on Tree2Parts.PartID = Parts.ID WHERE ";
            sql += DataAccessCommon.ParentRestrictionForParts(parent);
            sql += " AND Parts.PartStatus = false";

            if (_partsOnlyDealer)
            {
                sql += " AND Parts.AvailableForPartsOnlyDealer = true";
            }

            // Keeps parts already available (AvailableDate before today or unset) and not yet
            // obsolete (ObsoleteDate after today or unset), using Jet's DATE().
            sql += " AND (AvailableDate < DATE() or AvailableDate is null) AND (ObsoleteDate > DATE() or ObsoleteDate is null)";
            sql += " ORDER BY Parts.PartExtendedDescription ASC";
            List<PartTreeNode> returnNodes = new List<PartTreeNode>();
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != parent.AdditionalDatabaseID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand(sql, connection))
                    {
                        command.CommandType = CommandType.Text;
                        using (OleDbDataReader reader = command.ExecuteReader())
                        {
                            if (reader.HasRows)
                            {
                                foreach (PartTreeNode node in DataAccessCommon.ReadPartNodes(reader, info.AdditionalDatabaseID))
                                {
                                    // Contains relies on PartTreeNode's equality, so rows treated
                                    // as equal are added only once.
                                    if (!returnNodes.Contains(node))
                                        returnNodes.Add(node);
                                }
                            }
                        }
                    }
                }
            }
            return returnNodes;
        }

        /// <summary>
        /// Client-aware variant. On files with PartTreeFiltering, only parts linked to the client
        /// (or, if allowed, to the master client) appear, and Stock reflects the client's own
        /// links.
        /// </summary>
        public List<PartTreeNode> GetChildParts(PartTreeNode parent, Guid clientID, bool showNonStockItems)
        {
            if (parent.Type == PartTreeNodeType.Part)
                return new List<PartTreeNode>(0);

            List<PartTreeNode> returnNodes = new List<PartTreeNode>();
            foreach (var info in m_oPKBrandIdToConnection.Values)
            {
                StringBuilder sql = new StringBuilder();
                sql.AppendLine(@"SELECT Parts.ID, Parts.PartNumber ");
                sql.AppendLine(@"       , Parts.PartExtendedDescription ");
                sql.AppendLine(@"       , Parts.ObsoleteDate ");
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                {
                    if (showNonStockItems)
                    {
                        // Yields 1 when the client has a link that is not non-stock. When no such
                        // row exists the subquery returns nothing, so Stock becomes NULL.
                        sql.AppendLine(@"       , (SELECT TOP 1 IIF(ClientID IS NOT NULL, 1, 0) FROM PartsToClients WHERE ClientID = @ClientID AND (PartType IS NULL OR NOT(PartType = @NonStockPartType)) AND PartID = ID) AS Stock ");
                    }
                    else
                    {
                        sql.AppendLine(@"       , 1 AS Stock ");
                    }
                }
                else
                {
                    sql.AppendLine(@"       , NULL AS Stock ");
                }

                sql.AppendLine(@"FROM   Tree2Parts ");
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                {
                    // The inner join on PartsToClients drops every part that has no client link at
                    // all, before the client filter is applied.
                    sql.AppendLine(@"       INNER JOIN (Parts ");
                    sql.AppendLine(@"              INNER JOIN PartsToClients ON Parts.ID = PartsToClients.PartID) ON Tree2Parts.PartID = Parts.ID ");
                }
                else
                {
                    sql.AppendLine(@"       INNER JOIN Parts ON Tree2Parts.PartID = Parts.ID");
                }
                sql.AppendLine(@"WHERE ");
                sql.AppendLine(DataAccessCommon.ParentRestrictionForParts(parent));
                sql.AppendLine(@"AND Parts.PartStatus = false");

                if (_partsOnlyDealer)
                {
                    sql.AppendLine(@"AND Parts.AvailableForPartsOnlyDealer = true");
                }

                // There are three cases. Without non-stock items, only the client's links whose
                // PartType is not non-stock are kept. With them and a master client, links of
                // either client are kept. Otherwise only the client's links are kept.
                if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                {
                    sql.AppendLine(" AND (PartsToClients.ClientID = @ClientID ");
                    if (!showNonStockItems)
                    {
                        sql.AppendLine(" ) AND (PartType IS NULL OR NOT(PartType = @NonStockPartType))");
                    }
                    else if (MasterClientID != Guid.Empty)
                    {
                        sql.AppendLine(" OR PartsToClients.ClientID = '" + MasterClientID.ToString() + "' )");
                    }
                    else
                    {
                        sql.AppendLine(" ) ");
                    }
                }

                sql.AppendLine(" AND (AvailableDate < DATE() or AvailableDate is null) AND (ObsoleteDate > DATE() or ObsoleteDate is null)");
                sql.AppendLine(@"ORDER BY Parts.PartExtendedDescription ASC");

                // The database ID is checked after the text is built, so files that belong to
                // other databases are skipped before any connection is opened.
                if (info.AdditionalDatabaseID != parent.AdditionalDatabaseID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand(sql.ToString(), connection))
                    {
                        if (info.HasSchema(PartSchemaVersion.PartTreeFiltering))
                        {
                            command.Parameters.AddWithValue("@ClientID", clientID.ToString());

                            if (command.CommandText.Contains("@NonStockPartType"))
                            {
                                command.Parameters.AddWithValue("@NonStockPartType", m_AppConfig.NonStockPartType);
                            }
                        }

                        command.CommandType = CommandType.Text;
                        using (OleDbDataReader reader = command.ExecuteReader())
                        {
                            if (reader.HasRows)
                            {
                                foreach (PartTreeNode node in DataAccessCommon.ReadPartNodes(reader, info.AdditionalDatabaseID))
                                {
                                    // When both the client and the master link a part, the join
                                    // returns it twice, and this check keeps one copy.
                                    if (!returnNodes.Contains(node))
                                        returnNodes.Add(node);
                                }
                            }
                        }
                    }
                }
            }
            return returnNodes;
        }

        /// <summary>
        /// Get the hierarchy of tree ids that relate to a part
        /// </summary>
        /// <param name="PartID">the ID of the part to find</param>
        /// <returns>List of ints representing ids</returns>
        public List<ListTreeParent> GetPartTreePosition(int PartID, int AdditionalID)
        {
            // Only tree nodes whose Status is false count. Ordering by Tree.Type decides which
            // placement ExecuteScalar returns when a part sits under several nodes.
            string sql = "SELECT TreeID FROM Tree2Parts LEFT JOIN Tree ON Tree.ID = Tree2Parts.TreeID WHERE PartID = " + PartID.ToString();
            sql += " AND Tree.Status = false ORDER BY Tree.Type";
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != AdditionalID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand(sql, connection))
                    {
                        command.CommandType = CommandType.Text;
                        object result = command.ExecuteScalar();
                        // The result is null when no matching file has a placement for the part or
                        // the stored TreeID is below 1.
                        if (result != null && result != DBNull.Value)
                        {
                            int treeID = (int)result;

                            if (treeID >= 1)
                            {
                                // The same command is passed on and reused with new text for each
                                // parent lookup, so the list comes back ordered from the root down
                                // to the node.
                                return this.GetTreeNodeHierarchy(treeID, command, AdditionalID, true);
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Maps a window set or window tree ID to a part tree node in the PK brand's file. Both
        /// strings must be non-null, because their Length is read. The result is null when the PK
        /// brand has no file or neither ID maps to a node.
        /// </summary>
        public List<ListTreeParent> GetMappedTreePosition(string WindowTreeID, string WindowSetID, int PKBrandID, bool LoadParentHierarchy)
        {
            object oResult;
            int iTreeNode = -1;
            PartsDatabaseInfo oInfo;
            m_oPKBrandIdToConnection.TryGetValue(PKBrandID, out oInfo);
            List<ListTreeParent> oReturn = null;

            if (oInfo != null)
            {
                OleDbConnection oCon = new OleDbConnection(oInfo.DatabaseConnectionString);
                try
                {
                    oCon.Open();

                    // First test PartConfiguratorWindowSetID
                    int windowSetID;
                    // The window set ID is tried first; an empty or non-numeric string skips this
                    // lookup.
                    if (WindowSetID.Length != 0 && int.TryParse(WindowSetID, out windowSetID))
                    {
                        using (OleDbCommand oCommand = new OleDbCommand())
                        {
                            oCommand.Connection = oCon;
                            oCommand.CommandType = CommandType.Text;
                            oCommand.CommandText = @"SELECT PartTreeID FROM WindowSetsToPartTree" + @" WHERE WSID = " + windowSetID.ToString();
                            oResult = oCommand.ExecuteScalar();
                            if (oResult != null && oResult != DBNull.Value)
                                iTreeNode = (int)oResult;
                        }
                    }

                    // if results were not found, try by WindowTreeID
                    int windowTreeID;
                    // The window tree ID is used only when the set lookup found no node of 1 or
                    // above.
                    if (iTreeNode < 1 && WindowTreeID.Length != 0 && int.TryParse(WindowTreeID, out windowTreeID))
                    {
                        using (OleDbCommand oCommand = new OleDbCommand())
                        {
                            oCommand.Connection = oCon;
                            oCommand.CommandType = CommandType.Text;
                            oCommand.CommandText = @"SELECT PartTreeID FROM WindowTreeToPartTree" + @" WHERE WindowTreeID = " + windowTreeID.ToString();
                            oResult = oCommand.ExecuteScalar();
                            if (oResult != null && oResult != DBNull.Value)
                                iTreeNode = (int)oResult;
                        }
                    }

                    if (iTreeNode >= 1)
                    {
                        using (OleDbCommand command = new OleDbCommand())
                        {
                            command.Connection = oCon;
                            command.CommandType = CommandType.Text;
                            oReturn = this.GetTreeNodeHierarchy(iTreeNode, command, oInfo.AdditionalDatabaseID, LoadParentHierarchy);
                        }
                    }
                }
                finally
                {
                    // The connection is disposed even when a query throws, because it is not
                    // opened in a using block.
                    if (oCon != null)
                    {
                        oCon.Dispose();
                    }
                }
            }

            return oReturn;
        }

        /// <summary>
        /// Gets hierarchy of tree nodes from lowest to highest
        /// </summary>
        /// <param name="treeID">Node to search for</param>
        /// <param name="command">OleDbCommand to use for retrieval</param>
        /// <param name="additionalDBId">Database ID</param>
        /// <param name="LoadParentHierarchy">Whether or not to load the parent nodes as well</param>
        /// <returns>Tree nodes in hierarchy</returns>
        private List<ListTreeParent> GetTreeNodeHierarchy(int treeID, OleDbCommand command, int additionalDBId, bool LoadParentHierarchy)
        {
            List<ListTreeParent> oReturn = new List<ListTreeParent>();
            string sql;

            // Walks up ParentID values until one is below 1 or missing. For example, node 42 with
            // parent 17, whose parent is 0, collects [42, 17], which is reversed to [17, 42].
            // Without parent loading the list is just [42]. The ParentID chain must end below 1,
            // or this loop does not stop.
            while (treeID >= 1)
            {
                oReturn.Add(new ListTreeParent(treeID, additionalDBId));
                if (LoadParentHierarchy)
                {
                    sql = "SELECT ParentID FROM Tree WHERE ID = " + treeID.ToString();
                    // This overwrites the text of the caller's command, which is reused here
                    // instead of creating a new one.
                    command.CommandText = sql;
                    object id = command.ExecuteScalar();
                    if (id != null && id != DBNull.Value)
                    {
                        treeID = Convert.ToInt32(id);
                    }
                    else
                    {
                        treeID = -1; // End Loop
                    }
                }
                else
                {
                    treeID = -1; // End Loop
                }
            }

            if (LoadParentHierarchy)
            {
                oReturn.Reverse(); // Put this in the right order (top down instead of bottom up)
            }

            return oReturn;
        }
        #endregion

        #region Metadata Helpers

        /// <summary>
        /// The first matching file that returns a non-empty list wins. When none does, the result
        /// is an empty list, never null. The product, catalog and brand variants below follow the
        /// same rule.
        /// </summary>
        public List<int> GetStyleWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != AdditionalDatabaseID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand())
                    {
                        command.Connection = connection;
                        command.CommandType = CommandType.Text;
                        List<int> resultIDs = DataAccessCommon.GetStyleWindowTreeIDs(ID, command);
                        if (resultIDs != null && resultIDs.Count > 0)
                        {
                            return resultIDs;
                        }
                    }
                }
            }

            return new List<int>();
        }
        /// <summary>
        /// Same search as GetStyleWindowTreeIDs, using the product lookup in DataAccessCommon.
        /// </summary>
        public List<int> GetProductWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != AdditionalDatabaseID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand())
                    {
                        command.Connection = connection;
                        command.CommandType = CommandType.Text;
                        List<int> resultIDs = DataAccessCommon.GetProductWindowTreeIDs(ID, command);
                        if (resultIDs != null && resultIDs.Count > 0)
                        {
                            return resultIDs;
                        }
                    }
                }
            }

            return new List<int>();
        }

        /// <summary>
        /// Same search as GetStyleWindowTreeIDs, using the catalog lookup in DataAccessCommon.
        /// </summary>
        public List<int> GetCatalogWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != AdditionalDatabaseID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand())
                    {
                        command.Connection = connection;
                        command.CommandType = CommandType.Text;
                        List<int> resultIDs = DataAccessCommon.GetCatalogWindowTreeIDs(ID, command);
                        if (resultIDs != null && resultIDs.Count > 0)
                        {
                            return resultIDs;
                        }
                    }
                }
            }

            return new List<int>();
        }

        /// <summary>
        /// Same search as GetStyleWindowTreeIDs, using the brand lookup in DataAccessCommon.
        /// </summary>
        public List<int> GetBrandWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.AdditionalDatabaseID != AdditionalDatabaseID)
                {
                    continue;
                }

                using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                {
                    connection.Open();
                    using (OleDbCommand command = new OleDbCommand())
                    {
                        command.Connection = connection;
                        command.CommandType = CommandType.Text;
                        List<int> resultIDs = DataAccessCommon.GetBrandWindowTreeIDs(ID, command);
                        if (resultIDs != null && resultIDs.Count > 0)
                        {
                            return resultIDs;
                        }
                    }
                }
            }

            return new List<int>();
        }

        /// <summary>
        /// Get the ID of a token based on its name
        /// </summary>
        /// <param name="Name">Name of the token</param>
        /// <returns>The ID of the token</returns>
        public int GetTokenNodeID(string Name)
        {
            // Returns 0 when no file with the TokensAndTags schema and database ID 0 has the name.
            // Initialize stores the result in _tokenID, which drives token filtering.
            int token = 0;
            string SQL = "SELECT ID FROM TokenNodes WHERE Name = '" + EscapeSqlText(Name) + "'";

            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.HasSchema(PartSchemaVersion.TokensAndTags) && info.AdditionalDatabaseID == 0) // Only from connection 0! Using brand2 sub databases will error!
                {
                    using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                    {

                        connection.Open();
                        using (OleDbCommand command = new OleDbCommand(SQL, connection))
                        {
                            command.CommandType = CommandType.Text;
                            object result = command.ExecuteScalar();
                            if (result != null && result != DBNull.Value)
                            {
                                token = (int)result;
                                break; // Found token
                            }
                            // Otherwise, check next connection until there are no connections left
                        }
                    }
                }
            }

            return token;
        }

        /// <summary>
        /// Get the Name of a token based on its ID
        /// </summary>
        /// <param name="ID">ID of the token</param>
        /// <returns>The Name of the token</returns>
        public string GetTokenNodeName(int ID)
        {
            string name = string.Empty;
            // The ID is an integer, so it can be concatenated into the text without escaping. The
            // result is an empty string when no eligible file has the ID.
            string SQL = "SELECT Name from TokenNodes WHERE ID = " + ID;

            foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
            {
                if (info.HasSchema(PartSchemaVersion.TokensAndTags) && info.AdditionalDatabaseID == 0) // Only from connection 0! Using brand2 sub databases will error!
                {
                    using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                    {
                        connection.Open();
                        using (OleDbCommand command = new OleDbCommand(SQL, connection))
                        {
                            command.CommandType = CommandType.Text;
                            object result = command.ExecuteScalar();
                            if (result != null && result != DBNull.Value)
                            {
                                name = (string)result;
                                break; // Found token
                            }
                            // Otherwise, check next connection until there are no connections left
                        }
                    }
                }
            }

            return name;
        }

        /// <summary>
        /// Gets the PKVendorBackendName for the specified Additional Parts DB
        /// </summary>
        public string GetPKVendorBackendNameForAddlDB(int intAdditionalDBID)
        {
            // Always reads the main file under key 0. It returns null when that file predates
            // AdditionalPartsDatabases or the ID has no row.
            PartsDatabaseInfo oInfo = m_oPKBrandIdToConnection[0];
            if (!oInfo.HasSchema(PartSchemaVersion.AdditionalPartsDBs))
                return null;

            string SQL = "SELECT PKVendorBackendName FROM AdditionalPartsDatabases " + @" WHERE ID = " + intAdditionalDBID.ToString();

            using (OleDbConnection connection = new OleDbConnection(oInfo.DatabaseConnectionString))
            {
                connection.Open();
                using (OleDbCommand command = new OleDbCommand(SQL, connection))
                {
                    command.CommandType = CommandType.Text;
                    object oResult = command.ExecuteScalar();
                    if (oResult == null || oResult == DBNull.Value)
                        return null;

                    return oResult.ToString();
                }
            }
        }

        /// <summary>
        /// Gets the AdditionalDataBase for the specified PKVendor 
        /// </summary>
        /// <param name="PKVendorBackendName"></param>
        /// <returns></returns>
        public int GetAdditionalDataBaseID(string PKVendorBackendName)
        {
            // Also reads only the main file, and returns 0 for an old schema or an unknown vendor.
            // Initialize calls it while brand entries are still being added, which is why key 0
            // must be filled first.
            PartsDatabaseInfo oInfo = m_oPKBrandIdToConnection[0];
            if (!oInfo.HasSchema(PartSchemaVersion.AdditionalPartsDBs))
                return 0;

            string SQL = "SELECT ID FROM AdditionalPartsDatabases " + @" WHERE PKVendorBackendName = '" + EscapeSqlText(PKVendorBackendName) + "'";

            using (OleDbConnection connection = new OleDbConnection(oInfo.DatabaseConnectionString))
            {
                connection.Open();
                using (OleDbCommand command = new OleDbCommand(SQL, connection))
                {
                    command.CommandType = CommandType.Text;
                    object oResult = command.ExecuteScalar();
                    if (oResult == null || oResult == DBNull.Value)
                        return 0;

                    return (int)oResult;
                }
            }
        }

        /// <summary>
        /// Returns the AdditionalDatabaseID stored for the PK brand's file, or -1 when brands are
        /// enabled but that PK brand has no file in the map.
        /// </summary>
        public int GetAdditionalDataBaseID(int PKBrandID)
        {
            // If NO brands, or PKBrand is 0, return the main connection! (They'll never encounter the methods that use this)
            if (!_enableBrands || m_oBrands == null || PKBrandID == 0)
                return 0;

            PartsDatabaseInfo oInfo;
            if (this.m_oPKBrandIdToConnection.TryGetValue(PKBrandID, out oInfo))
                return oInfo.AdditionalDatabaseID;

            return -1; // No connection defined
        }

        #endregion

        #region NonStock Discounting

        /// <summary>
        /// Returns true if any file with the part's database ID has a link for this client whose
        /// PartType is not the non-stock type. No link, or only a non-stock one, gives false.
        /// </summary>
        public bool IsPartStockPart(Guid clientID, Part part)
        {
            // The command is created without a connection. Its three parameters are added once and
            // reused, and each file's connection is attached just before it runs.
            using (OleDbCommand oCommand = new OleDbCommand("SELECT TOP 1 1 FROM PartsToClients WHERE ClientID = @ClientID AND PartID = @PartID AND (PartType IS NULL OR NOT(PartType = @NonStockPartType))"))
            {
                oCommand.CommandType = CommandType.Text;
                oCommand.Parameters.AddWithValue("@ClientID", clientID.ToString());
                oCommand.Parameters.AddWithValue("@PartID", part.PartID);
                oCommand.Parameters.AddWithValue("@NonStockPartType", m_AppConfig.NonStockPartType);
                foreach (PartsDatabaseInfo info in m_oPKBrandIdToConnection.Values)
                {
                    if (info.AdditionalDatabaseID != part.AdditionalDatabaseID)
                    {
                        continue;
                    }

                    using (OleDbConnection connection = new OleDbConnection(info.DatabaseConnectionString))
                    {
                        connection.Open();
                        oCommand.Connection = connection;
                        object result = oCommand.ExecuteScalar();
                        if (result != null && result != DBNull.Value)
                        { // Client expert CAN see this part, so its a stock part
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Guid.Empty unless set by the caller. When set, it widens the client filters in
        /// GetPartList, ExtendedSearch and the client overload of GetChildParts to include parts
        /// linked to this master client.
        /// </summary>
        public Guid MasterClientID { get; set; }

        public DiscountInfoList GetDiscounts(int additionalDatabaseId)
        {
            // Delegates to DataAccessCommon, passing every file entry so it can pick the ones for
            // the requested database ID.
            return DataAccessCommon.GetDiscounts(additionalDatabaseId, m_oPKBrandIdToConnection.Values);
        }

        public ClientInfo GetClient(int additionalDatabaseId)
        {
            // Delegates to DataAccessCommon with all file entries, in the same way as
            // GetDiscounts.
            return DataAccessCommon.GetClient(additionalDatabaseId, m_oPKBrandIdToConnection.Values);
        }


        #endregion
    }
}
