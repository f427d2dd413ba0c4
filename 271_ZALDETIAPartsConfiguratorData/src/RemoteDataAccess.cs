using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.PartsConfigurator;

using ZALDETIA.User;

using System.Net.Mail;


using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.PartsConfigurator.Data
{
    public class RemoteDataAccess : IDataAccess
    {
        #region CovertedFromDataAccess

        /// <summary>
        /// We now support connections to multiple Databases.  This dictionary is a cache of the connection strings.
        /// It is keyed by the AdditionalDatabaseID value in the AdditionalPartsDatabase table.  The Additionalparts Database with 
        /// ID=0 of course represents the main Database that was passed in to the Initialize method of the 
        /// DataAccess class
        /// </summary>
        Dictionary<int, PartsDatabaseInfo> m_AdditionalDatabaseIdToConnection;

        #endregion

        private bool m_DebugMode;
        private User.clsUser m_User;
        private PartsAppConfig m_AppConfig;
        private string m_sSecurityRestrictionForTree;
        private string m_sSecurityRestrictionForSearch;
        private string m_sBrandRestriction;
        private string m_sBrandRestrictionForSearch;
        private string m_sTypeRestriction;
        private BrandList m_oBrands;
        private string m_sPartBrandsToInclude;
        private bool m_bEnableBrands;
        private bool _partsOnlyDealer;
        private int _tokenID = 0;

        public RemoteDataAccess()
        {
        }

        public bool DebugMode
        {
            get { return m_DebugMode; }
            set { m_DebugMode = value; }
        }



        public void Initialize(
            string dataBaseLocation,
            bool debugMode,
            User.clsUser user,
            PartsAppConfig appConfig,
            string securityXML,
            int currentPKBrandID,
            BrandList brands,
            bool enableBrands,
            List<int> customAllowedBrandIDs,
            CommonLibrary.ClientInfo client,
            CommonLibrary.DiscountInfoList discounts,
            string tokenName,
            bool vendorPKUsesVendorClients,
            Dictionary<string, CommonLibrary.ConfiguratorInfoByPKVendor> pkVendorConfiguratorInfoByBackendName)
        {
            if (user != null)
            {
                _partsOnlyDealer = UserSecurityParser.ValidateSecurity(user.SecurityXML, "PartsOnlyDealer");
            }

            //Record the property
            this.m_bEnableBrands = enableBrands;

            //Record the property
            m_DebugMode = debugMode;

            //Record the user and appconfig for this data access session
            m_User = user;
            m_AppConfig = appConfig;
            m_sSecurityRestrictionForTree = DataAccessCommon.SecurityRestrictionForTree(securityXML);
            m_sSecurityRestrictionForSearch = DataAccessCommon.SecurityRestrictionForSearch(securityXML);

            PartsDatabaseInfo mainDbInfo = new PartsDatabaseInfo();
            mainDbInfo.DatabaseConnectionString = dataBaseLocation;
            mainDbInfo.SetClientInfoAndDiscounts(client, discounts, vendorPKUsesVendorClients, pkVendorConfiguratorInfoByBackendName);

            const string sQuery = "Select ID, DatabaseName, PKVendorBackendName from AdditionalPartsDatabases";
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(mainDbInfo.DatabaseConnectionString);

            sqlRetryPolicy.ExecuteWithRetry(conn =>
            {
                //record the base to connection id dictionary
                //first add an entry for the main database which has ID = 0
                m_AdditionalDatabaseIdToConnection = new Dictionary<int, PartsDatabaseInfo>();
                // The dictionary is rebuilt inside the retry delegate, so a retried attempt starts
                // empty and Add does not throw on the key 0 that the failed attempt already
                // inserted. The main database is always entry 0, and every other lookup by ID 0
                // relies on this.
                m_AdditionalDatabaseIdToConnection.Add(0, mainDbInfo);

                using (SqlCommand cmd = new SqlCommand(sQuery, conn))
                {
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            //Make the connection string for the additional parts database
                            //by taking the user provided connection string and substituting in the InitialCatalog/Database
                            SqlConnectionStringBuilder additionalDbBuilder = new SqlConnectionStringBuilder(dataBaseLocation);
                            additionalDbBuilder.InitialCatalog = reader.GetString(1);
                            PartsDatabaseInfo info = new PartsDatabaseInfo();
                            info.DatabaseConnectionString = additionalDbBuilder.ToString();

                            //Record the Additional Database ID and the full connection string in a dictionary
                            int iID = Convert.ToInt32(reader["ID"]);
                            info.AdditionalDatabaseID = iID;
                            if (reader["PKVendorBackendName"] != DBNull.Value)
                            {
                                info.PKVendor = Convert.ToString(reader["PKVendorBackendName"]);
                            }
                            // Every additional database gets the same client and discount inputs
                            // as the main one. PKVendor is set first, which may matter to this
                            // call.
                            info.SetClientInfoAndDiscounts(client, discounts, vendorPKUsesVendorClients, pkVendorConfiguratorInfoByBackendName);
                            // Dictionary.Add throws on a duplicate key. A row in
                            // AdditionalPartsDatabases with ID 0, or two rows with the same ID,
                            // makes Initialize fail.
                            m_AdditionalDatabaseIdToConnection.Add(iID, info);
                        }
                    }
                }
            }
            ); //end of SqlRetry            

            //before calculating the brand restriction we need to get a list of the PartBrandIDs that should appear in the tree
            //if there is a PKBrand client, and / or a classic brand client
            //pkBrand user, we can run the normal security restrictions
            bool hasBrand = false;
            List<int> lPartBrandIDs = null;

            //First see if the user is a classic Brand user (i.e. has a specific classic brand assigned to them)
            if (currentPKBrandID > 0)
            {
                hasBrand = true;
                // A classic brand user sees only the part brands mapped to their PK brand,
                // gathered from every database.
                lPartBrandIDs = GetPartBrandIDsForPKBrand(currentPKBrandID);
            }

            // second see if they are a group user 
            if (enableBrands)
            {
                hasBrand = true;
                this.m_oBrands = brands;
                this.m_sPartBrandsToInclude = "";

                //if the there is no Classic brand user then we need all parts with a PKbrand,
                //and ALSO any parts not assigned to a PKBrand.  In a normal DB this state should
                //never exist, (ALL PARTS SHOULD BE ASSIGNED TO A PKBRAND) but we need this to handle the action center
                if (currentPKBrandID <= 0)
                {
                    //create the list of parts not assigned to a PK Brand first
                    lPartBrandIDs = this.GetPartBrandIDsNotAssociatedPKBrand();

                    foreach (Brand b in this.m_oBrands)
                    {
                        List<int> Parts = this.GetPartBrandIDsForPKBrand(b.BrandID);
                        if (Parts != null)
                        {
                            if (Parts.Count > 0)
                            {
                                //add the items to the end of the list IF they are not already in the list
                                foreach (int testPartBrandID in Parts)
                                {
                                    // This keeps each part brand ID once, so the include string
                                    // has no repeats.
                                    if (lPartBrandIDs.Contains(testPartBrandID) == false)
                                    {
                                        lPartBrandIDs.Add(testPartBrandID);
                                    }
                                }
                            }
                        }
                    }
                }

                //now put them all in the string to include
                foreach (int sID in lPartBrandIDs)
                {
                    m_sPartBrandsToInclude += sID.ToString() + ",";
                }
                if (m_sPartBrandsToInclude.Length > 0)
                {
                    // This drops the trailing comma. For example, IDs 3 and 7 give "3,7,", which
                    // becomes "3,7". An empty list leaves "".
                    m_sPartBrandsToInclude = m_sPartBrandsToInclude.Substring(0, m_sPartBrandsToInclude.Length - 1);
                }

            }//if we re using Groups

            // lPartBrandIDs is still null when the user has neither a classic brand nor groups
            // enabled. The search restriction comes back through the out parameter.
            this.m_sBrandRestriction = DataAccessCommon.BrandRestriction(securityXML, !appConfig.ReturnAllBrandsIfNoneSpecifiedInSecurity, hasBrand, lPartBrandIDs, out this.m_sBrandRestrictionForSearch, customAllowedBrandIDs);
           

            m_sTypeRestriction = "";
            // The type restriction applies only in ActionCenter mode and is used only by
            // GetTreeChildren.
            if (appConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.ActionCenter)
            {
                m_sTypeRestriction = DataAccessCommon.TypeRestriction();
            }

            if (!string.IsNullOrWhiteSpace(tokenName))
            {
                // This must run after the database dictionary is filled, because it searches every
                // database. It stays 0 when the name is not found.
                this._tokenID = this.GetTokenNodeID(tokenName);                
            }
        }

        /// <summary>
        /// The part brand IDs mapped to a PK brand, concatenated across all databases in dictionary
        /// order. IDs from different databases are not deduplicated.
        /// </summary>
        public List<int> GetPartBrandIDsForPKBrand(int iPkBrandID)
        {
            List<int> lPartBrandIDs = new List<int>();
            //call the backend proc
            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {
                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand selectCommand = new SqlCommand("GetPartBrandIDsForPKBrand", conn))
                    {
                        selectCommand.CommandType = CommandType.StoredProcedure;
                        selectCommand.Parameters.AddWithValue("@PKBrandID", iPkBrandID);

                        using (SqlDataReader reader = selectCommand.ExecuteReader())
                        {
                            // The IDs are collected in a list local to this attempt and appended
                            // to the outer list only after the reader has finished. A retried
                            // attempt therefore never doubles rows that a failed attempt had
                            // already read.
                            List<int> ids = new List<int>();

                            while (reader.Read())
                            {
                                ids.Add(Convert.ToInt32(reader["ID"]));
                            }

                            reader.Close();

                            lPartBrandIDs.AddRange(ids);
                        }
                    }
                }
                ); //end of SqlRetry     

            }

            return lPartBrandIDs;
        }

        public int GetPKBrandID(int iPartBrandID,int iAdditionalID)
        {
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[iAdditionalID].DatabaseConnectionString);
            return sqlRetryPolicy.ExecuteWithRetry<int>(conn =>
            {
                // A part brand with no PK brand mapping returns 0.
                int rc = 0; // i.e. no match
                using (SqlCommand selectCommand = new SqlCommand("GetPKBrandID", conn))
                {
                    selectCommand.CommandType = CommandType.StoredProcedure;
                    selectCommand.Parameters.AddWithValue("@PartBrandID", iPartBrandID);

                    using (SqlDataReader reader = selectCommand.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            rc = Convert.ToInt32(reader["PKBrandID"]);
                        }

                        reader.Close();
                    }
                }

                return rc;
            }
            );
           
        }

        public string GetPKBrandName(int iPartBrandID,int AdditionalID)
        {
            string PKBrandName = string.Empty;
            // An empty name is returned when brands were never set, or when the part brand has no
            // PK brand.
            if (this.m_oBrands != null)
            {
                //call the proc in the database to find our matching PK brand
                int pkBrandID = this.GetPKBrandID(iPartBrandID, AdditionalID);
                if (pkBrandID > 0)
                {
                    PKBrandName = this.GetPKBrandNameFromPKBrandID(pkBrandID);
                }
            }
            return PKBrandName;
        }

        public string GetPKBrandNameFromPKBrandID(int pkBrandID)
        {
            string PKBrandName = string.Empty;

            if ((this.m_oBrands != null) && (pkBrandID > 0))
            {
                 foreach (Brand b in this.m_oBrands)
                 {
                    if (b.BrandID == pkBrandID)
                    {
                        PKBrandName = b.BackendName;
                        break;
                    }
                 }
            }
            return PKBrandName;
        }

        public List<int> GetPartBrandIDsNotAssociatedPKBrand()
        {
            List<int> lPartBrandIDs = new List<int>();
            //call the backend proc
             foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
             {
                 SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                 sqlRetryPolicy.ExecuteWithRetry(conn =>
                 {
                     using (SqlCommand selectCommand = new SqlCommand("SELECT ID FROM Brands WHERE ID NOT IN (SELECT BrandID FROM PKBrandsToBrands)", conn))
                     {
                         selectCommand.CommandType = CommandType.Text;
                         // A 900-second timeout.
                         selectCommand.CommandTimeout = 900;

                         using (SqlDataReader reader = selectCommand.ExecuteReader())
                         {
                             // This is the same pattern as GetPartBrandIDsForPKBrand. The
                             // per-attempt list is merged only after a full read, so a retry does
                             // not leave duplicates behind.
                             List<int> ids = new List<int>();

                             while (reader.Read())
                             {
                                 ids.Add(Convert.ToInt32(reader["ID"]));
                             }

                             reader.Close();

                             lPartBrandIDs.AddRange(ids);
                         }

                     }
                 }
                 ); //end of SqlRetry     
            }

            return lPartBrandIDs;
        }

        #region Parts

        #region Public Interface

        public Part GetPart(int partID,int AdditionalID)
        {
            // partID is an int, so the condition text contains only digits.
            return this.GetPart("Parts.ID = " + partID.ToString(), AdditionalID);
        }

        /// <summary>
        /// Searches for a part by using the Part's Number
        /// </summary>
        /// <param name="PartNumber">Part number to serach for</param>
        /// <returns>Part object with matching Part Number.  Null if none found!</returns>
        /// <remarks>There is a possibility that more than part has the same part number.
        /// In that case the first part will be found</remarks>
        public List<Part> SelectByNumber(string PartNumber)
        {
            // Single quotes are doubled to stay inside the literal, for example "O'Ring" becomes
            // "O''Ring". A null number matches only parts with an empty part number.
            string Where = " Parts.PartNumber = '" + (PartNumber ?? string.Empty).Replace("'", "''") + "'";
            return this.GetPartList(Where, null, null, false, true, true,string.Empty);
        }

        /// <summary>
        /// Searches for a part by using the Part's Number
        /// </summary>
        /// <param name="PartNumber">Part number to serach for</param>
        /// <param name="clientID">The ID of the client used to retrieve the parts.</param>
        /// <param name="includeNonStockItems">True to include non stock items.
        /// False to only return stock items.</param>
        /// <returns>Part object with matching Part Number.  Null if none found!</returns>
        /// <remarks>There is a possibility that more than part has the same part number.
        /// In that case the first part will be found</remarks>
        public List<Part> SelectByNumber(string PartNumber, Guid clientID, bool includeNonStockItems)
        {
            string Where = " Parts.PartNumber = '" + (PartNumber ?? string.Empty).Replace("'", "''") + "'";
            return this.GetPartList(Where, null, clientID, false, true, includeNonStockItems,string.Empty);
        }

        private List<Part> GetPartList(string Where,
            int? AdditionalID,
            Guid? clientID,
            bool singlePart,
            bool loadTree,
            bool includeNonStockItems,
            string orderByCommand)
        {
            List<Part> lParts = new List<Part>();

            string fieldsToSelect = "Parts.*, Brands.BrandName, Catalogs.CatalogName, Products.ProductName, StylesShapes.StyleShapeName " +
                ", Brands.TokenID as BToken, Catalogs.TokenID as CToken, Products.TokenID as PToken, StylesShapes.TokenID as SToken ";

            string tablesToSelectFrom = "FROM Parts LEFT JOIN Brands on Parts.BrandID = Brands.ID " +
                "LEFT JOIN Catalogs on Parts.CatalogID = Catalogs.ID " +
                "LEFT JOIN Products on Parts.ProductID = Products.ID " +
                "LEFT JOIN StylesShapes on Parts.StyleShapeID = StylesShapes.ID ";
            
            // Need to check if clientID is null first.
            if (clientID!=null && clientID != Guid.Empty)
            {
                tablesToSelectFrom += "LEFT OUTER JOIN PartsToClients ON Parts.ID = PartsToClients.PartID ";
            }


            //Base our decision to also go query against PKBrand on whether there is a PKBrand in play - this means
            //that we have groupings enabled and/or our current user is a classic branded user.
            bool hasPKBrand = !(String.IsNullOrEmpty(m_sBrandRestrictionForSearch)) || ((this.m_bEnableBrands) && (!string.IsNullOrEmpty(this.m_sPartBrandsToInclude))) || (this.m_AppConfig.UseTokenFiltering && this._tokenID > 0);
            if (hasPKBrand)
            {
                fieldsToSelect += " ,PKB.PKBrandID ";
                tablesToSelectFrom += "LEFT JOIN PKBrandsToBrands PKB ON Parts.BrandID = PKB.BrandID ";
            }

            string finalCommand;
            if (String.IsNullOrEmpty(Where))
            {
                finalCommand = "SELECT " + fieldsToSelect + tablesToSelectFrom +
                    "WHERE 1=1";
            }
            else
            {
                finalCommand = "SELECT " + fieldsToSelect + tablesToSelectFrom +
                    "WHERE " + Where;
            }

            string orderBy = " ORDER BY ";
            // This is the overall ordering it will be reused throughout this routine.
            string orderSQL = string.Empty;
            if (clientID != null && clientID.Value != Guid.Empty)
            {
                // Ordering the parts in with PartsToClients's PartsClient field first.
                orderSQL = orderBy + " IIF(PartsToClients.ClientID = @ClientID, 0, 1) ASC";
            }

            // If the orderBySQL command is empty then use  the clientID ordering, otherwise combine them.
            if (string.IsNullOrEmpty(orderSQL))
            {
                if (!string.IsNullOrEmpty(orderByCommand))
                {
                    orderSQL = orderBy + orderByCommand;
                }
            }
            else
            {
                if (!string.IsNullOrEmpty(orderByCommand))
                {
                    // Client ordering always comes first, then the caller's order. For example, an
                    // orderByCommand of "Parts.PartNumber ASC" gives " ORDER BY  IIF(...) ASC,
                    // Parts.PartNumber ASC".
                    orderSQL = orderSQL + ", " + orderByCommand;
                }
            }
            //now get the data from each of our databases
            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {   
                //The Main database will have an AdditionalID of 0, other databases will
                //have their ID from the AdditionalPartsDatabase table
                if (AdditionalID.HasValue && dbInfo.AdditionalDatabaseID != AdditionalID.Value)
                {
                    continue;
                }

                // The base where clause is built per database because it depends on dbInfo, for
                // example brand exclusions for that database.
                StringBuilder standardWhere = DataAccessCommon.GetBasePartSearchWhereClause(_partsOnlyDealer, _tokenID, m_AppConfig.UseTokenFiltering, m_sSecurityRestrictionForSearch, m_sBrandRestrictionForSearch, dbInfo);

                if (clientID != null && clientID != Guid.Empty)
                {
                    // This opens a parenthesis that each branch below must close, so the client
                    // filter stays one group. The non-stock branch closes three: NOT(, the
                    // PartType group and this one. The other branches close only this one.
                    standardWhere.AppendLine(" AND (PartsToClients.ClientID = @ClientID ");
                    if (!includeNonStockItems)
                    {
                        standardWhere.AppendLine(" AND (PartType IS NULL OR NOT(PartType = '" +
                            this.m_AppConfig.NonStockPartType + "'))) ");
                    }
                    else
                    {
                        if (this.MasterClientID != Guid.Empty)
                        {
                            // This widens the client filter to the master client's rows and closes
                            // the group opened above. A MasterClientID of Guid.Empty means there
                            // is no master client.
                            standardWhere.AppendLine(" OR PartsToClients.ClientID = '" + this.MasterClientID.ToString() + "')");
                        }
                        else
                        {
                            standardWhere.AppendLine(" ) ");
                        }
                    }
                }

                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand selectCommand = new SqlCommand(finalCommand  + standardWhere.ToString() + orderSQL, conn))
                    {
                        selectCommand.CommandType = CommandType.Text;
                        if (clientID != null && clientID != Guid.Empty)
                        {
                            selectCommand.Parameters.AddWithValue("@ClientID", clientID.Value);
                        }

                        using (SqlDataReader reader = selectCommand.ExecuteReader())
                        {
                            Part lastPart = null;
                            while (reader.Read())
                            {
                                // Each part records which database it came from. Later lookups
                                // such as tree position and stock checks use that ID to pick the
                                // connection.
                                lastPart = new Part(dbInfo.AdditionalDatabaseID)
                                {
                                    PartID = (int)reader["ID"],
                                    PartNumber = (string)reader["PartNumber"]
                                };

                                if (reader["BrandName"] != DBNull.Value)
                                {
                                    lastPart.Brand = (string)reader["BrandName"];
                                }

                                if (reader["CatalogName"] != DBNull.Value)
                                {
                                    lastPart.Catalog = (string)reader["CatalogName"];
                                }

                                if (reader["ProductName"] != DBNull.Value)
                                {
                                    lastPart.Product = (string)reader["ProductName"];
                                }

                                if (reader["StyleShapeName"] != DBNull.Value)
                                {
                                    lastPart.StyleShape = (string)reader["StyleShapeName"];
                                }

                                if (reader["BrandID"] != DBNull.Value)
                                {
                                    lastPart.BrandID = (int)reader["BrandID"];
                                }

                                if (reader["CatalogID"] != DBNull.Value)
                                {
                                    lastPart.CatalogID = (int)reader["CatalogID"];
                                }

                                if (reader["ProductID"] != DBNull.Value)
                                {
                                    lastPart.ProductID = (int)reader["ProductID"];
                                }

                                if (reader["StyleShapeID"] != DBNull.Value)
                                {
                                    lastPart.StyleShapeID = (int)reader["StyleShapeID"];
                                }

                                if (reader["PartExtendedDescription"] != DBNull.Value)
                                {
                                    lastPart.Description = (string)reader["PartExtendedDescription"];
                                }

                                if (reader["UnitOfMeasure"] != DBNull.Value)
                                {
                                    lastPart.UnitOfMeasure = (string)reader["UnitOfMeasure"];
                                }

                                if (reader["PartListPrice"] != DBNull.Value)
                                {
                                    lastPart.ListPricePerUnit = Convert.ToSingle(reader["PartListPrice"]);
                                }

                                if (reader["PartListPriceAdder"] != DBNull.Value)
                                {
                                    lastPart.ListPriceAdder = Convert.ToSingle(reader["PartListPriceAdder"]);
                                }

                                if (reader["AvailableDate"] != DBNull.Value)
                                {
                                    lastPart.AvailableDate = (DateTime)reader["AvailableDate"];
                                }

                                if (reader["EndMfgDate"] != DBNull.Value)
                                {
                                    lastPart.EndManufactureDate = (DateTime)reader["EndMfgDate"];
                                }

                                if (reader["ObsoleteDate"] != DBNull.Value)
                                {
                                    lastPart.ObsoleteDate = (DateTime)reader["ObsoleteDate"];
                                }

                                if (reader["CutLengthAvailable"] != DBNull.Value)
                                {
                                    lastPart.AllowsCutLength = (bool)reader["CutLengthAvailable"];
                                }

                                if (reader["FractionalQuantityAvailable"] != DBNull.Value)
                                {
                                    lastPart.AllowsFractionalQuantity = (bool)reader["FractionalQuantityAvailable"];
                                }

                                if (reader["Configurable"] != DBNull.Value)
                                {
                                    lastPart.Configurable = (bool)reader["Configurable"];
                                }

                                if (reader["DrawingImageSVG"] != DBNull.Value)
                                {
                                    lastPart.ImageFileNameSVG = (string)reader["DrawingImageSVG"];
                                }

                                if (reader["DrawingImagePNG"] != DBNull.Value)
                                {
                                    lastPart.ImageFileNamePNG = (string)reader["DrawingImagePNG"];
                                }

                                // The token comes from the most specific level that has one:
                                // style, then product, then catalog, then brand. For example, a
                                // part whose product has token 4 and whose brand has token 9 gets
                                // 4.
                                if (reader["SToken"] != DBNull.Value)
                                {
                                    lastPart.TokenID = (int)reader["SToken"];
                                }
                                else if (reader["PToken"] != DBNull.Value)
                                {
                                    lastPart.TokenID = (int)reader["PToken"];
                                }
                                else if (reader["CToken"] != DBNull.Value)
                                {
                                    lastPart.TokenID = (int)reader["CToken"];
                                }
                                else if (reader["BToken"] != DBNull.Value)
                                {
                                    lastPart.TokenID = (int)reader["BToken"];
                                }

                                if (reader["DXFFileName"] != DBNull.Value)
                                {
                                    lastPart.StockUnitDXFImage = (string)reader["DXFFileName"];
                                }

                                if (reader["PPXFileName"] != DBNull.Value)
                                {
                                    lastPart.StockUnitPPXName = (string)reader["PPXFileName"];
                                }

                                if (reader["DiscountName"] != DBNull.Value)
                                {
                                    lastPart.DiscountName = (string)reader["DiscountName"];
                                }

                                if (reader["CutLengthUnitOfMeasure"] != DBNull.Value)
                                {
                                    lastPart.CutLengthUnitOfMeasure = reader["CutLengthUnitOfMeasure"].ToString();
                                }

                                if (reader["PricingUnitOfMeasureSource"] != DBNull.Value)
                                {
                                    // The column is read as a byte and cast to the enum, so the
                                    // stored values must match PartUnitOfMeasureSource's numeric
                                    // values.
                                    lastPart.PricingUnitOfMeasureSource = (PartUnitOfMeasureSource)Convert.ToByte(reader["PricingUnitOfMeasureSource"]);
                                }

                                if (reader["StockLength"] != DBNull.Value)
                                {
                                    lastPart.StockLength = Convert.ToSingle(reader["StockLength"]);
                                }

                                if (reader["LeadTime"] != DBNull.Value)
                                {
                                    lastPart.LeadTime = (int)reader["LeadTime"];
                                }

                                if (reader["ReplacementItemMasterCode"] != DBNull.Value)
                                {
                                    lastPart.ReplacementItemMasterCode = Convert.ToString(reader["ReplacementItemMasterCode"]);
                                }

                                if (reader["DiscountCodeName"] != DBNull.Value)
                                {
                                    lastPart.DiscountCodeName = Convert.ToString(reader["DiscountCodeName"]);
                                }

                                if (reader["IntegrationID"] != DBNull.Value)
                                {
                                    lastPart.IntegrationID = Convert.ToString(reader["IntegrationID"]);
                                }

                                if (clientID != null && clientID != Guid.Empty)
                                {
                                    // When a client is given, every returned row is marked
                                    // Stocked, including rows that matched only through the master
                                    // client.
                                    lastPart.PartType = PartType.Stock;
                                }

                                // The PKBrandID column is selected only when hasPKBrand is true.
                                // Reading it unconditionally would fail on queries built without
                                // the join.
                                if (hasPKBrand)
                                {
                                    if (reader["PKBrandID"] != DBNull.Value)
                                    {
                                        lastPart.PKBrandID = Convert.ToInt32(reader["PKBrandID"]);
                                    }
                                }

                                lParts.Add(lastPart);
                                // With singlePart the reader stops after the first row, but this
                                // happens per database. With several databases and no
                                // AdditionalID, more than one part can still come back.
                                if (singlePart == true)
                                {
                                    break;
                                }
                            }

                        }
                    }
                }
                ); //end of SqlRetry            

            } //while there are more data access 

            if (loadTree == true)
            {
                foreach (Part prt in lParts)
                {
                    // The tree position and tree nodes are read from the database the part came
                    // from.
                    List<ListTreeParent> list = GetPartTreePosition(prt.PartID,prt.AdditionalDatabaseID);
                    List<PartTreeNode> treeNodes;
                    // The full node list is fetched again for every part. The cost grows with the
                    // number of parts times the size of the tree.
                    treeNodes = GetAllTreeNodes(prt.AdditionalDatabaseID);
                    DataAccessCommon.BuildPartParentTreeNodes(prt, list, treeNodes);
                }

            }

            return lParts;
        } //GetPartList

        /// <summary>
        /// Searches plastics database for a single part for which the where specifies
        /// </summary>
        /// <param name="Where"></param>
        /// <param name="AdditionalID"></param>
        /// <returns></returns>
        private Part GetPart(string Where,int AdditionalID)
        {
            // This asks for one part with its tree positions loaded and non-stock items included.
            // Only the first result is used.
            List<Part> lParts = this.GetPartList(Where,AdditionalID,null,true,true,true,string.Empty);
            
            if (lParts.Count > 0)
            {
                return  lParts[0];
            }
            return null;
        }

        /// <summary>
        /// Retrieves all the parts for the specified data access object.  If the dataaccess object is read-only 
        /// then only parts in the tree are returned.  If the data access object is not read only then all the parts
        /// are returned.
        /// </summary>
        /// <returns>A list all the parts from a data access object.</returns>
        public List<Part> GetAllParts()
        {
            // "1=1" matches every part that passes the base security, brand and token
            // restrictions. Tree positions are not loaded.
            return this.GetPartList("1=1",null,null,false,false,true,string.Empty);
        }

        /// <summary>
        /// Performs an extended search for Parts and returns information for display in a list
        /// </summary>
        /// <param name="options">Options object encapsulating all the search criteria</param>
        /// <returns>A list of PartSearchResult objects</returns>
        public PartSearchResults ExtendedSearch(PartSearchOptions options)
        {
            PartSearchResults results = new PartSearchResults();
            
            //now get the data from each of our databases
            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {
                string sSelect = "SELECT Parts.ID, Parts.PartNumber, Parts.PartExtendedDescription, Brands.BrandName, Catalogs.CatalogName, Products.ProductName, StylesShapes.StyleShapeName, Parts.AvailableDate, Parts.EndMfgDate, Parts.ObsoleteDate ";
                if (options.ClientID != null)
                {
                    // Stock is 1 when the client has a stock link to the part and 0 otherwise. A
                    // PartType of NULL counts as stock.
                    sSelect += ", ISNULL((SELECT TOP 1 1 FROM PartsToClients WHERE ClientID = @ClientID AND (PartType IS NULL OR PartType != @NonStockPartType) AND PartID = Parts.ID ),0) AS Stock ";
                }
                else
                {
                    //We set that to be 1 so that we can always
                    //perform a True branch comparison in the datagrid template (in NewPartSearchResultsForm).
                    sSelect += ", 1 AS Stock ";
                }
                string sFrom = " FROM Parts LEFT JOIN Brands ON Parts.BrandID = Brands.ID LEFT JOIN Catalogs ON Parts.CatalogID = Catalogs.ID LEFT JOIN Products ON Parts.ProductID = Products.ID LEFT JOIN StylesShapes ON Parts.StyleShapeID = StylesShapes.ID ";
                string sWhere = " WHERE 1=1";

                if (options.ClientID != null)
                {
                   
                    switch (options.StockOption)
                    {
                        case StockItemSearchOption.Stock:
                            // Only parts the client holds with a stock type, meaning a NULL
                            // PartType or anything other than the non-stock type.
                            sWhere += " AND (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = @ClientID AND (PartType IS NULL OR NOT(PartType = @NonStockPartType)))) ";
                            break;
                        case StockItemSearchOption.NonStock:
                            // Parts the client holds as non-stock. When there is a master client,
                            // this also includes master-client parts that the client has no link
                            // to at all. The closing parenthesis is appended after the if, so both
                            // forms stay balanced.
                            sWhere += " AND (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = @ClientID AND PartType = @NonStockPartType)";
                            if (MasterClientID!=Guid.Empty)
                            {
                                sWhere += " OR ((Parts.ID IN (SELECT PartID FROM PartsToClients WHERE (ClientID = '"+MasterClientID.ToString()+"' )))";
                                sWhere += " AND (Parts.ID NOT IN (SELECT PartID FROM PartsToClients WHERE (ClientID = @ClientID ))))";
                            }
                            sWhere+= " ) ";
                            break;
                        // A null StockOption applies no client filter, but the Stock column is
                        // still computed for the client.
                        case null:
                            break;
                        default:
                            // Parts linked to the client in any type, plus those of the master
                            // client when there is one.
                            sWhere += " AND (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = @ClientID) ";
                            if (MasterClientID != Guid.Empty)
                            {
                                sWhere += " OR (Parts.ID IN (SELECT PartID FROM PartsToClients WHERE ClientID = '" + MasterClientID.ToString() + "' )) ";
                            }
                            sWhere+=")";
                            break;
                    }
                }
                Dictionary<string, object> dctParameterValues;
                // dctParameterValues is reassigned on each pass, so the parameters added to the
                // command always belong to the where clause built for this database.
                sWhere += DataAccessCommon.BuildPartSearchOptionsWhereClause(options, out dctParameterValues);

                //We'll order by by the Brand, Catalog, Product, and Style fields so that they're grouped together.
                const string sOrderBy = " ORDER BY Brands.BrandName, Catalogs.CatalogName, Products.ProductName, StylesShapes.StyleShapeName";

                StringBuilder standardWhere = DataAccessCommon.GetBasePartSearchWhereClause(_partsOnlyDealer, _tokenID, m_AppConfig.UseTokenFiltering, m_sSecurityRestrictionForSearch, m_sBrandRestrictionForSearch, dbInfo);

                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand selectCommand = new SqlCommand(sSelect + sFrom + sWhere + standardWhere.ToString() + sOrderBy, conn))
                    {
                        if (options.ClientID != null)
                        {
                            selectCommand.Parameters.AddWithValue("@ClientID", options.ClientID.Value);
                            // @NonStockPartType is added only when the command text refers to it,
                            // so no unused parameter is sent.
                            if (selectCommand.CommandText.Contains("@NonStockPartType"))
                            {
                                selectCommand.Parameters.AddWithValue("@NonStockPartType", m_AppConfig.NonStockPartType);
                            }
                        }

                        foreach (KeyValuePair<string, object> kvp in dctParameterValues)
                        {
                            selectCommand.Parameters.AddWithValue(kvp.Key, kvp.Value);
                        }

                        using (SqlDataReader reader = selectCommand.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                results.Add(DataAccessCommon.LoadPartSearchData(reader, dbInfo.AdditionalDatabaseID));
                            }
                        }
                    }
                }
                ); //end of SqlRetry            
            } //while there are more data access objects
            return results;
        }

        #endregion

        /// <summary>
        /// This method is used by the new Web Centerpoint site catalog page to return the search results 
        /// </summary>
        /// <param name="searchCriteria"></param>
        /// <returns></returns>
        public List<Part> RunWebCenterpointSearch(PartSearchOptions searchCriteria)
        {
            List<Part> oRet = new List<Part>();

            HashSet<int> treeIdLookup = null;               // Used to avoid duplicate tree ids.
            Dictionary<int, HashSet<int>> addlDbIdToTreeIdsDictionary = null;
            bool hasPartTreeNodes = searchCriteria.PartTreeNodes != null;
            // Ordering in SQL is only meaningful when results come from a single database. Merged
            // results from several databases are otherwise ordered per database.
            bool onlyOneAdditionalDatabase = m_AdditionalDatabaseIdToConnection.Keys.Count == 1;
            // See if we can get the database versus tree IDs from the PartTreeNodes first.
            // The reason we want this is because there are cases where the same TreeID is being use for many Databases, so we need to narrow it down here.
            if (hasPartTreeNodes)
            {
                addlDbIdToTreeIdsDictionary = new Dictionary<int, HashSet<int>>();

                foreach (PartTreeNode node in searchCriteria.PartTreeNodes)
                {
                    // There is one set per database, so a tree ID is deduplicated within its
                    // database.
                    if (!addlDbIdToTreeIdsDictionary.TryGetValue(node.AdditionalDatabaseID, out treeIdLookup))
                    {
                        treeIdLookup = new HashSet<int>();
                        addlDbIdToTreeIdsDictionary[node.AdditionalDatabaseID] = treeIdLookup;
                    }

                    foreach (int treeId in node.TreeIDs)
                    {
                        // -Int32.MaxValue is a marker value in TreeIDs and is skipped.
                        if (treeId != -Int32.MaxValue && !treeIdLookup.Contains(treeId))
                        {
                            treeIdLookup.Add(treeId);
                        }
                    }    
                }

                // When tree nodes are given, "one database" is decided by how many databases the
                // nodes refer to, not by how many are configured.
                onlyOneAdditionalDatabase = addlDbIdToTreeIdsDictionary.Count == 1;
            }

            List<string> listWhereClause = new List<string>();
            string strTextToLookFor = searchCriteria.PartNumber;
            if (!string.IsNullOrEmpty(strTextToLookFor))
            {
                // Each space-separated word becomes its own LIKE term and all terms are joined
                // with AND. For example, "12 BLK" needs both "12" and "BLK" to appear in the part
                // number. Empty words from repeated spaces are dropped.
                foreach (string phrase in strTextToLookFor.Split(' '))
                {
                    string trimmedPhrase = phrase.Trim();
                    if (!string.IsNullOrEmpty(trimmedPhrase))
                    {
                        listWhereClause.Add(
                            string.Format(
                                "Parts.PartNumber LIKE '%{0}%'",
                                SQLHelper.MakeStringLiteralSafeForSQLLikeClause(trimmedPhrase)));
                    }
                }
            }

            strTextToLookFor = searchCriteria.Description;
            if (!string.IsNullOrEmpty(strTextToLookFor))
            {
                foreach (string phrase in strTextToLookFor.Split(' '))
                {
                    string trimmedPhrase = phrase.Trim();
                    if (!string.IsNullOrEmpty(trimmedPhrase))
                    {
                        listWhereClause.Add(
                            string.Format(
                                "Parts.PartExtendedDescription LIKE '%{0}%'",
                                SQLHelper.MakeStringLiteralSafeForSQLLikeClause(trimmedPhrase)));
                    }
                }
            }

            string orderBy = string.Empty;
            // Ordered by must only be done if ther is only one additional parts database.
            if (onlyOneAdditionalDatabase)
            {
                string orderByPrefix = string.Empty;
                switch (searchCriteria.OrderBy)
                {
                    case PartSearchOrderBy.PartID:
                        orderByPrefix = "ID";
                        break;
                    case PartSearchOrderBy.PartDescription:
                        orderByPrefix = "PartExtendedDescription";
                        break;
                    case PartSearchOrderBy.PartNumber:
                        orderByPrefix = "PartNumber";
                        break;
                }

                // The direction is appended to whatever column was chosen above.
                orderByPrefix = orderByPrefix + " " + (searchCriteria.OrderByAscending ? "ASC" : "DESC");
                orderBy = "Parts." + orderByPrefix;
            }

            string searchWhere = string.Empty;
            if (listWhereClause.Count > 0)
            {
                searchWhere = string.Join(" AND ", listWhereClause);
            }

            // This runs with no client, so includeNonStockItems has no effect. It is used to apply
            // the user, security and brand restrictions and to return the candidate parts.
            oRet = this.GetPartList(searchWhere, null, null, false, false, false, orderBy);

            // Must sort manually most retrieved in above line just to get user/security restrictions applied.
            if (searchCriteria.OrderBy != PartSearchOrderBy.PartID)
            {
                // Results from several databases are concatenated, so they are re-sorted in
                // memory. A PartID order relies on the SQL ordering.
                oRet.Sort(new PartListSorter(searchCriteria.OrderBy, searchCriteria.OrderByAscending));
            }

            // Check for treenode criteria, perform further narrowing by DatabaseID and TreeID values.
            if (hasPartTreeNodes)
            {
                List<Part> partsList = new List<Part>();

                foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
                {
                    HashSet<int> dbTreeIds;
                    if (!addlDbIdToTreeIdsDictionary.TryGetValue(dbInfo.AdditionalDatabaseID, out dbTreeIds))
                    {
                        continue;
                    }
                    List<Part> dbParts = oRet.FindAll(x => x.AdditionalDatabaseID == dbInfo.AdditionalDatabaseID);
                    Dictionary<int, List<int>> parentChildTreeIds = new Dictionary<int, List<int>>();

                    SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);
                    sqlRetryPolicy.ExecuteWithRetry(conn =>
                    {
                        using (SqlCommand selectCommand = conn.CreateCommand())
                        {
                            // The command is reused. GetParentChildTreeIds and FetchPartsByTreeId
                            // each replace CommandText before executing, and each reader is closed
                            // before the next query.
                            parentChildTreeIds = GetParentChildTreeIds(selectCommand);

                            foreach (int treeId in dbTreeIds)
                            {
                                var partFetched = this.FetchPartsByTreeId(selectCommand, treeId, dbParts, parentChildTreeIds);

                                if (partFetched != null && partFetched.Count > 0)
                                {
                                    partsList.AddRange(partFetched);
                                }
                            }
                        }
                    });
                }
                // A part reachable from two requested tree IDs, or linked to several nodes in the
                // subtree, appears more than once.
                oRet = partsList;
            }

            return oRet;
        }

        /// <summary>
        /// This walks depth-first from treeId through all descendants and collects the parts of
        /// oRet linked to each node. It issues one Tree2Parts query per visited node, and it ends
        /// only if the Tree table has no cycles.
        /// </summary>
        private List<Part> FetchPartsByTreeId(SqlCommand partsCommand, int treeId, List<Part> partsList, Dictionary<int, List<int>> parentChildTreeIds)
        {
            List<Part> returnList = new List<Part>();

            Dictionary<int, HashSet<int>> treeToParts = GetTreeToPartsFromTreeId(partsCommand, treeId);

            List<int> childTreeIds = new List<int>();

            List<int> childTreeList;
            // A node with no children has no key in the map and contributes only its own parts.
            if (parentChildTreeIds.ContainsKey(treeId) && parentChildTreeIds.TryGetValue(treeId, out childTreeList))
            {
                if (childTreeList != null && childTreeList.Count > 0)
                {
                    childTreeIds.AddRange(childTreeList);
                }
            }

            HashSet<int> partIdList = new HashSet<int>();

            if (treeToParts.TryGetValue(treeId, out partIdList))
            {
                foreach (int partId in partIdList)
                {
                    // add parts
                    var part = partsList.Find(x => x.PartID == partId);
                    if (part != null)
                    {
                        returnList.Add(part);
                    }
                }
            }

            foreach (int nextTreeId in childTreeIds)
            {
                   var childPartList = this.FetchPartsByTreeId(partsCommand, nextTreeId, partsList, parentChildTreeIds);

                   if (childPartList != null && childPartList.Count > 0)
                   {
                       returnList.AddRange(childPartList);
                   }
            }

            return returnList;
        }

        /// <summary>
        /// Method writes a dictionary of integers, the tree id is the keys and the values are a list of tree ids.
        /// </summary>
        /// <param name="selectCommand"></param>
        /// <returns></returns>
        private Dictionary<int, List<int>> GetParentChildTreeIds(SqlCommand selectCommand)
        {
            Dictionary<int, List<int>> parentChildTreeIds = new Dictionary<int, List<int>>();

            selectCommand.CommandText = "SELECT ID, ParentID FROM Tree;";

            using (SqlDataReader dataReader = selectCommand.ExecuteReader())
            {
                while (dataReader.Read())
                {
                    int childId = (int)dataReader["ID"];
                    // Root nodes carry ParentID 0, so they are grouped under key 0. The cast
                    // requires ParentID to be non-null.
                    int parentId = (int)dataReader["ParentID"];

                    if (parentChildTreeIds.ContainsKey(parentId))
                    {
                        parentChildTreeIds[parentId].Add(childId);
                    }
                    else
                    {
                        parentChildTreeIds.Add(parentId, new List<int>() { childId });
                    }
                }
            }
            return parentChildTreeIds;
        }

        /// <summary>
        /// Does not populate partIds in the returned dictionary.
        /// </summary>
        /// <param name="selectCommand"></param>
        /// <returns></returns>
        private Dictionary<int, HashSet<int>> GetTreeToPartsFromTreeId(SqlCommand selectCommand, int givenTreeId)
        {
            Dictionary<int, HashSet<int>> treeToParts = new Dictionary<int, HashSet<int>>();

            // The tree ID is an int, so the concatenated text contains only digits.
            selectCommand.CommandText = "SELECT TreeId, PartId FROM Tree2Parts WHERE TreeId = ";
            selectCommand.CommandText += givenTreeId.ToString();

            using (SqlDataReader dataReader = selectCommand.ExecuteReader())
            {
                while (dataReader.Read())
                {
                    int treeId = (int)dataReader["TreeId"];
                    int partId = (int)dataReader["PartId"];

                    if (treeToParts.ContainsKey(treeId))
                    {
                        treeToParts[treeId].Add(partId);
                    }
                    else
                    {
                        treeToParts.Add(treeId, new HashSet<int>() { partId });
                    }
                }
            }

            return treeToParts;
        }

        /// <summary>
        /// Returns any item under the root node.
        /// </summary>
        /// <returns></returns>
        public List<PartTreeNode> GetAllTreeNodes(int AdditionalDatabaseID)
        {
            // GetFullTree retreives all tree items.
                List<PartTreeNode> list = DataAccessCommon.GetFullTree(
                m_AdditionalDatabaseIdToConnection.Values,
                m_sBrandRestriction,
                _tokenID,
                this.m_AppConfig.UseTokenFiltering, 
                this.m_sSecurityRestrictionForTree,
                _partsOnlyDealer,
                false,
                false,
                AdditionalDatabaseID);

            DataAccessCommon.FlattenSpacerNodes(list);
            return list;
        }

        public List<PartTreeNode> GetTreeRootNodes()
        {
            List<PartTreeNode> results = new List<PartTreeNode>();

            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {
                string command = "SELECT ID, Label, ParentID, ImageLocation, ImageToolTip, QuestionName FROM Tree WHERE ParentID = 0";
                command += " AND Status = 0";
                if (_partsOnlyDealer)
                {
                    command += " AND AvailableForPartsOnlyDealer = 1";
                }
                if (m_AppConfig.UseTokenFiltering)
                {
                    command += DataAccessCommon.TokenRestrictionForTree(_tokenID);
                }
                command += m_sSecurityRestrictionForTree;
                command += m_sBrandRestriction;

                //makes sure the brands have been loaded from the parts database
                DataAccessCommon.LoadBrandsExcludedByClientGroup(dbInfo);

                string sExcludedPKBrandBrands = string.Empty;
                if (dbInfo.BrandExclusionsForClientGrouping != null && dbInfo.BrandExclusionsForClientGrouping.Count > 0)
                {
                    // Root nodes are kept only if they are the tree node of a brand not excluded
                    // for the client grouping. For example, exclusions {3,8} give "NOT IN (3,8)".
                    sExcludedPKBrandBrands = " AND ID IN (SELECT TreeID FROM Brands WHERE ID NOT IN (" +
                        String.Join(",", dbInfo.BrandExclusionsForClientGrouping) + "))";
                }
                command += sExcludedPKBrandBrands;

                command += "ORDER BY Label";
                results.AddRange(DataAccessCommon.QueryTreeNodes(command, dbInfo));
            } //while there are more data access objects

            return results;
        }

        /// <summary>
        /// Returns the entire PartTree from the ROOT node downward.
        /// </summary>
        /// <returns></returns>
        public List<PartTreeNode> GetFullTree()
        {
            return DataAccessCommon.GetFullTree(
                m_AdditionalDatabaseIdToConnection.Values,
                m_sBrandRestriction,
                _tokenID,
                m_AppConfig.UseTokenFiltering,
                m_sSecurityRestrictionForTree,
                _partsOnlyDealer,
                true,
                true,
                null);
        }

        /// <summary>
        /// This method run a database command on a given tree id to look for any rows in the tree2productgroup table.
        /// </summary>
        /// <returns></returns>
        public List<string> GetProductGroups(int TreeID)
        {
            List<string> oProductGroups = new List<string>();
            string sCommand = "Select Name from ProductGroupsToPartTree where TreeID = @TreeID";

            //now get the data from each of our databases
            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {
                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand cmd = new SqlCommand(sCommand, conn))
                    {
                        //After doing so A command parameter should be added.
                        cmd.Parameters.AddWithValue("@TreeID", TreeID);

                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                if (reader["Name"] != System.DBNull.Value)
                                {
                                    string group = reader["Name"].ToString();
                                    oProductGroups.Add(group);
                                }
                            }
                        }
                    }
                }
                ); //end of SqlRetry            
            }
            //return the list of peoduct groups.
            return oProductGroups;
        }

        public List<PartTreeNode> GetTreeChildren(PartTreeNode parent)
        {
            string command = "SELECT ID, Label, ParentID, ImageLocation, ImageToolTip, QuestionName FROM Tree WHERE ";
            command += DataAccessCommon.ParentRestrictionForTree(parent);
            command += " AND Status = 0";
            if (_partsOnlyDealer)
            {
                command += " AND AvailableForPartsOnlyDealer = 1";
            }
            if (m_AppConfig.UseTokenFiltering)
            {
                command += DataAccessCommon.TokenRestrictionForTree(_tokenID);
            }
            command += m_sSecurityRestrictionForTree;
            command += m_sTypeRestriction;
            // Sorting by Type first groups nodes of the same kind before the label ordering.
            command += " ORDER BY Type, Label";
            return DataAccessCommon.QueryTreeNodes(command, m_AdditionalDatabaseIdToConnection[parent.AdditionalDatabaseID]);
        }

        /// <summary>
        /// Gets the children of the parent node which are Spacer Nodes.
        /// </summary>
        public List<PartTreeNode> GetSpacerChildren(PartTreeNode parent)
        {
            string command = "SELECT ID, Label, ParentID, ImageLocation, ImageToolTip, QuestionName FROM Tree WHERE ";
            command += DataAccessCommon.ParentRestrictionForTree(parent);
            command += " AND Status = 0";
            if (_partsOnlyDealer)
            {
                command += " AND AvailableForPartsOnlyDealer = 1";
            }
            if (m_AppConfig.UseTokenFiltering)
            {
                command += DataAccessCommon.TokenRestrictionForTree(_tokenID);
            }
            command += m_sSecurityRestrictionForTree;
            // Type 0 selects spacer nodes only.
            command += " AND Type=0";
            command += " ORDER BY Label";
            return DataAccessCommon.QueryTreeNodes(command, m_AdditionalDatabaseIdToConnection[parent.AdditionalDatabaseID]);
        }

        /// <summary>
        /// Requests the parts for the provided parent tree node.
        /// </summary>
        /// <param name="parent">A valid PartTreeNode item.</param>
        /// <returns>A List of PartTreeNode(s).</returns>
        public List<PartTreeNode> GetChildParts(PartTreeNode parent)
        {
            // Spacer nodes never hold parts, so no query is made for them.
            if (parent.Type == PartTreeNodeType.Spacer)
            {
                return new List<PartTreeNode>(0);
            }
            string command = "SELECT Parts.ID, Parts.PartNumber, Parts.PartExtendedDescription, Parts.ObsoleteDate, NULL AS Stock ";
            command += " FROM Tree2Parts INNER JOIN Parts on Tree2Parts.PartID = Parts.ID WHERE ";
            command += DataAccessCommon.ParentRestrictionForParts(parent);
            command += " AND Parts.PartStatus = 0";
            if (_partsOnlyDealer)
            {
                command += " AND Parts.AvailableForPartsOnlyDealer = 1";
            }
            // A part is shown only inside its availability window: already available or with no
            // date, and not yet obsolete or with no date.
            command += " AND (AvailableDate < GETDATE() or AvailableDate is null) AND (ObsoleteDate > GETDATE() or ObsoleteDate is null)";
            command += " ORDER BY Parts.PartExtendedDescription ASC";

            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[parent.AdditionalDatabaseID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<List<PartTreeNode>>(conn =>
            {
                using (SqlCommand selectCommand = new SqlCommand(command, conn))
                {
                    selectCommand.CommandType = CommandType.Text;

                    using (SqlDataReader reader = selectCommand.ExecuteReader())
                    {
                        return DataAccessCommon.ReadPartNodes(reader, parent.AdditionalDatabaseID);
                    }
                }
            }
            ); //end of SqlRetry  
        }

        public List<PartTreeNode> GetChildParts(PartTreeNode parent, Guid clientID, bool showNonStockItems)
        {
            if (parent.Type == PartTreeNodeType.Spacer)
            {
                return new List<PartTreeNode>(0);
            }
            string command = "SELECT Parts.ID, Parts.PartNumber, Parts.PartExtendedDescription, Parts.ObsoleteDate";
            if (showNonStockItems)
            {
                // When non-stock items are shown, Stock is 1 or 0 per the client's stock link.
                // When they are hidden, every row already passed the stock filter, so it is 1.
                command += ", ISNULL((SELECT TOP 1 1 FROM PartsToClients WHERE ClientID = @ClientID AND (PartType IS NULL OR PartType != @NonStockPartType) AND PartID = ID ),0) AS Stock ";
            }
            else
            {
                command += ", 1 AS Stock ";
            }
            command += " FROM Tree2Parts INNER JOIN Parts on Tree2Parts.PartID = Parts.ID ";
            // The inner join keeps only parts linked to some client. The where clause below
            // narrows this to this client or the master client.
            command += " INNER JOIN PartsToClients on Parts.ID = PartsToClients.PartID ";
            command += " WHERE ";
            command += DataAccessCommon.ParentRestrictionForParts(parent);
            command += " AND Parts.PartStatus = 0";
            if (_partsOnlyDealer)
            {
                command += " AND Parts.AvailableForPartsOnlyDealer = 1";
            }
            command += " AND (PartsToClients.ClientID = @ClientID ";
            if (!showNonStockItems)
            {
                command += " ) AND (PartType IS NULL OR PartType != @NonStockPartType)";
            }
            else
            {
                if (MasterClientID != Guid.Empty)
                {
                    command += " OR PartsToClients.ClientID = '" + MasterClientID.ToString() + "')";
                }
                else
                {
                    command += " ) ";
                }
            }
            command += " AND (AvailableDate < GETDATE() or AvailableDate is null) AND (ObsoleteDate > GETDATE() or ObsoleteDate is null)";
            command += " ORDER BY Parts.PartExtendedDescription ASC";

            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[parent.AdditionalDatabaseID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<List<PartTreeNode>>(conn =>
             {
                 using (SqlCommand selectCommand = new SqlCommand(command, conn))
                 {
                     selectCommand.CommandType = CommandType.Text;
                     selectCommand.Parameters.AddWithValue("@ClientID", clientID);
                     if (selectCommand.CommandText.Contains("@NonStockPartType"))
                     {
                         selectCommand.Parameters.AddWithValue("@NonStockPartType", this.m_AppConfig.NonStockPartType);
                     }


                     using (SqlDataReader reader = selectCommand.ExecuteReader())
                     {
                         return DataAccessCommon.ReadPartNodes(reader, parent.AdditionalDatabaseID);
                     }
                 }
             }); //end of SqlRetry  
        }

        /// <summary>
        /// Finds the tree path to the tree node that is directly associated with the passed in part
        /// </summary>
        /// <param name="PartID">PartID to find tree path for</param>
        /// <param name="AdditionalID">Additional database ID to look the part in.</param>
        /// <returns></returns>
        public List<ListTreeParent> GetPartTreePosition(int PartID, int AdditionalID)
        {
            // Only the first row is used by ExecuteScalar. With ORDER BY Tree.Type, a part linked
            // to several nodes resolves to the one with the lowest Type. Nodes whose Status is not
            // 0 are ignored.
            string sCmd = "SELECT TreeID FROM Tree2Parts LEFT JOIN Tree ON Tree.ID = Tree2Parts.TreeID WHERE PartID = " + PartID.ToString() + " AND Tree.Status = 0 ORDER BY Tree.Type";


            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[AdditionalID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<List<ListTreeParent>>(conn =>
            {
                using (SqlCommand command = new SqlCommand(sCmd, conn))
                {
                    command.CommandType = CommandType.Text;

                    object result = command.ExecuteScalar();
                    if (result == null || result == DBNull.Value)
                    {
                        // A part with no active tree link returns null, not an empty list.
                        return null;
                    }

                    int treeID = (int)result;
                    List<ListTreeParent> lParents = null;   //right outside the scope of usings to return it to parent method
                    if (treeID >= 1)
                    {
                        lParents = GetTreeNodeHierarchy(treeID, command, AdditionalID, true);
                    }

                    return lParents;
                }
            }
            ); //end of SqlRetry

        }

        public List<ListTreeParent> GetMappedTreePosition(string WindowTreeID, string WindowSetID, int PKBrandID, bool LoadParentHierarchy)
        {
            // A result of -1 (brand unknown or no matching vendor database) fails the ContainsKey
            // check below, so null is returned.
            int iAdditionalDatabaseID = this.GetAdditionalDataBaseID(PKBrandID);
            List<ListTreeParent> oRet = null;
            if (this.m_AdditionalDatabaseIdToConnection.ContainsKey(iAdditionalDatabaseID))
            {
                PartsDatabaseInfo info = this.m_AdditionalDatabaseIdToConnection[iAdditionalDatabaseID];

                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(info.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand command = new SqlCommand())
                    {
                        command.Connection = conn;
                        command.CommandType = CommandType.Text;

                        int treeID = -1;
                        object result;

                        // A window-set mapping wins. The window-tree mapping is tried only when
                        // the window set is empty or has no mapping.
                        if (WindowSetID.Length != 0)
                        {
                            command.CommandText = "SELECT PartTreeID FROM WindowSetsToPartTree WHERE WSID = @WSID";
                            command.Parameters.AddWithValue("@WSID", WindowSetID);
                            result = command.ExecuteScalar();
                            if (result != null && result != DBNull.Value)
                            {
                                treeID = (int)result;
                            }
                        }

                        if (treeID < 1 && WindowTreeID.Length != 0)
                        {
                            command.CommandText = "SELECT PartTreeID FROM WindowTreeToPartTree WHERE WindowTreeID = @WindowTreeID";
                            // Parameters accumulate on the reused command, so @WSID may still be
                            // attached here. It is harmless because this text does not reference
                            // it.
                            command.Parameters.AddWithValue("@WindowTreeID", WindowTreeID);
                            result = command.ExecuteScalar();
                            if (result != null && result != DBNull.Value)
                            {
                                treeID = (int)result;
                            }
                        }

                        if (treeID >= 1)
                        {
                            // The command is reused for the hierarchy queries, which take no
                            // parameters.
                            command.Parameters.Clear();
                            oRet = GetTreeNodeHierarchy(treeID, command, iAdditionalDatabaseID, LoadParentHierarchy);
                        }
                    }
                }); //end of SqlRetry  
            }
            return oRet;
        }

        /// <summary>
        /// Gets the hierarchy of tree nodes (i.e. ListTreeParents) up to the root given that we start with a leaf node identified by its treeID
        /// </summary>
        /// <param name="treeID">The tree ID to start from</param>
        /// <param name="command">SqlCommand used to issue the queries!</param>        
        /// <param name="additionalDBId">the database ID that the treeid belongs to</param>
        /// <param name="LoadParentHierarchy"></param>
        /// <returns>a list of ListTreeParent nodes up to the root</returns>
        private List<ListTreeParent> GetTreeNodeHierarchy(int treeID, SqlCommand command, int
            additionalDBId, bool LoadParentHierarchy)
        {
            List<ListTreeParent> list = new List<ListTreeParent>();

            //Loop while we have not reached the root!
            while (treeID >= 1)
            {
                list.Add(new ListTreeParent(treeID, additionalDBId));

                if (LoadParentHierarchy)
                {
                    //first get all the node info
                    command.CommandText = "SELECT ParentID FROM Tree WHERE ID = " + treeID.ToString();
                    object result = command.ExecuteScalar();
                    if (result != null && result != DBNull.Value)
                    {
                        // A missing node or a NULL ParentID ends the climb as if the root had been
                        // reached.
                        treeID = Convert.ToInt32(result);
                    }
                    else
                    {
                        treeID = -1;
                    }
                }
                else
                {
                    treeID = -1;
                }
            }

            if (LoadParentHierarchy)
            {
                // The list is built leaf-first and reversed to root-first only when parents were
                // loaded.
                list.Reverse();
            }
            return list; //last one in this is the Parts Database root node

        }

        /// <summary>
        /// Given the passed in tree is (which should be a style) this looks for mapped window tree ids from 
        /// both staticwindowtree and foldable window tree based on the brandID 
        /// </summary>
        /// <param name="ID"></param>
        /// <param name="AdditionalDatabaseID">the additional database ID to do this look up against</param>
        /// <returns>List of ints containing the matching window tree ids - could be length 0 if none found!</returns>
        public List<int> GetStyleWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[AdditionalDatabaseID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<List<int>>(conn =>
            {
                using (SqlCommand command = new SqlCommand())
                {
                    command.Connection = conn;
                    command.CommandType = CommandType.Text;

                    return DataAccessCommon.GetStyleWindowTreeIDs(ID, command);
                }
            }
            ); //end of SqlRetry            

        }

        /// <summary>
        /// Given a product tree id returns a list of mapped window tree ids.  This is the tree id that we 
        /// want to traverse downwards from and do the coding on when the user clicks on a product window tree plus
        /// </summary>
        /// <param name="ID"></param>
        /// <param name="AdditionalDatabaseID">The additional paarts database to extract these IDs from</param>
        /// <returns>List of ints containing the mathcing window tree ids - could be length 0 if none found!</returns>
        public List<int> GetProductWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[AdditionalDatabaseID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<List<int>>(conn =>
            {
                using (SqlCommand command = new SqlCommand())
                {
                    command.Connection = conn;
                    command.CommandType = CommandType.Text;

                    return DataAccessCommon.GetProductWindowTreeIDs(ID, command);
                }
            }
            ); //end of SqlRetry            
        }

        /// <summary>
        /// Converts the catalog tree id into a list of ListTreeParent nodes referencing the window tree pieces to
        /// navigate inside the static window tree!
        /// </summary>
        /// <param name="ID"></param>
        /// <param name="AdditionalDatabaseID">The additional parts database that the tree node Id belongs to</param>
        /// <returns>a list of ListTreeParent nodes</returns>
        public List<int> GetCatalogWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {

            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[AdditionalDatabaseID].DatabaseConnectionString);
            return sqlRetryPolicy.ExecuteWithRetry<List<int>>(conn =>
            {
                using (SqlCommand command = new SqlCommand())
                {
                    command.Connection = conn;
                    command.CommandType = CommandType.Text;

                    return DataAccessCommon.GetCatalogWindowTreeIDs(ID, command);
                }
            }
            ); //end of SqlRetry            
        }

        /// <summary>
        /// Returns a list of ints that represent the mapped window tree ids for the passed in Tree ID
        /// </summary>
        /// <param name="ID"></param>
        /// <param name="AdditionalDatabaseID">The additional parts database that the tree node Id belongs to</param>
        /// <returns>a list of ListTreeParent nodes</returns>
        public List<int> GetBrandWindowTreeIDs(int ID, int AdditionalDatabaseID)
        {
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[AdditionalDatabaseID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<List<int>>(conn =>
            {
                using (SqlCommand command = new SqlCommand())
                {
                    command.Connection = conn;
                    command.CommandType = CommandType.Text;

                    return DataAccessCommon.GetBrandWindowTreeIDs(ID, command);
                }
            }
            ); //end of SqlRetry            
        }

        #endregion Parts

        #region TokenNodes

        public int GetTokenNodeID(String Name)
        {
            int rc = 0;
            // The databases are searched in dictionary order and the first match wins. The same
            // name in a later database is never seen.
            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {
                bool found = false;

                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand command = new SqlCommand("SELECT ID FROM TokenNodes WHERE Name = @Name", conn))
                    {
                        command.Parameters.AddWithValue("@Name", Name ?? string.Empty);
                        object result = command.ExecuteScalar();
                        if (result != null && result != DBNull.Value)
                        {
                            rc = (int)result;
                            found = true;
                        }
                    }
                }
                ); //end of SqlRetry            
                if (found == true)
                {
                    break;
                }
            }
            // 0 means no token with this name exists in any database. Callers treat 0 as "no token
            // filtering".
            return rc;
        }

        public String GetTokenNodeName(int ID)
        {
            string rc = string.Empty;
            foreach (PartsDatabaseInfo dbInfo in m_AdditionalDatabaseIdToConnection.Values)
            {
                bool found = false;

                SqlServerRetry sqlRetryPolicy = new SqlServerRetry(dbInfo.DatabaseConnectionString);

                sqlRetryPolicy.ExecuteWithRetry(conn =>
                {
                    using (SqlCommand command = new SqlCommand("SELECT Name from TokenNodes WHERE ID = " + ID.ToString(), conn))
                    {
                        object result = command.ExecuteScalar();
                        if (result != null && result != DBNull.Value)
                        {
                            rc = (string)result;
                            found = true;
                        }
                    }
                }
                ); //end of SqlRetry            
                if (found == true)
                {
                    break;
                }
            }
            // An empty string means no database has this token ID.
            return rc;
        }
        #endregion TokenNodes

        #region AdditionalDatabases

        /// <summary>
        /// Returns the backend name of the PKVendor for a given additional parts database id
        /// </summary>
        /// <param name="intAdditionalDBID"></param>
        /// <returns></returns>
        public string GetPKVendorBackendNameForAddlDB(int intAdditionalDBID)
        {
            // AdditionalPartsDatabases lives only in the main database, entry 0.
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[0].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<string>(conn =>
            {
                using (SqlCommand command = new SqlCommand("SELECT PKVendorBackendName FROM AdditionalPartsDatabases " +
                    " WHERE ID = " + intAdditionalDBID.ToString(), conn))
                {
                    command.CommandType = CommandType.Text;

                    object result = command.ExecuteScalar();
                    if (result == null || result == DBNull.Value)
                    {
                        // Null means the ID is unknown or the row has no vendor backend name.
                        return null;
                    }
                    return result.ToString();
                }
            }); //end of sqlRetry
        }

        /// <summary>
        /// Returns the additional database id for a given PKBRAND (where the additional database is a vendors)
        /// </summary>
        /// <param name="PKVendorBackendName"></param>
        /// <returns>The additional database ID - or 0 if there is no match</returns>
        public int GetAdditionalDataBaseID(string PKVendorBackendName)
        {
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[0].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<int>(conn =>
            {
                using (SqlCommand command = new SqlCommand("SELECT ID " +
                                           " FROM AdditionalPartsDatabases " +
                                           " WHERE PKVendorBackendName = N'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(PKVendorBackendName) + "'", conn))
                {
                    command.CommandType = CommandType.Text;

                    object result = command.ExecuteScalar();
                    if (result == null || result == DBNull.Value)
                    {
                        // 0 stands for both "no match" and the main database, so callers cannot
                        // tell them apart.
                        return 0;
                    }
                    return (int)result;
                }
            }
            );
        }

        /// <summary>
        /// Returns the additional database ID for a given PKBRAND (where the additional database is a vendors)
        /// </summary>
        /// <param name="PKBrandID"></param>
        /// <returns>The additional database ID - or 0 if its the brand in the main database, or -1 if there is no match</returns>
        public int GetAdditionalDataBaseID(int PKBrandID)
        {
            //Default response is 0 - this is the main databases
            if (!this.m_bEnableBrands || this.m_oBrands == null || PKBrandID == 0)
            {
                return 0;
            }

            //find our brand
            foreach (Brand b in this.m_oBrands)
            {
                if (b.BrandID == PKBrandID)
                {
                    //If the backend name for the db is null, so must the supplies be so use the default database
                    if (String.IsNullOrEmpty(b.PKVendorBackendName))
                    {
                        return 0;
                    }

                    //If we find the additional database based on the ID then return that
                    foreach (PartsDatabaseInfo info in this.m_AdditionalDatabaseIdToConnection.Values)
                    {
                        if (info.PKVendor == b.PKVendorBackendName)
                        {
                            return info.AdditionalDatabaseID;
                        }
                    }
                    //and if we didnt it means there is certainly some data issue so just bomb out
                    break;
                }
            } //loop to fond matching brand

            return -1;
        }

        #endregion

        #region IDataAccess Members

        public bool IsPartStockPart(Guid clientID, Part part)
        {
            //call the backend proc
            SqlServerRetry sqlRetryPolicy = new SqlServerRetry(this.m_AdditionalDatabaseIdToConnection[part.AdditionalDatabaseID].DatabaseConnectionString);

            return sqlRetryPolicy.ExecuteWithRetry<bool>(conn =>
                {
                    bool isStockPart = false;
                    // Rows with a NULL PartType fail the != comparison in SQL, so they do not
                    // count as stock here. The other stock queries in this class treat NULL as
                    // stock.
                    using (SqlCommand selectCommand = new SqlCommand("SELECT TOP 1 1 FROM PartsToClients WHERE ClientID = @ClientID AND PartID = @PartID AND PartType != @NonStockPartType",
                        conn))
                    {
                        selectCommand.CommandType = CommandType.Text;
                        selectCommand.Parameters.AddWithValue("@ClientID", clientID);
                        selectCommand.Parameters.AddWithValue("@PartID", part.PartID);
                        selectCommand.Parameters.AddWithValue("@NonStockPartType", this.m_AppConfig.NonStockPartType);

                        object result = selectCommand.ExecuteScalar();
                        if (result != null && result != DBNull.Value)
                        {
                            //There is a value in this results. This is a stock item.
                            isStockPart = true;
                        }

                    }
                    return isStockPart;
                }
            ); //end of SqlRetry     
        }

        /// <summary>
        /// Guid.Empty means there is no master client. The part queries then add no master-client
        /// alternative to the client filters.
        /// </summary>
        public Guid MasterClientID { get; set; }

        public CommonLibrary.DiscountInfoList GetDiscounts(int additionalDatabaseId)
        {
            return DataAccessCommon.GetDiscounts(
                additionalDatabaseId,
                this.m_AdditionalDatabaseIdToConnection.Values);
        }

        public CommonLibrary.ClientInfo GetClient(int additionalDatabaseId)
        {
            return DataAccessCommon.GetClient(
                additionalDatabaseId,
                this.m_AdditionalDatabaseIdToConnection.Values);
        }

        #endregion
    }
}
