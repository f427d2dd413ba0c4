/*
 * Loads item, branch, vendor, costing and lookup data from a SQL Server database into one DataSet,
 * with keys and relations, and writes the DataSet's edits back through stored procedures; a
 * second, optional connection adds dealer parts tables whose rows are filled in from the item
 * masters. A caller constructs the class, which opens the connections, then calls
 * GetTrackPointSchemaAndDataSources, edits rows, calls SaveTrackPoint and finally Dispose. Saving
 * works on a GetChanges copy: parent tables are added or updated before child tables, and child
 * deletes run before parent deletes. Several RowUpdated handlers rework each inserted row so that
 * its Original version keeps the pre-save keys and its current version keeps what the procedure
 * returned. The saved tables are then merged back into the caller's DataSet by primary key, item
 * locations are reloaded from the server, and the whole DataSet is accepted.
 */
#region Using statements

using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.SchedulerNET;

#endregion

namespace TrackPointMaintenance
{
    /// <summary>
    /// Holds the main database connection open from construction to Dispose, plus the dealer parts
    /// connection when one was opened. Every command built here runs on one of these two
    /// connections, so loading and saving must happen between construction and Dispose. Commands
    /// built by CreateStoredProcedureCommand take their timeout from the configuration.
    /// </summary>
    public class TrackPointMaintenanceDataAccess
    {
        /// <summary>
        /// Set only when the schema check in the constructor passes. CreateStoredProcedureCommand
        /// reads CommandTimeOut from it, and the SchedulerConfiguration property exposes it.
        /// </summary>
        private SchedulerConfiguration m_oConfig = null;
        /// <summary>
        /// Opened in the constructor and shared by every load and save against the main database.
        /// Dispose closes it and sets it to null.
        /// </summary>
        private SqlConnection m_oFENMEROConnection = null;
        /// <summary>
        /// Stays null unless the user has dealer parts access and a connection string is set.
        /// HasParadigmPlusPartsConnection reads this null check to decide whether parts tables are
        /// loaded and saved.
        /// </summary>
        private SqlConnection m_oParadigmPlusPartsConnection = null;


        /// <summary>
        /// Opens both connections at construction, and they stay open until Dispose. Only the FENMERO
        /// schema is supported, and any other configuration throws before a connection is opened.
        /// The dealer parts connection is opened only when the user has access and a connection
        /// string is configured. Its absence switches off every dealer parts step.
        /// </summary>
        public TrackPointMaintenanceDataAccess(SchedulerConfiguration oConfig, bool UserHasParadigmPlusPartsAccess)
        {
            // Checked first, so a configuration for another schema throws before m_oConfig is set
            // or any connection is opened.
            if (oConfig.UseFENMEROSchema)
            {
                m_oConfig = oConfig;

                // Opened here and not per call, because every later load and save uses this open
                // connection and none of them opens it again.
                m_oFENMEROConnection = new SqlConnection(m_oConfig.FENMEROConnectionString);
                m_oFENMEROConnection.Open();

                // Both conditions must hold. With access but a null or empty connection string,
                // the parts connection stays null and every parts step is skipped.
                if (UserHasParadigmPlusPartsAccess == true && 
                    string.IsNullOrEmpty(m_oConfig.ParadigmPlusPartsConnectionString) == false)
                {
                    m_oParadigmPlusPartsConnection = new SqlConnection(m_oConfig.ParadigmPlusPartsConnectionString);
                    m_oParadigmPlusPartsConnection.Open();
                }
            }
            else
            {
                throw new Exception("The TrackPoint Maintenance activity is only available in Schema 3");
            }
        }

        /// <summary>
        /// Returns the configuration passed to the constructor. Nothing outside the constructor
        /// assigns m_oConfig.
        /// </summary>
        public SchedulerConfiguration SchedulerConfiguration
        {
            get
            {
                return m_oConfig;
            }
        }

        /// <summary>
        /// True exactly when the constructor opened the parts connection.
        /// GetTrackPointSchemaAndDataSources and SaveTrackPoint test it before touching any parts
        /// table, since those tables exist in the DataSet only when it was true at load time.
        /// </summary>
        public bool HasParadigmPlusPartsConnection
        {
            get
            {
                if (m_oParadigmPlusPartsConnection == null)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }

        }

        /// <summary>
        /// Closes both connections. Only the FENMERO field is cleared, so
        /// HasParadigmPlusPartsConnection still returns true after disposal.
        /// </summary>
        public void Dispose()
        {
            if (m_oFENMEROConnection != null)
            {
                m_oFENMEROConnection.Close();
                m_oFENMEROConnection.Dispose();
                m_oFENMEROConnection = null;
            }
            if (m_oParadigmPlusPartsConnection != null)
            {
                m_oParadigmPlusPartsConnection.Close();
                m_oParadigmPlusPartsConnection.Dispose();
            }

        }

        /// <summary>
        /// Builds the DataSet the maintenance screens edit. Each table is filled and keyed by
        /// GetTable, then tied to its parent table with a constrained DataRelation. The order of
        /// calls matters: a relation can only be created once both of its tables exist, and with
        /// EnforceConstraints on, creating a relation checks the rows already loaded. Lookup lists
        /// follow, each with a blank first row. The dealer parts tables come last because they read
        /// item masters, discounts, the limited item list and units of measure.
        /// </summary>
        public DataSet GetTrackPointSchemaAndDataSources()
        {
            System.Data.DataSet dsTrackPoint = new DataSet();

            // Set on before any relation is added. Each DataRelation created with constraints
            // therefore checks the existing child rows at once, and throws if one holds a key that
            // no parent row has.
            dsTrackPoint.EnforceConstraints = true;

            // Item masters are loaded first because they are the parent side of four relations
            // below and of the parts relation.
            GetItemMasters(dsTrackPoint);
            // A second, separate table of item masters with no relation to the others.
            // UpdateParadigmPlusPartFromItemMaster searches it by ID to find a replacement item's
            // code.
            GetItemMastersLimitedInfo(dsTrackPoint);

            // Loaded with no key columns, so this table gets no primary key and no auto-increment
            // column. Without a primary key a Merge would append rows instead of matching them,
            // and SaveTrackPoint clears and refills this table instead of merging it.
            GetItemLocations(dsTrackPoint);

            // Passing true creates a ForeignKeyConstraint on the child ItemMasterID column, whose
            // default rules cascade key changes and deletes from a parent row to its children. It
            // also adds a unique constraint on the parent ID column if none exists.
            DataRelation oRelation = new DataRelation(SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION,
                dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["ID"],
                dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Columns["ItemMasterID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            // Vendor part locations are keyed on WarehouseID. They are related here to item
            // masters, and below to branches and vendors once those tables are loaded.
            GetVendorPartLocations(dsTrackPoint);

            oRelation = new DataRelation(SharedConstants.ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION,
                dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["ID"],
                dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Columns["ItemMasterID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            // UpdateParadigmPlusPartFromItemMaster later reads units of measure back through this
            // relation.
            GetUnitsOfMeasure(dsTrackPoint);

            oRelation = new DataRelation(SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION,
                dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["ID"],
                dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Columns["ItemMasterID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            // Standard costs get an auto-increment ID like item masters, so new cost rows are
            // numbered -1, -2 and so on until saved.
            GetStandardCosting(dsTrackPoint, true);

            oRelation = new DataRelation(SharedConstants.ITEMMASTERS_TO_STANDARDCOSTING_RELATION,
                dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["ID"],
                dsTrackPoint.Tables[SharedConstants.STANDARDCOSTING_TABLE].Columns["ItemMasterID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            // Parent branches are loaded before the relation that makes them the parent of
            // branches. A branch with a null ParentBranchID passes that constraint, because a
            // foreign key does not check nulls.
            GetParentBranches(dsTrackPoint);

            // With true, a blank branch with BranchID 0 is put first. It is inserted before the
            // branch relations are created, so it already counts as a parent row when they check
            // item locations and vendor part locations.
            GetBranches(dsTrackPoint, true);

            oRelation = new DataRelation(SharedConstants.BRANCHES_TO_ITEMLOCATIONS_RELATION,
                dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].Columns["BranchID"],
                dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Columns["BranchID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            oRelation = new DataRelation(SharedConstants.PARENTBRANCHES_TO_BRANCHES_RELATION,
                dsTrackPoint.Tables[SharedConstants.PARENTBRANCHES_TABLE].Columns["BranchID"],
                dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].Columns["ParentBranchID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            oRelation = new DataRelation(SharedConstants.BRANCHES_TO_VENDORPARTLOCATIONS_RELATION,
                dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].Columns["BranchID"],
                dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Columns["BranchID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            // Vendors get a blank row with VendorID 0 before the vendor relation is created, in
            // the same way as branches.
            GetVendors(dsTrackPoint, true);

            oRelation = new DataRelation(SharedConstants.VENDORS_TO_VENDORPARTLOCATIONS_RELATION,
                dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE].Columns["VendorID"],
                dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Columns["VendorID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            GetItemGroups(dsTrackPoint, true);

            // Item masters are the child side here, so their GroupID values are checked against
            // the groups just loaded, including the blank GroupID 0 row.
            oRelation = new DataRelation(SharedConstants.ITEMGROUPS_TO_ITEMMASTERS_RELATION,
                            dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE].Columns["GroupID"],
                            dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["GroupID"], true);
            dsTrackPoint.Relations.Add(oRelation);

            // Lookup lists are plain text queries with NOLOCK hints, which read without waiting on
            // locks and can see uncommitted rows. One command and one adapter are reused by
            // changing CommandText. These tables get no primary key, since Fill is not asked to
            // add key information.
            SqlCommand oCmd = new SqlCommand("SELECT DiscountID, DiscountName FROM dbo.Discounts WITH (NOLOCK) ORDER BY DiscountName", m_oFENMEROConnection);
            SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
            oAdapter.Fill(dsTrackPoint, SharedConstants.DISCOUNT_TABLE);

            oCmd.CommandText = "SELECT BrandID, DisplayName FROM dbo.Brands WITH (NOLOCK) ORDER BY DisplayName";
            oAdapter.Fill(dsTrackPoint, SharedConstants.BRANDS_TABLE);

            // Only Brands checks for rows before adding its blank row. The lists below get one
            // even when their query returned nothing, so an empty Companies result still ends with
            // one row.
            if (dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE] != null &&
                dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].Rows != null &&
                dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].Rows.Count > 0)
            {
                // The blank row goes to index 0 so that a bound list shows it first. AcceptChanges
                // makes it Unchanged, so GetChanges never hands it to a save.
                DataRow oBrandsTableRow = dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].NewRow();
                oBrandsTableRow["BrandID"] = -1;
                oBrandsTableRow["DisplayName"] = " ";
                dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].Rows.InsertAt(oBrandsTableRow, 0);
                dsTrackPoint.Tables[SharedConstants.BRANDS_TABLE].AcceptChanges();
            }

            oCmd.CommandText = "SELECT CompanyID, Name FROM dbo.Companies WITH (NOLOCK) ORDER BY Name";
            oAdapter.Fill(dsTrackPoint, SharedConstants.COMPANIES_TABLE);
            DataRow oCompaniesTableRow = dsTrackPoint.Tables[SharedConstants.COMPANIES_TABLE].NewRow();
            oCompaniesTableRow["CompanyID"] = -1;
            oCompaniesTableRow["Name"] = " ";
            dsTrackPoint.Tables[SharedConstants.COMPANIES_TABLE].Rows.InsertAt(oCompaniesTableRow, 0);
            dsTrackPoint.Tables[SharedConstants.COMPANIES_TABLE].AcceptChanges();

            oCmd.CommandText = "SELECT MultiSiteID, MultiSiteName FROM dbo.MultiSites WITH (NOLOCK) ORDER BY MultiSiteName";
            oAdapter.Fill(dsTrackPoint, SharedConstants.MULTISITES_TABLE);
            oCompaniesTableRow = dsTrackPoint.Tables[SharedConstants.MULTISITES_TABLE].NewRow();
            // The blank key differs per list: -1 for brands and companies, Guid.Empty here, DBNull
            // for vendor terms and integration groups, and 0 for currencies.
            oCompaniesTableRow["MultiSiteID"] = Guid.Empty;
            oCompaniesTableRow["MultiSiteName"] = " ";
            dsTrackPoint.Tables[SharedConstants.MULTISITES_TABLE].Rows.InsertAt(oCompaniesTableRow, 0);
            dsTrackPoint.Tables[SharedConstants.MULTISITES_TABLE].AcceptChanges();

            // The list is sorted by Terms, a column that is not selected. SQL Server permits
            // ordering by a column outside the select list when DISTINCT is not used.
            oCmd.CommandText = "SELECT VendorTermsID, VendorTermsCode FROM dbo.VendorTerms WITH (NOLOCK) ORDER BY Terms";
            oAdapter.Fill(dsTrackPoint, SharedConstants.VENDORTERMS_TABLE);
            oCompaniesTableRow = dsTrackPoint.Tables[SharedConstants.VENDORTERMS_TABLE].NewRow();
            oCompaniesTableRow["VendorTermsID"] = DBNull.Value;
            oCompaniesTableRow["VendorTermsCode"] = "";
            dsTrackPoint.Tables[SharedConstants.VENDORTERMS_TABLE].Rows.InsertAt(oCompaniesTableRow, 0);
            dsTrackPoint.Tables[SharedConstants.VENDORTERMS_TABLE].AcceptChanges();

            oCmd.CommandText = "SELECT CurrencyID, CurrencyName, Status FROM dbo.Currencies WITH (NOLOCK) ORDER BY CurrencyName";
            oAdapter.Fill(dsTrackPoint, SharedConstants.CURRENCIES_TABLE);
            oCompaniesTableRow = dsTrackPoint.Tables[SharedConstants.CURRENCIES_TABLE].NewRow();
            oCompaniesTableRow["CurrencyID"] = 0;
            oCompaniesTableRow["CurrencyName"] = "";
            dsTrackPoint.Tables[SharedConstants.CURRENCIES_TABLE].Rows.InsertAt(oCompaniesTableRow, 0);
            dsTrackPoint.Tables[SharedConstants.CURRENCIES_TABLE].AcceptChanges();

            // Integration groups carry only a name, so their blank row is a null GroupName.
            oCmd.CommandText = "SELECT GroupName FROM dbo.IntegrationGroups WITH (NOLOCK) ORDER BY GroupName";
            oAdapter.Fill(dsTrackPoint, SharedConstants.INTEGRATIONGROUPS_TABLE);
            oCompaniesTableRow = dsTrackPoint.Tables[SharedConstants.INTEGRATIONGROUPS_TABLE].NewRow();
            oCompaniesTableRow["GroupName"] = DBNull.Value;
            dsTrackPoint.Tables[SharedConstants.INTEGRATIONGROUPS_TABLE].Rows.InsertAt(oCompaniesTableRow, 0);
            dsTrackPoint.Tables[SharedConstants.INTEGRATIONGROUPS_TABLE].AcceptChanges();

            // Done last because the parts step adds a relation on item masters and, for each part,
            // reads the discount list, the limited item masters and units of measure, all loaded
            // above.
            if (this.HasParadigmPlusPartsConnection == true)
            {
                GetParadigmPlusPartsTables(dsTrackPoint);
            }
            
            return dsTrackPoint;
        }

        /// <summary>
        /// Refills the five item-related tables in the same order as the main load, but adds no
        /// relations and no limited-info table. Each GetTable call keeps the rows the user has
        /// modified.
        /// </summary>
        private void GetAllItemMasterRelatedData(System.Data.DataSet dsTrackPoint)
        {
            GetItemMasters(dsTrackPoint);
            GetItemLocations(dsTrackPoint);
            GetVendorPartLocations(dsTrackPoint);
            GetUnitsOfMeasure(dsTrackPoint);
            GetStandardCosting(dsTrackPoint, true);
        }


        /// <summary>
        /// Keyed on ID, and the key auto-increments, so rows added in the DataSet get negative IDs
        /// until a save brings back the server's values.
        /// </summary>
        private void GetItemMasters(System.Data.DataSet dsTrackPoint)
        {
            const string SQLCMD = "GetAllItemMastersForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.ITEMMASTERS_TABLE, new string[] { "ID" }, SharedConstants.ITEMMASTERS_PK, true);

        }

        /// <summary>
        /// Uses the same constraint name as the item masters key. Constraint names only need to be
        /// unique within one table, so both tables can hold it.
        /// </summary>
        private void GetItemMastersLimitedInfo(System.Data.DataSet dsTrackPoint)
        {
            const string SQLCMD = "GetAllItemMastersLimitedInfo";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.ITEMMASTERS_LIMITED_INFO_TABLE, new string[] { "ID" }, SharedConstants.ITEMMASTERS_PK, true);

        }

        private void GetItemLocations(System.Data.DataSet dsTrackPoint)
        {
            const string SQLCMD = "GetAllItemLocationsForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.ITEMLOCATIONS_TABLE, null, SharedConstants.ITEMLOCATIONS_PK, false);

        }

        /// <summary>
        /// The key is WarehouseID alone, so that column is also the auto-increment column for new
        /// rows.
        /// </summary>
        private void GetVendorPartLocations(System.Data.DataSet dsTrackPoint)
        {
            const string SQLCMD = "GetAllVendorPartLocationsForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.VENDORPARTLOCATIONS_TABLE, new string[] { "WarehouseID" },
                SharedConstants.VENDORPARTLOCATIONS_PK, true);

        }

        /// <summary>
        /// Keyed on UnitID, which auto-increments for new units.
        /// </summary>
        private void GetUnitsOfMeasure(System.Data.DataSet dsTrackPoint)
        {
            const string SQLCMD = "GetAllUnitsOfMeasureForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.UNITSOFMEASURE_TABLE, new string[] { "UnitID" },
                SharedConstants.UNITSOFMEASURE_PK, true);

        }

        private void GetStandardCosting(System.Data.DataSet dsTrackPoint, bool ReturnRecords)
        {
            const string SQLCMD = "GetAllStandardCostingForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.STANDARDCOSTING_TABLE, new string[] { "ID" },
                SharedConstants.STANDARDCOSTING_PK, true);

        }

        /// <summary>
        /// Keyed on BranchID, which auto-increments, like the branches table.
        /// </summary>
        private void GetParentBranches(System.Data.DataSet dsTrackPoint)
        {
            const string SQLCMD = "GetParentBranchInfo";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.PARENTBRANCHES_TABLE, new string[] { "BranchID" },
                SharedConstants.PARENTBRANCHES_PK, true);

        }

        /// <summary>
        /// With AddBlankRow, only the blank row is accepted. Pending states of any other rows in
        /// the table are left as they were.
        /// </summary>
        private void GetBranches(System.Data.DataSet dsTrackPoint, bool AddBlankRow)
        {
            const string SQLCMD = "GetAllBranchesForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.BRANCHES_TABLE, new string[] { "BranchID" },
                SharedConstants.BRANCHES_PK, true);

            if (AddBlankRow == true)
            {
                DataRow oNewRow = dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].NewRow();
                oNewRow["BranchID"] = 0;
                oNewRow["Name"] = " ";
                dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].Rows.InsertAt(oNewRow, 0);
                dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].Rows[0].AcceptChanges();
            }
        }

        /// <summary>
        /// The blank vendor has VendorID 0 and empty strings in its name, address and phone fields.
        /// Columns not set here keep their column default.
        /// </summary>
        private void GetVendors(System.Data.DataSet dsTrackPoint, bool AddBlankRow)
        {
            const string SQLCMD = "GetAllVendorsForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.VENDORS_TABLE, new string[] { "VendorID" },
                SharedConstants.VENDORS_PK, true);

            if (AddBlankRow == true)
            {
                DataRow oNewRow = dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE].NewRow();
                oNewRow["VendorID"] = 0;
                oNewRow["Name"] = "";
                oNewRow["Address1"] = "";
                oNewRow["Address2"] = "";
                oNewRow["City"] = "";
                oNewRow["State"] = "";
                oNewRow["Zip"] = "";
                oNewRow["Phone"] = "";
                oNewRow["Fax"] = "";
                dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE].Rows.InsertAt(oNewRow, 0);
                dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE].Rows[0].AcceptChanges();
            }
        }

        /// <summary>
        /// The blank group has GroupID 0 and an empty Name, and is accepted on its own like the
        /// blank branch.
        /// </summary>
        private void GetItemGroups(System.Data.DataSet dsTrackPoint, bool AddBlankRow)
        {
            const string SQLCMD = "GetAllItemGroupsForMaintenance";
            GetTable(dsTrackPoint, SQLCMD, SharedConstants.ITEMGROUPS_TABLE, new string[] { "GroupID" },
                SharedConstants.ITEMGROUPS_PK, true);

            if (AddBlankRow == true)
            {
                DataRow oNewRow = dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE].NewRow();
                oNewRow["GroupID"] = 0;
                oNewRow["Name"] = "";
                dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE].Rows.InsertAt(oNewRow, 0);
                dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE].Rows[0].AcceptChanges();
            }
        }

        /// <summary>
        /// Loads the dealer parts table from the parts connection, links it to item masters by
        /// code, refreshes every part from its item master, and loads four lookup lists. Its single
        /// caller runs it only when the parts connection is open, after item masters, discounts,
        /// the limited item list and units of measure are in the DataSet.
        /// </summary>
        private void GetParadigmPlusPartsTables(DataSet TrackPointData)
        {
            // A text query, so the eight-argument GetTable is called with CommandType.Text and the
            // parts connection instead of the stored-procedure default. ID becomes the
            // auto-increment key.
            const string SQLCMD = "SELECT * FROM dbo.Parts WITH (NOLOCK)";
            GetTable(TrackPointData, SQLCMD, SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE, new string[] { "ID" },
                SharedConstants.PARADIGMPLUSPARTS_PK, true, m_oParadigmPlusPartsConnection, CommandType.Text);

            DataRelation oRelation = null;
            // Created without constraints, so item master codes need not be unique and a part
            // whose PartNumber matches no code is still allowed. Such a part has no parent row,
            // and the refresh below copies nothing into it.
            oRelation = new DataRelation(SharedConstants.ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION,
                TrackPointData.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["Code"],
                TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Columns["PartNumber"], false);
            TrackPointData.Relations.Add(oRelation);

            // Each part is refreshed with AcceptChanges true, so the copied item master values
            // count as the loaded state and GetChanges does not report them as edits.
            for (int i = 0; i < TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Rows.Count; i++ )
            {
                DataRow oPart = TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Rows[i];
                UpdateParadigmPlusPartFromItemMaster(ref oPart, TrackPointData, true);
            }
                

            SqlDataAdapter oAdapter = null;
            SqlCommand oCmd = null;
            DataRow oNewRow = null;

            // These lookups come from the parts database over the same connection, reusing one
            // command and one adapter by changing CommandText. The queries set no sort order.
            oCmd = new SqlCommand("SELECT ID, BrandName FROM dbo.Brands WITH (NOLOCK)", m_oParadigmPlusPartsConnection);
            oAdapter = new SqlDataAdapter(oCmd);
            oAdapter.Fill(TrackPointData, SharedConstants.PARADIGMPLUSPARTS_BRANDS_TABLE);

            // A blank row with a null ID is put at the top of each list that has rows, so that a
            // part can have no selection. Unlike the FENMERO lists, these rows are not accepted and so
            // remain Added.
            if (TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_BRANDS_TABLE].Rows.Count > 0)
            {
                oNewRow = TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_BRANDS_TABLE].NewRow();
                oNewRow["ID"] = DBNull.Value;
                oNewRow["BrandName"] = string.Empty;
                TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_BRANDS_TABLE].Rows.InsertAt(oNewRow, 0);
            }

            oCmd.CommandText = "SELECT ID, ProductName FROM dbo.Products WITH (NOLOCK)";
            oAdapter.Fill(TrackPointData, SharedConstants.PARADIGMPLUSPARTS_PRODUCTS_TABLE);

            if (TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PRODUCTS_TABLE].Rows.Count > 0)
            {
                oNewRow = TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PRODUCTS_TABLE].NewRow();
                oNewRow["ID"] = DBNull.Value;
                oNewRow["ProductName"] = string.Empty;
                TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_PRODUCTS_TABLE].Rows.InsertAt(oNewRow, 0);
            }

            oCmd.CommandText = "SELECT ID, StyleShapeName FROM dbo.StylesShapes WITH (NOLOCK)";
            oAdapter.Fill(TrackPointData, SharedConstants.PARADIGMPLUSPARTS_STYLESSHAPES_TABLE);

            if (TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_STYLESSHAPES_TABLE].Rows.Count > 0)
            {
                oNewRow = TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_STYLESSHAPES_TABLE].NewRow();
                oNewRow["ID"] = DBNull.Value;
                oNewRow["StyleShapeName"] = string.Empty;
                TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_STYLESSHAPES_TABLE].Rows.InsertAt(oNewRow, 0);
            }

            oCmd.CommandText = "SELECT ID, CatalogName FROM dbo.Catalogs WITH (NOLOCK)";
            oAdapter.Fill(TrackPointData, SharedConstants.PARADIGMPLUSPARTS_CATALOGS_TABLE);

            if (TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_CATALOGS_TABLE].Rows.Count > 0)
            {
                oNewRow = TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_CATALOGS_TABLE].NewRow();
                oNewRow["ID"] = DBNull.Value;
                oNewRow["CatalogName"] = string.Empty;
                TrackPointData.Tables[SharedConstants.PARADIGMPLUSPARTS_CATALOGS_TABLE].Rows.InsertAt(oNewRow, 0);
            }



        }

        /// <summary>
        /// Loads from the FENMERO connection by stored procedure.
        /// </summary>
        private void GetTable(System.Data.DataSet dsTrackPoint, string sCmd, string sTableName, string[] sPrimaryKeyColumnNames,
            string sPrimaryKey, bool AutoIncrementPrimaryKey)
        {
            GetTable(dsTrackPoint, sCmd, sTableName, sPrimaryKeyColumnNames, sPrimaryKey, AutoIncrementPrimaryKey,
                m_oFENMEROConnection, CommandType.StoredProcedure);
        }

        /// <summary>
        /// Fills one table and, on the first load, gives it a named primary key. A refill keeps the
        /// user's pending edits: rows in Modified state are copied aside, the table is refilled,
        /// and the copies are merged back over the fresh values. Passing null key columns skips the
        /// key and auto-increment setup.
        /// </summary>
        private void GetTable(System.Data.DataSet dsTrackPoint, string sCmd, string sTableName, string[] sPrimaryKeyColumnNames,
            string sPrimaryKey, bool AutoIncrementPrimaryKey, SqlConnection Connection, CommandType CommandType)
        {
            System.Data.DataTable dtSaveModified = null;
            // On the first load the table does not exist yet, so there is nothing to copy aside.
            if (dsTrackPoint.Tables[sTableName] != null)
            {
                // GetChanges(Modified) returns a copy holding only the edited rows, or null when
                // there are none.
                dtSaveModified = dsTrackPoint.Tables[sTableName].GetChanges(System.Data.DataRowState.Modified);
            }

            SqlCommand oCmd = new SqlCommand(sCmd, Connection);
            oCmd.CommandType = CommandType;
            SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
            // Add creates any missing table or column but no key information, which is why the
            // primary key is added by hand below.
            oAdapter.MissingSchemaAction = MissingSchemaAction.Add;
            // When the table already has a primary key, Fill updates the row with a matching key
            // in place instead of adding a second one. Without a key, every fetched row is
            // appended.
            oAdapter.Fill(dsTrackPoint, sTableName);

            if (dtSaveModified != null)
            {
                // With preserveChanges false, the saved rows' values overwrite the refreshed ones,
                // so an edit made before the refill survives it and the row still shows as
                // Modified. For example, a row edited from Cost 5 to 6 is refilled with 5 and then
                // merged back to 6.
                dsTrackPoint.Merge(dtSaveModified, false, MissingSchemaAction.Add);
            }

            // The constraint is looked up by name, so a refill of a table that already has its key
            // skips this block. A null column list also skips it.
            if (dsTrackPoint.Tables[sTableName] != null &&
                dsTrackPoint.Tables[sTableName].Constraints.Contains(sPrimaryKey) == false && sPrimaryKeyColumnNames != null)
            {
                DataColumn[] colPK = new DataColumn[sPrimaryKeyColumnNames.Length];
                for (int ictrCol = 0; ictrCol < sPrimaryKeyColumnNames.Length; ictrCol++)
                {
                    colPK[ictrCol] = dsTrackPoint.Tables[sTableName].Columns[sPrimaryKeyColumnNames[ictrCol]];
                }

                // Passing true makes this the table's primary key. Adding it throws if the loaded
                // rows already hold a duplicate or null key.
                dsTrackPoint.Tables[sTableName].Constraints.Add(sPrimaryKey, colPK, true);
                // Only the first key column is made auto-increment. A seed and step of -1 number
                // new rows downward, so three added rows get -1, -2 and -3.
                if (AutoIncrementPrimaryKey == true)
                {
                    dsTrackPoint.Tables[sTableName].Columns[colPK[0].ColumnName].AutoIncrementSeed = -1;
                    dsTrackPoint.Tables[sTableName].Columns[colPK[0].ColumnName].AutoIncrementStep = -1;
                    dsTrackPoint.Tables[sTableName].Columns[colPK[0].ColumnName].AutoIncrement = true;
                }

            }

        }

        /// <summary>
        /// Asks the procedure whether a part code is already in use and returns its answer as a
        /// bool. The item master ID is sent only when given; with null, the parameter is left out
        /// of the call altogether.
        /// </summary>
        public bool CheckForExistingPartCode(string sPartCode, int? iItemMasterID)
        {
            bool RetVal = false;

            SqlCommand oCmd = CreateStoredProcedureCommand("CheckForExistingPartCode");
            oCmd.Parameters.AddWithValue("@PartCode", sPartCode);
            if (iItemMasterID != null)
            {
                oCmd.Parameters.AddWithValue("@ItemMasterID", iItemMasterID);
            }

            // ExecuteScalar gives the first column of the first row, or null when no row comes
            // back. Convert.ToBoolean turns null into false, and a number into true when it is
            // non-zero.
            RetVal = Convert.ToBoolean(oCmd.ExecuteScalar());
            return RetVal;
        }


        /// <summary>
        /// Saves only what changed. A GetChanges copy is sent table by table, with parents added or
        /// updated before children and deleted after them. Each saved table of the copy is then
        /// merged back into the caller's DataSet, which is finally accepted so its rows read as
        /// Unchanged. No SqlTransaction is used here, so if a later step throws, commands already
        /// executed are not rolled back by this method and the caller's DataSet is not merged.
        /// </summary>
        public void SaveTrackPoint(System.Data.DataSet dsTrackPoint)
        {
            // GetChanges returns a separate DataSet with the same schema and relations, holding
            // the changed rows, or null when nothing changed. All save steps work on this copy,
            // not on the caller's DataSet.
            System.Data.DataSet dsChanges = dsTrackPoint.GetChanges();

            if (dsChanges != null)
            {
                // Vendors, branches and item groups go first because item masters, locations and
                // vendor part locations refer to them.
                AddUpdateVendors(dsChanges);

                // Parent branches are saved before branches, which refer to them through
                // ParentBranchID.
                AddUpdateParentBranches(dsChanges);
                AddUpdateBranches(dsChanges);

                AddUpdateItemGroups(dsChanges);
                // Item masters are saved before item locations, vendor part locations, units of
                // measure and standard costs, all of which carry ItemMasterID.
                AddUpdateItemMasters(dsChanges);
                AddUpdateItemLocations(dsChanges);
                // Each child table's deletes run as a separate step after its adds and updates.
                DeleteItemLocations(dsChanges);

                AddUpdateVendorPartLocations(dsChanges);
                DeleteVendorPartLocations(dsChanges);

                
                AddUpdateUnitsOfMeasure(dsChanges);

                AddUpdateStandardCosting(dsChanges);
                DeleteStandardCosting(dsChanges);

                // Parts are saved after item masters, and only when the parts tables were loaded
                // over a parts connection.
                if (this.HasParadigmPlusPartsConnection == true)
                {
                    SaveParadigmPlusParts(dsChanges);
                }

                // Parent deletes run last and in child-to-parent order: item groups, then
                // branches, then parent branches. By then every table that refers to them has been
                // saved.
                DeleteItemGroups(dsChanges);
                DeleteBranches(dsChanges);
                DeleteParentBranches(dsChanges);

                // Constraints are switched off while tables are merged one at a time, so that a
                // merge cannot fail on a relation whose other table has not been merged yet.
                dsTrackPoint.EnforceConstraints = false;
                // DataTable.Merge finds each target row by primary key, using a source row's
                // Original version when it has one. A row whose Original key is -2 and whose
                // current key is 31 therefore updates the caller's -2 row to 31.
                dsTrackPoint.Tables[SharedConstants.VENDORS_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.VENDORS_TABLE]);

                dsTrackPoint.Tables[SharedConstants.PARENTBRANCHES_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE]);
                dsTrackPoint.Tables[SharedConstants.BRANCHES_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.BRANCHES_TABLE]);

                dsTrackPoint.Tables[SharedConstants.ITEMGROUPS_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE]);
                dsTrackPoint.Tables[SharedConstants.ITEMMASTERS_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.ITEMMASTERS_TABLE]);
                // Item locations have no primary key, so instead of being merged the table is
                // emptied and refilled from the server. The refill also brings in what the
                // quantity recalculation and the location deletes changed.
                dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Clear();
                GetItemLocations(dsTrackPoint);

                dsTrackPoint.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE]);

                dsTrackPoint.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE]);

                dsTrackPoint.Tables[SharedConstants.STANDARDCOSTING_TABLE].Merge(
                    dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE]);

                if (this.HasParadigmPlusPartsConnection == true)
                {
                    dsTrackPoint.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Merge(
                        dsChanges.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE]);
                }

                // Accepting removes the caller's rows still marked Deleted and marks every
                // remaining row Unchanged, including the blank list rows.
                dsTrackPoint.AcceptChanges();
                // Turning constraints back on rechecks every relation and key in the DataSet, and
                // throws ConstraintException if any row now breaks one.
                dsTrackPoint.EnforceConstraints = true;

            }
        }



        private void AddUpdateVendors(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();
            
            // The shared handler stops the adapter from accepting inserted rows, so they stay
            // Added in the changes copy.
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);
            
            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveVendor");
            // Source column names such as "name" and "state" differ in case from the table's
            // columns. DataTable column lookup ignores case unless two columns differ only by
            // case, so these names still match.
            oInsertCmd.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 200, "name"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ContactName", SqlDbType.VarChar, 200, "ContactName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@address1", SqlDbType.VarChar, 200, "address1"));
            oInsertCmd.Parameters.Add(new SqlParameter("@address2", SqlDbType.VarChar, 200, "address2"));
            oInsertCmd.Parameters.Add(new SqlParameter("@city", SqlDbType.VarChar, 50, "city"));
            oInsertCmd.Parameters.Add(new SqlParameter("@State", SqlDbType.VarChar, 5, "state"));
            oInsertCmd.Parameters.Add(new SqlParameter("@zip", SqlDbType.VarChar, 10, "zip"));
            oInsertCmd.Parameters.Add(new SqlParameter("@phone", SqlDbType.VarChar, 20, "phone"));
            oInsertCmd.Parameters.Add(new SqlParameter("@fax", SqlDbType.VarChar, 20, "fax"));
            oInsertCmd.Parameters.Add(new SqlParameter("@email", SqlDbType.VarChar, 100, "email"));
            oInsertCmd.Parameters.Add(new SqlParameter("@VendorNumber", SqlDbType.VarChar, 50, "VendorNumber"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APName", SqlDbType.VarChar, 200, "APName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APaddress1", SqlDbType.VarChar, 200, "APaddress1"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APaddress2", SqlDbType.VarChar, 200, "APaddress2"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APcity", SqlDbType.VarChar, 50, "APcity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APState", SqlDbType.VarChar, 5, "APState"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APzip", SqlDbType.VarChar, 10, "APzip"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APphone", SqlDbType.VarChar, 20, "APphone"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APfax", SqlDbType.VarChar, 20, "APfax"));
            oInsertCmd.Parameters.Add(new SqlParameter("@APVendorNumber", SqlDbType.VarChar, 50, "APVendorNumber"));
            oInsertCmd.Parameters.Add(new SqlParameter("@CurrencyID", SqlDbType.Int, 0, "CurrencyID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IntegrationAssembly", SqlDbType.VarChar, 200, "IntegrationAssembly"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IntegrationClass", SqlDbType.VarChar, 200, "IntegrationClass"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IntegrationFilePath", SqlDbType.VarChar, 200, "IntegrationFilePath"));
            oInsertCmd.Parameters.Add(new SqlParameter("@POFaxEmailMethod", SqlDbType.TinyInt, 0, "POFaxEmailMethod"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MaxTotalPurchaseOrderCost", SqlDbType.Money, 0, "MaxTotalPurchaseOrderCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@VendorTermsID", SqlDbType.Int, 0, "VendorTermsID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IntegrationGroup", SqlDbType.VarChar, 10, "IntegrationGroup"));
            // Values in the procedure's first returned row are written into the same-named columns
            // of the inserted row, so a returned VendorID, for example, replaces the row's client
            // key.
            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            oAdapter.InsertCommand = oInsertCmd;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveVendor");
            oUpdateCmd.Parameters.Add(new SqlParameter("@VendorID", SqlDbType.Int, 0, "VendorID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 200, "name"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ContactName", SqlDbType.VarChar, 200, "ContactName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@address1", SqlDbType.VarChar, 200, "address1"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@address2", SqlDbType.VarChar, 200, "address2"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@city", SqlDbType.VarChar, 50, "city"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@State", SqlDbType.VarChar, 5, "state"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@zip", SqlDbType.VarChar, 10, "zip"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@phone", SqlDbType.VarChar, 20, "phone"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@fax", SqlDbType.VarChar, 20, "fax"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@email", SqlDbType.VarChar, 100, "email"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@VendorNumber", SqlDbType.VarChar, 50, "VendorNumber"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APName", SqlDbType.VarChar, 200, "APName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APaddress1", SqlDbType.VarChar, 200, "APaddress1"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APaddress2", SqlDbType.VarChar, 200, "APaddress2"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APcity", SqlDbType.VarChar, 50, "APcity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APState", SqlDbType.VarChar, 5, "APState"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APzip", SqlDbType.VarChar, 10, "APzip"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APphone", SqlDbType.VarChar, 20, "APphone"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APfax", SqlDbType.VarChar, 20, "APfax"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@APVendorNumber", SqlDbType.VarChar, 50, "APVendorNumber"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@CurrencyID", SqlDbType.Int, 0, "CurrencyID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IntegrationAssembly", SqlDbType.VarChar, 200, "IntegrationAssembly"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IntegrationClass", SqlDbType.VarChar, 200, "IntegrationClass"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IntegrationFilePath", SqlDbType.VarChar, 200, "IntegrationFilePath"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@POFaxEmailMethod", SqlDbType.TinyInt, 0, "POFaxEmailMethod"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MaxTotalPurchaseOrderCost", SqlDbType.Money, 0, "MaxTotalPurchaseOrderCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@VendorTermsID", SqlDbType.Int, 0, "VendorTermsID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IntegrationGroup", SqlDbType.VarChar, 10, "IntegrationGroup"));
            oAdapter.UpdateCommand = oUpdateCmd;

            // Modified rows are sent before Added ones. Each Update call gets the rows of one row
            // state, picked through Select with an empty filter and an empty sort.
            if (dsChanges.Tables[SharedConstants.VENDORS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.VENDORS_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.VENDORS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.VENDORS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);
        }


        private void AddUpdateParentBranches(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveParentBranch");
            oInsertCmd.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 50, "name"));
            oInsertCmd.Parameters.Add(new SqlParameter("@address1", SqlDbType.VarChar, 50, "address1"));
            oInsertCmd.Parameters.Add(new SqlParameter("@address2", SqlDbType.VarChar, 50, "address2"));
            oInsertCmd.Parameters.Add(new SqlParameter("@city", SqlDbType.VarChar, 50, "city"));
            oInsertCmd.Parameters.Add(new SqlParameter("@zip", SqlDbType.VarChar, 10, "zip"));
            oInsertCmd.Parameters.Add(new SqlParameter("@countryid", SqlDbType.Int, 0, "countryid"));
            oInsertCmd.Parameters.Add(new SqlParameter("@phone", SqlDbType.VarChar, 20, "phone"));
            oInsertCmd.Parameters.Add(new SqlParameter("@fax", SqlDbType.VarChar, 20, "fax"));
            oInsertCmd.Parameters.Add(new SqlParameter("@email", SqlDbType.VarChar, 100, "email"));
            oInsertCmd.Parameters.Add(new SqlParameter("@isactive", SqlDbType.Bit, 0, "isactive"));
            oInsertCmd.Parameters.Add(new SqlParameter("@companyid", SqlDbType.Int, 0, "companyid"));
            oInsertCmd.Parameters.Add(new SqlParameter("@branchcode", SqlDbType.VarChar, 10, "branchcode"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BoneyardDefaultGroupID", SqlDbType.Int, 0, "BoneyardDefaultGroupID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BoneyardDefaultLocationID", SqlDbType.Int, 0, "BoneyardDefaultLocationID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DefaultBranch", SqlDbType.Bit, 0, "DefaultBranch"));
            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            oAdapter.InsertCommand = oInsertCmd;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveParentBranch");
            oUpdateCmd.Parameters.Add(new SqlParameter("@branchid", SqlDbType.Int, 0, "branchid"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 50, "name"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@address1", SqlDbType.VarChar, 50, "address1"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@address2", SqlDbType.VarChar, 50, "address2"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@city", SqlDbType.VarChar, 50, "city"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@zip", SqlDbType.VarChar, 10, "zip"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@countryid", SqlDbType.Int, 0, "countryid"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@phone", SqlDbType.VarChar, 20, "phone"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@fax", SqlDbType.VarChar, 20, "fax"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@email", SqlDbType.VarChar, 100, "email"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@isactive", SqlDbType.Bit, 0, "isactive"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@companyid", SqlDbType.Int, 0, "companyid"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@branchcode", SqlDbType.VarChar, 10, "branchcode"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BoneyardDefaultGroupID", SqlDbType.Int, 0, "BoneyardDefaultGroupID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BoneyardDefaultLocationID", SqlDbType.Int, 0, "BoneyardDefaultLocationID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DefaultBranch", SqlDbType.Bit, 0, "DefaultBranch"));
            oAdapter.UpdateCommand = oUpdateCmd;

            if (dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);
        }

        /// <summary>
        /// No RowUpdated handler is attached, so after each successful delete the adapter accepts
        /// the row and it is removed from the changes copy.
        /// </summary>
        private void DeleteParentBranches(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            SqlCommand oDeleteCmd = CreateStoredProcedureCommand("DeleteParentBranch");
            oDeleteCmd.Parameters.Add(new SqlParameter("@branchid", SqlDbType.Int, 0, "branchid"));
            oAdapter.DeleteCommand = oDeleteCmd;

            if (dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.PARENTBRANCHES_TABLE].Select("",
                    "", System.Data.DataViewRowState.Deleted));
            }
        }


        /// <summary>
        /// Branches use their own handler because a new branch can point at a parent branch that is
        /// also new in the same save. That handler reworks both key columns of each inserted row.
        /// </summary>
        private void AddUpdateBranches(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_BranchesTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveBranch");
            oInsertCmd.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 50, "name"));
            oInsertCmd.Parameters.Add(new SqlParameter("@address1", SqlDbType.VarChar, 50, "address1"));
            oInsertCmd.Parameters.Add(new SqlParameter("@address2", SqlDbType.VarChar, 50, "address2"));
            oInsertCmd.Parameters.Add(new SqlParameter("@city", SqlDbType.VarChar, 50, "city"));
            oInsertCmd.Parameters.Add(new SqlParameter("@zip", SqlDbType.VarChar, 10, "zip"));
            oInsertCmd.Parameters.Add(new SqlParameter("@countryid", SqlDbType.Int, 0, "countryid"));
            oInsertCmd.Parameters.Add(new SqlParameter("@phone", SqlDbType.VarChar, 20, "phone"));
            oInsertCmd.Parameters.Add(new SqlParameter("@fax", SqlDbType.VarChar, 20, "fax"));
            oInsertCmd.Parameters.Add(new SqlParameter("@email", SqlDbType.VarChar, 100, "email"));
            oInsertCmd.Parameters.Add(new SqlParameter("@isactive", SqlDbType.Bit, 0, "isactive"));
            oInsertCmd.Parameters.Add(new SqlParameter("@companyid", SqlDbType.Int, 0, "companyid"));
            oInsertCmd.Parameters.Add(new SqlParameter("@branchcode", SqlDbType.VarChar, 10, "branchcode"));
            oInsertCmd.Parameters.Add(new SqlParameter("@parentbranchid", SqlDbType.Int, 0, "parentbranchid"));
            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            oAdapter.InsertCommand = oInsertCmd;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveBranch");
            oUpdateCmd.Parameters.Add(new SqlParameter("@branchid", SqlDbType.Int, 0, "branchid"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 50, "name"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@address1", SqlDbType.VarChar, 50, "address1"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@address2", SqlDbType.VarChar, 50, "address2"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@city", SqlDbType.VarChar, 50, "city"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@zip", SqlDbType.VarChar, 10, "zip"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@countryid", SqlDbType.Int, 0, "countryid"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@phone", SqlDbType.VarChar, 20, "phone"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@fax", SqlDbType.VarChar, 20, "fax"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@email", SqlDbType.VarChar, 100, "email"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@isactive", SqlDbType.Bit, 0, "isactive"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@companyid", SqlDbType.Int, 0, "companyid"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@branchcode", SqlDbType.VarChar, 10, "branchcode"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@parentbranchid", SqlDbType.Int, 0, "parentbranchid"));
            oAdapter.UpdateCommand = oUpdateCmd;

            // Constraints on the changes copy are off while the handler rewrites BranchID and
            // ParentBranchID, because between those writes a row can hold key values that no
            // related row matches.
            dsChanges.EnforceConstraints = false;

            if (dsChanges.Tables[SharedConstants.BRANCHES_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.BRANCHES_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.BRANCHES_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.BRANCHES_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_BranchesTable);
            // Switching constraints back on validates the copy again, and throws if a rewritten
            // key has left a relation broken.
            dsChanges.EnforceConstraints = true;
        }

        /// <summary>
        /// Deletes branches in the same handler-less way as parent branches. SaveTrackPoint runs
        /// this before DeleteParentBranches.
        /// </summary>
        private void DeleteBranches(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            SqlCommand oDeleteCmd = CreateStoredProcedureCommand("DeleteBranch");
            oDeleteCmd.Parameters.Add(new SqlParameter("@branchid", SqlDbType.Int, 0, "branchid"));
            oAdapter.DeleteCommand = oDeleteCmd;

            if (dsChanges.Tables[SharedConstants.BRANCHES_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.BRANCHES_TABLE].Select("",
                    "", System.Data.DataViewRowState.Deleted));
            }
        }

        /// <summary>
        /// Saves item groups through the shared handler. The insert sends only Name and
        /// GLAccountNumber.
        /// </summary>
        private void AddUpdateItemGroups(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveItemGroup");
            oInsertCmd.Parameters.Add(new SqlParameter("@Name", SqlDbType.VarChar, 200, "Name"));
            oInsertCmd.Parameters.Add(new SqlParameter("@GLAccountNumber", SqlDbType.VarChar, 50, "GLAccountNumber"));
            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            oAdapter.InsertCommand = oInsertCmd;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveItemGroup");
            oUpdateCmd.Parameters.Add(new SqlParameter("@GroupID", SqlDbType.VarChar, 200, "GroupID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Name", SqlDbType.VarChar, 200, "Name"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@GLAccountNumber", SqlDbType.VarChar, 50, "GLAccountNumber"));
            oAdapter.UpdateCommand = oUpdateCmd;

            if (dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);
        }

        private void DeleteItemGroups(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            SqlCommand oDeleteCmd = CreateStoredProcedureCommand("DeleteItemGroup");
            oDeleteCmd.Parameters.Add(new SqlParameter("@GroupID", SqlDbType.Int, 0, "GroupID"));
            oAdapter.DeleteCommand = oDeleteCmd;

            if (dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMGROUPS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Deleted));
            }
        }

        private void AddUpdateItemMasters(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ItemMastersTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveItemMaster");
            oInsertCmd.Parameters.Add(new SqlParameter("@GroupID", SqlDbType.Int, 0, "GroupID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Code", SqlDbType.VarChar, 100, "Code"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Category", SqlDbType.VarChar, 100, "Category"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ItemType", SqlDbType.TinyInt, 0, "ItemType"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Description", SqlDbType.VarChar, 200, "Description"));
            oInsertCmd.Parameters.Add(new SqlParameter("@UOM", SqlDbType.VarChar, 10, "UOM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ResellUOM", SqlDbType.VarChar, 10, "ResellUOM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PurchaseUOM", SqlDbType.VarChar, 10, "PurchaseUOM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@RUOMConvFactor", SqlDbType.Float, 0, "RUOMConvFactor"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PUOMConvFactor", SqlDbType.Float, 0, "PUOMConvFactor"));
            oInsertCmd.Parameters.Add(new SqlParameter("@CostMethod", SqlDbType.TinyInt, 0, "CostMethod"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Cost", SqlDbType.SmallMoney, 0, "Cost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PurchaseCost", SqlDbType.SmallMoney, 0, "PurchaseCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@OnHandQuantity", SqlDbType.Float, 0, "OnHandQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@OrderedQuantity", SqlDbType.Float, 0, "OrderedQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@AllocatedQuantity", SqlDbType.Float, 0, "AllocatedQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@UsagePerWeek", SqlDbType.Float, 0, "UsagePerWeek"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PurchaseLeadTime", SqlDbType.Float, 0, "PurchaseLeadTime"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ReorderPoint", SqlDbType.Float, 0, "ReorderPoint"));
            oInsertCmd.Parameters.Add(new SqlParameter("@SalesTax", SqlDbType.TinyInt, 0, "SalesTax"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PurchaseTax", SqlDbType.TinyInt, 0, "PurchaseTax"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Perpetual", SqlDbType.Bit, 0, "Perpetual"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Resell", SqlDbType.Bit, 0, "Resell"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Purchase", SqlDbType.Bit, 0, "Purchase"));
            oInsertCmd.Parameters.Add(new SqlParameter("@SpecialOrder", SqlDbType.Bit, 0, "SpecialOrder"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ResellPrice", SqlDbType.Money, 0, "ResellPrice"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ResellLeadTime", SqlDbType.Int, 0, "ResellLeadTime"));
            oInsertCmd.Parameters.Add(new SqlParameter("@QuantityCanHaveDecimal", SqlDbType.Bit, 0, "QuantityCanHaveDecimal"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Length", SqlDbType.Float, 0, "Length"));
            oInsertCmd.Parameters.Add(new SqlParameter("@WasteFactor", SqlDbType.Float, 0, "WasteFactor"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Field1", SqlDbType.VarChar, 50, "Field1"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Field2", SqlDbType.VarChar, 50, "Field2"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Weight", SqlDbType.Float, 0, "Weight"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Volume", SqlDbType.Float, 0, "Volume"));
            oInsertCmd.Parameters.Add(new SqlParameter("@HasOwner", SqlDbType.Bit, 0, "HasOwner"));
            oInsertCmd.Parameters.Add(new SqlParameter("@OwnerName", SqlDbType.VarChar, 50, "OwnerName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PurchaseDescription1", SqlDbType.VarChar, 250, "PurchaseDescription1"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PurchaseDescription2", SqlDbType.VarChar, 250, "PurchaseDescription2"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Planner", SqlDbType.VarChar, 50, "Planner"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Class", SqlDbType.VarChar, 50, "Class"));
            oInsertCmd.Parameters.Add(new SqlParameter("@AvailableQuantity", SqlDbType.Float, 0, "AvailableQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@WIPQuantity", SqlDbType.Float, 0, "WIPQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@CommittedQuantity", SqlDbType.Float, 0, "CommittedQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ReceivedQuantity", SqlDbType.Float, 0, "ReceivedQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@InventoryMethod", SqlDbType.TinyInt, 0, "InventoryMethod"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MultiLevelBOM", SqlDbType.Text, 0, "MultiLevelBOM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IsDeleted", SqlDbType.Bit, 0, "IsDeleted"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Manufactured", SqlDbType.Bit, 0, "Manufactured"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MaterialCost", SqlDbType.Float, 0, "MaterialCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@LaborCost", SqlDbType.Float, 0, "LaborCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@OverheadCost", SqlDbType.Float, 0, "OverheadCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@OverheadPercentage", SqlDbType.Float, 0, "OverheadPercentage"));
            oInsertCmd.Parameters.Add(new SqlParameter("@OverheadMethod", SqlDbType.TinyInt, 0, "OverheadMethod"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Taxable", SqlDbType.Bit, 0, "Taxable"));
            oInsertCmd.Parameters.Add(new SqlParameter("@UnitDrawing", SqlDbType.Text, 0, "UnitDrawing"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Internal", SqlDbType.Bit, 0, "Internal"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ManufacturedType", SqlDbType.Bit, 0, "ManufacturedType"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BrandID", SqlDbType.Int, 0, "BrandID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@AutoGenerated", SqlDbType.Bit, 0, "AutoGenerated"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DiscountID", SqlDbType.UniqueIdentifier, 0, "DiscountID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BoneyardUnitConfigurationHashesID", SqlDbType.Int, 0, "BoneyardUnitConfigurationHashesID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Boneyard", SqlDbType.Bit, 0, "Boneyard"));
            oInsertCmd.Parameters.Add(new SqlParameter("@LotStockDepletionType", SqlDbType.TinyInt, 0, "LotStockDepletionType"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ObsoleteDate", SqlDbType.SmallDateTime, 0, "ObsoleteDate"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ReplacementItemMasterID", SqlDbType.Int, 0, "ReplacementItemMasterID"));

            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            oAdapter.InsertCommand = oInsertCmd;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveItemMaster");
            // The procedure parameter is named @IMID, but its value comes from the row's ID
            // column.
            oUpdateCmd.Parameters.Add(new SqlParameter("@IMID", SqlDbType.Int, 0, "ID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@GroupID", SqlDbType.Int, 0, "GroupID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Code", SqlDbType.VarChar, 100, "Code"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Category", SqlDbType.VarChar, 100, "Category"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ItemType", SqlDbType.TinyInt, 0, "ItemType"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Description", SqlDbType.VarChar, 200, "Description"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@UOM", SqlDbType.VarChar, 10, "UOM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ResellUOM", SqlDbType.VarChar, 10, "ResellUOM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PurchaseUOM", SqlDbType.VarChar, 10, "PurchaseUOM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@RUOMConvFactor", SqlDbType.Float, 0, "RUOMConvFactor"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PUOMConvFactor", SqlDbType.Float, 0, "PUOMConvFactor"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@CostMethod", SqlDbType.TinyInt, 0, "CostMethod"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Cost", SqlDbType.SmallMoney, 0, "Cost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PurchaseCost", SqlDbType.SmallMoney, 0, "PurchaseCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@OnHandQuantity", SqlDbType.Float, 0, "OnHandQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@OrderedQuantity", SqlDbType.Float, 0, "OrderedQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@AllocatedQuantity", SqlDbType.Float, 0, "AllocatedQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@UsagePerWeek", SqlDbType.Float, 0, "UsagePerWeek"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PurchaseLeadTime", SqlDbType.Float, 0, "PurchaseLeadTime"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ReorderPoint", SqlDbType.Float, 0, "ReorderPoint"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@SalesTax", SqlDbType.TinyInt, 0, "SalesTax"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PurchaseTax", SqlDbType.TinyInt, 0, "PurchaseTax"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Perpetual", SqlDbType.Bit, 0, "Perpetual"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Resell", SqlDbType.Bit, 0, "Resell"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Purchase", SqlDbType.Bit, 0, "Purchase"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@SpecialOrder", SqlDbType.Bit, 0, "SpecialOrder"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ResellPrice", SqlDbType.Money, 0, "ResellPrice"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ResellLeadTime", SqlDbType.Int, 0, "ResellLeadTime"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@QuantityCanHaveDecimal", SqlDbType.Bit, 0, "QuantityCanHaveDecimal"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Length", SqlDbType.Float, 0, "Length"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@WasteFactor", SqlDbType.Float, 0, "WasteFactor"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Field1", SqlDbType.VarChar, 50, "Field1"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Field2", SqlDbType.VarChar, 50, "Field2"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Weight", SqlDbType.Float, 0, "Weight"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Volume", SqlDbType.Float, 0, "Volume"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@HasOwner", SqlDbType.Bit, 0, "HasOwner"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@OwnerName", SqlDbType.VarChar, 50, "OwnerName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PurchaseDescription1", SqlDbType.VarChar, 250, "PurchaseDescription1"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PurchaseDescription2", SqlDbType.VarChar, 250, "PurchaseDescription2"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Planner", SqlDbType.VarChar, 50, "Planner"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Class", SqlDbType.VarChar, 50, "Class"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@AvailableQuantity", SqlDbType.Float, 0, "AvailableQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@WIPQuantity", SqlDbType.Float, 0, "WIPQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@CommittedQuantity", SqlDbType.Float, 0, "CommittedQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ReceivedQuantity", SqlDbType.Float, 0, "ReceivedQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@InventoryMethod", SqlDbType.TinyInt, 0, "InventoryMethod"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MultiLevelBOM", SqlDbType.Text, 0, "MultiLevelBOM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IsDeleted", SqlDbType.Bit, 0, "IsDeleted"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Manufactured", SqlDbType.Bit, 0, "Manufactured"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MaterialCost", SqlDbType.Float, 0, "MaterialCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@LaborCost", SqlDbType.Float, 0, "LaborCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@OverheadCost", SqlDbType.Float, 0, "OverheadCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@OverheadPercentage", SqlDbType.Float, 0, "OverheadPercentage"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@OverheadMethod", SqlDbType.TinyInt, 0, "OverheadMethod"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Taxable", SqlDbType.Bit, 0, "Taxable"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@UnitDrawing", SqlDbType.Text, 0, "UnitDrawing"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Internal", SqlDbType.Bit, 0, "Internal"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ManufacturedType", SqlDbType.Bit, 0, "ManufacturedType"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BrandID", SqlDbType.Int, 0, "BrandID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@AutoGenerated", SqlDbType.Bit, 0, "AutoGenerated"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DiscountID", SqlDbType.UniqueIdentifier, 0, "DiscountID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BoneyardUnitConfigurationHashesID", SqlDbType.Int, 0, "BoneyardUnitConfigurationHashesID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Boneyard", SqlDbType.Bit, 0, "Boneyard"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@LotStockDepletionType", SqlDbType.TinyInt, 0, "LotStockDepletionType"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ObsoleteDate", SqlDbType.SmallDateTime, 0, "ObsoleteDate"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ReplacementItemMasterID", SqlDbType.Int, 0, "ReplacementItemMasterID"));
            oAdapter.UpdateCommand = oUpdateCmd;

            // Constraints are off while the handler swaps ID and GroupID on inserted rows.
            dsChanges.EnforceConstraints = false;

            if (dsChanges.Tables[SharedConstants.ITEMMASTERS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.ITEMMASTERS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMMASTERS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            dsChanges.EnforceConstraints = true;
            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ItemMastersTable);
        }

        /// <summary>
        /// Saves item locations with commands generated by a SqlCommandBuilder rather than stored
        /// procedures. It then asks the server to recalculate the quantities of each item master
        /// whose location rows were saved.
        /// </summary>
        private void AddUpdateItemLocations(System.Data.DataSet dsChanges)
        {
            // The builder uses this query's schema to generate insert, update and delete
            // statements, and it can only generate update and delete when the table returns a
            // primary key or unique column. Its update compares the row's Original values, so a
            // row that matches nothing on the server raises DBConcurrencyException.
            SqlCommand oCmd = new SqlCommand("SELECT * FROM ItemLocations", m_oFENMEROConnection);
            SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
            SqlCommandBuilder oCb = new SqlCommandBuilder(oAdapter);

            // This handler also reworks rows that were updated, not only inserted ones.
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ItemLocationsTable);

            dsChanges.EnforceConstraints = false;
            if (dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            // The IDs are gathered into one comma-separated string. For example, rows for items
            // 12, 12 and 40 give "12,12,40"; repeats are not removed.
            string sItemMasterIDs = "";
            if (dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE] != null)
            {
                // Kick off a stored procedure update for item master count fields such as on hand, allocated, etc.
                foreach (System.Data.DataRow oRow in dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows)
                {
                    // Deleted rows are skipped because their current values can no longer be read.
                    if (oRow.RowState != DataRowState.Deleted && oRow.RowState != DataRowState.Detached)
                    {
                        if (sItemMasterIDs.Length > 0)
                        {
                            sItemMasterIDs += ",";
                        }
                        sItemMasterIDs += oRow["ItemMasterID"].ToString();
                    }
                }
                // When no rows were saved the string stays empty and the recalculation call is
                // skipped.
                if (sItemMasterIDs.Length > 0)
                {
                    // Runs once for all saved locations, after their inserts and updates. It is
                    // not built by CreateStoredProcedureCommand, so it keeps SqlCommand's default
                    // timeout.
                    oCmd = new SqlCommand("RecalculateItemMasterQuantities", m_oFENMEROConnection);
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.AddWithValue("@ItemMasterIDs", sItemMasterIDs);
                    oCmd.ExecuteNonQuery();
                }

            }

            dsChanges.EnforceConstraints = true;

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ItemLocationsTable);
        }

        private void DeleteItemLocations(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            SqlCommand oDeleteCmd = CreateStoredProcedureCommand("DeleteItemLocation");
            oDeleteCmd.Parameters.Add(new SqlParameter("@ItemID", SqlDbType.Int, 0, "ItemMasterID"));
            oDeleteCmd.Parameters.Add(new SqlParameter("@BranchID", SqlDbType.Int, 0, "BranchID"));
            oAdapter.DeleteCommand = oDeleteCmd;

            if (dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Deleted));
            }
        }

        /// <summary>
        /// Vendor part locations are sent with their item master, branch and vendor keys plus their
        /// costs, quantity limits and the unit for each. The insert and update commands carry the
        /// same parameter list.
        /// </summary>
        private void AddUpdateVendorPartLocations(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_VendorPartLocationsTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveVendorPartLocation");
            oInsertCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BranchID", SqlDbType.Int, 0, "BranchID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@VendorID", SqlDbType.Int, 0, "VendorID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@VendorPartNumber", SqlDbType.VarChar, 100, "VendorPartNumber"));
            oInsertCmd.Parameters.Add(new SqlParameter("@LeadTime", SqlDbType.Int, 0, "LeadTime"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BaseCost", SqlDbType.Money, 0, "BaseCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartDescription", SqlDbType.Text, 0, "PartDescription"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MaxOrderQuantity", SqlDbType.Float, 0, "MaxOrderQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MinReorderQuantity", SqlDbType.Float, 0, "MinReorderQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@FixedReorderQuantity", SqlDbType.Float, 0, "FixedReorderQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MaxPurchaseOrderCost", SqlDbType.Money, 0, "MaxPurchaseOrderCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ApplyToAllLocationsForItemMaster", SqlDbType.Bit, 0, "ApplyToAllLocationsForItemMaster"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MaxOrderQuantityUnitID", SqlDbType.Int, 0, "MaxOrderQuantityUnitID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@MinReorderQuantityUnitID", SqlDbType.Int, 0, "MinReorderQuantityUnitID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@FixedReorderQuantityUnitID", SqlDbType.Int, 0, "FixedReorderQuantityUnitID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BaseCostUnitID", SqlDbType.Int, 0, "BaseCostUnitID"));

            oAdapter.InsertCommand = oInsertCmd;

            // Setting this after the command was assigned to the adapter still takes effect,
            // because the adapter holds this same command object.
            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveVendorPartLocation");
            oUpdateCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BranchID", SqlDbType.Int, 0, "BranchID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@VendorID", SqlDbType.Int, 0, "VendorID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@VendorPartNumber", SqlDbType.VarChar, 100, "VendorPartNumber"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@LeadTime", SqlDbType.Int, 0, "LeadTime"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BaseCost", SqlDbType.Money, 0, "BaseCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartDescription", SqlDbType.Text, 0, "PartDescription"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MaxOrderQuantity", SqlDbType.Float, 0, "MaxOrderQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MinReorderQuantity", SqlDbType.Float, 0, "MinReorderQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@FixedReorderQuantity", SqlDbType.Float, 0, "FixedReorderQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MaxPurchaseOrderCost", SqlDbType.Money, 0, "MaxPurchaseOrderCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ApplyToAllLocationsForItemMaster", SqlDbType.Bit, 0, "ApplyToAllLocationsForItemMaster"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MaxOrderQuantityUnitID", SqlDbType.Int, 0, "MaxOrderQuantityUnitID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@MinReorderQuantityUnitID", SqlDbType.Int, 0, "MinReorderQuantityUnitID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@FixedReorderQuantityUnitID", SqlDbType.Int, 0, "FixedReorderQuantityUnitID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BaseCostUnitID", SqlDbType.Int, 0, "BaseCostUnitID"));
            oAdapter.UpdateCommand = oUpdateCmd;

            // Constraints are off while the handler swaps four key columns on each inserted row.
            dsChanges.EnforceConstraints = false;

            if (dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            dsChanges.EnforceConstraints = true;

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_VendorPartLocationsTable);
        }

        /// <summary>
        /// A row to delete is identified by its item master, branch and vendor IDs, not by
        /// WarehouseID.
        /// </summary>
        private void DeleteVendorPartLocations(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            SqlCommand oDeleteCmd = CreateStoredProcedureCommand("DeleteVendorPartLocation");
            oDeleteCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oDeleteCmd.Parameters.Add(new SqlParameter("@BranchID", SqlDbType.Int, 0, "BranchID"));
            oDeleteCmd.Parameters.Add(new SqlParameter("@VendorID", SqlDbType.Int, 0, "VendorID"));
            oAdapter.DeleteCommand = oDeleteCmd;

            if (dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Deleted));
            }
        }

        /// <summary>
        /// Saves units of measure, then asks the server to update the restrictive quantity units of
        /// each saved unit's item master. When a new unit is flagged as stock, resell or default
        /// purchase, the handler also copies its name, and where relevant its conversion factor,
        /// into the parent item master row in the changes copy.
        /// </summary>
        private void AddUpdateUnitsOfMeasure(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_UnitsOfMeasureTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveUnitsOfMeasure");
            oInsertCmd.Parameters.Add(new SqlParameter("@UnitName", SqlDbType.VarChar, 50, "UnitName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IsStockUoM", SqlDbType.Bit, 0, "IsStockUoM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DefaultPurchaseUoM", SqlDbType.Bit, 0, "DefaultPurchaseUoM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IsResellUoM", SqlDbType.Bit, 0, "IsResellUoM"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ConversionFactor", SqlDbType.Float, 0, "ConversionFactor"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Status", SqlDbType.Bit, 0, "Status"));
            oInsertCmd.Parameters.Add(new SqlParameter("@IsCutLengthUoM", SqlDbType.Bit, 0, "IsCutLengthUoM"));
            oAdapter.InsertCommand = oInsertCmd;

            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveUnitsOfMeasure");
            oUpdateCmd.Parameters.Add(new SqlParameter("@UnitID", SqlDbType.Int, 0, "UnitID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@UnitName", SqlDbType.VarChar, 50, "UnitName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IsStockUoM", SqlDbType.Bit, 0, "IsStockUoM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DefaultPurchaseUoM", SqlDbType.Bit, 0, "DefaultPurchaseUoM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IsResellUoM", SqlDbType.Bit, 0, "IsResellUoM"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ConversionFactor", SqlDbType.Float, 0, "ConversionFactor"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Status", SqlDbType.Bit, 0, "Status"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@IsCutLengthUoM", SqlDbType.Bit, 0, "IsCutLengthUoM"));
            oAdapter.UpdateCommand = oUpdateCmd;

            dsChanges.EnforceConstraints = false;

            if (dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            if (dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE] != null)
            {
                foreach (System.Data.DataRow oRow in dsChanges.Tables[SharedConstants.UNITSOFMEASURE_TABLE].Rows)
                {
                    if (oRow.RowState != DataRowState.Deleted && oRow.RowState != DataRowState.Detached)
                    {
                        // One procedure call per saved unit row, so an item master with three
                        // changed units is sent three times. The parameter's value is set directly
                        // because this command runs on its own, not through the adapter.
                        oUpdateCmd = CreateStoredProcedureCommand("UpdateRestrictiveQuantityUnitsForItemMaster");
                        oUpdateCmd.CommandType = CommandType.StoredProcedure;
                        oUpdateCmd.Parameters.Add(new SqlParameter("ItemMasterID", SqlDbType.Int, 0, "ItemMasterID")).Value = oRow["ItemMasterID"];
                        oUpdateCmd.ExecuteNonQuery();
                    }
                }
            }

            dsChanges.EnforceConstraints = true;

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_UnitsOfMeasureTable);
        }

        private void AddUpdateStandardCosting(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_StandardCostingTable);

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SaveStandardCost");
            oInsertCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@StandardCost", SqlDbType.Money, 0, "StandardCost"));
            oInsertCmd.Parameters.Add(new SqlParameter("@EffectiveDate", SqlDbType.SmallDateTime, 0, "EffectiveDate"));
            oAdapter.InsertCommand = oInsertCmd;

            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SaveStandardCost");
            oUpdateCmd.Parameters.Add(new SqlParameter("@ID", SqlDbType.Int, 0, "ID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ItemMasterID", SqlDbType.Int, 0, "ItemMasterID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@StandardCost", SqlDbType.Money, 0, "StandardCost"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@EffectiveDate", SqlDbType.SmallDateTime, 0, "EffectiveDate"));
            oAdapter.UpdateCommand = oUpdateCmd;

            dsChanges.EnforceConstraints = false;

            if (dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));
            }
            if (dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));
            }

            dsChanges.EnforceConstraints = true;
            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_StandardCostingTable);
        }

        private void DeleteStandardCosting(System.Data.DataSet dsChanges)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            // Built directly rather than through CreateStoredProcedureCommand, so it runs with
            // SqlCommand's default timeout instead of the configured one.
            SqlCommand oDeleteCmd = new SqlCommand("DeleteStandardCost", m_oFENMEROConnection);
            oDeleteCmd.CommandType = CommandType.StoredProcedure;
            oDeleteCmd.Parameters.Add(new SqlParameter("@ID", SqlDbType.Int, 0, "ID"));
            oAdapter.DeleteCommand = oDeleteCmd;

            if (dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE] != null)
            {
                oAdapter.Update((System.Data.DataRow[])dsChanges.Tables[SharedConstants.STANDARDCOSTING_TABLE].Select("",
                    "", System.Data.DataViewRowState.Deleted));
            }
        }



        private void SaveParadigmPlusParts(DataSet Changes)
        {
            SqlDataAdapter oAdapter = new SqlDataAdapter();

            SqlCommand oInsertCmd = CreateStoredProcedureCommand("SavePart", m_oParadigmPlusPartsConnection);
            oInsertCmd.Parameters.Add(new SqlParameter("@ID", SqlDbType.Int, 0, "ID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartStatus", SqlDbType.Bit, 0, "PartStatus"));
            oInsertCmd.Parameters.Add(new SqlParameter("@AvailableForPartsOnlyDealer", SqlDbType.Bit, 0, "AvailableForPartsOnlyDealer"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartNumber", SqlDbType.VarChar, 100, "PartNumber"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartExtendedDescription", SqlDbType.VarChar, 200, "PartExtendedDescription"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BrandID", SqlDbType.Int, 0, "BrandID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@CatalogID", SqlDbType.Int, 0, "CatalogID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ProductID", SqlDbType.Int, 0, "ProductID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@StyleShapeID", SqlDbType.Int, 0, "StyleShapeID"));
            oInsertCmd.Parameters.Add(new SqlParameter("@AvailableDate", SqlDbType.SmallDateTime, 0, "AvailableDate"));
            oInsertCmd.Parameters.Add(new SqlParameter("@EndMfgDate", SqlDbType.SmallDateTime, 0, "EndMfgDate"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ObsoleteDate", SqlDbType.SmallDateTime, 0, "ObsoleteDate"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Configurable", SqlDbType.Bit, 0, "Configurable"));
            oInsertCmd.Parameters.Add(new SqlParameter("@CutLengthAvailable", SqlDbType.Bit, 0, "CutLengthAvailable"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartListPrice", SqlDbType.Float, 0, "PartListPrice"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartListPriceAdder", SqlDbType.Float, 0, "PartListPriceAdder"));
            oInsertCmd.Parameters.Add(new SqlParameter("@UnitOfMeasure", SqlDbType.VarChar, 20, "UnitOfMeasure"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DrawingImageSVG", SqlDbType.VarChar, 50, "DrawingImageSVG"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DrawingImagePNG", SqlDbType.VarChar, 50, "DrawingImagePNG"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Company", SqlDbType.VarChar, 30, "Company"));
            oInsertCmd.Parameters.Add(new SqlParameter("@NodeString", SqlDbType.VarChar, 255, "NodeString"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartDescription", SqlDbType.VarChar, 60, "PartDescription"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ReplacementPartNote", SqlDbType.VarChar, 50, "ReplacementPartNote"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ShippingClass", SqlDbType.VarChar, 2, "ShippingClass"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ShippingQuantity", SqlDbType.Float, 0, "ShippingQuantity"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartWidth", SqlDbType.Float, 0, "PartWidth"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartHeight", SqlDbType.Float, 0, "PartHeight"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartDepth", SqlDbType.Float, 0, "PartDepth"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PartWeight", SqlDbType.Float, 0, "PartWeight"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ExplodedViewDrawingName", SqlDbType.VarChar, 50, "ExplodedViewDrawingName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ExplodedViewDrawingDescription", SqlDbType.VarChar, 60, "ExplodedViewDrawingDescription"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DrawingViewGrouping", SqlDbType.VarChar, 50, "DrawingViewGrouping"));
            oInsertCmd.Parameters.Add(new SqlParameter("@Bubble", SqlDbType.VarChar, 3, "Bubble"));
            oInsertCmd.Parameters.Add(new SqlParameter("@BubbleItems", SqlDbType.VarChar, 50, "BubbleItems"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PPXFileName", SqlDbType.VarChar, 50, "PPXFileName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@DXFFileName", SqlDbType.VarChar, 50, "DXFFileName"));
            oInsertCmd.Parameters.Add(new SqlParameter("@CutLengthUnitOfMeasure", SqlDbType.VarChar, 50, "CutLengthUnitOfMeasure"));
            oInsertCmd.Parameters.Add(new SqlParameter("@PricingUnitOfMeasureSource", SqlDbType.TinyInt, 0, "PricingUnitOfMeasureSource"));
            oInsertCmd.Parameters.Add(new SqlParameter("@StockLength", SqlDbType.Float, 0, "StockLength"));
            oInsertCmd.Parameters.Add(new SqlParameter("@ReplacementItemMasterCode", SqlDbType.VarChar, 100, "ReplacementItemMasterCode"));

            oInsertCmd.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;

            oAdapter.InsertCommand = oInsertCmd;

            SqlCommand oUpdateCmd = CreateStoredProcedureCommand("SavePart", m_oParadigmPlusPartsConnection);
            oUpdateCmd.Parameters.Add(new SqlParameter("@ID", SqlDbType.Int, 0, "ID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartStatus", SqlDbType.Bit, 0, "PartStatus"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@AvailableForPartsOnlyDealer", SqlDbType.Bit, 0, "AvailableForPartsOnlyDealer"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartNumber", SqlDbType.VarChar, 100, "PartNumber"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartExtendedDescription", SqlDbType.VarChar, 200, "PartExtendedDescription"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BrandID", SqlDbType.Int, 0, "BrandID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@CatalogID", SqlDbType.Int, 0, "CatalogID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ProductID", SqlDbType.Int, 0, "ProductID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@StyleShapeID", SqlDbType.Int, 0, "StyleShapeID"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@AvailableDate", SqlDbType.SmallDateTime, 0, "AvailableDate"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@EndMfgDate", SqlDbType.SmallDateTime, 0, "EndMfgDate"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ObsoleteDate", SqlDbType.SmallDateTime, 0, "ObsoleteDate"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Configurable", SqlDbType.Bit, 0, "Configurable"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@CutLengthAvailable", SqlDbType.Bit, 0, "CutLengthAvailable"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartListPrice", SqlDbType.Float, 0, "PartListPrice"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartListPriceAdder", SqlDbType.Float, 0, "PartListPriceAdder"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@UnitOfMeasure", SqlDbType.VarChar, 20, "UnitOfMeasure"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DrawingImageSVG", SqlDbType.VarChar, 50, "DrawingImageSVG"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DrawingImagePNG", SqlDbType.VarChar, 50, "DrawingImagePNG"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Company", SqlDbType.VarChar, 30, "Company"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@NodeString", SqlDbType.VarChar, 255, "NodeString"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartDescription", SqlDbType.VarChar, 60, "PartDescription"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ReplacementPartNote", SqlDbType.VarChar, 50, "ReplacementPartNote"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ShippingClass", SqlDbType.VarChar, 2, "ShippingClass"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ShippingQuantity", SqlDbType.Float, 0, "ShippingQuantity"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartWidth", SqlDbType.Float, 0, "PartWidth"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartHeight", SqlDbType.Float, 0, "PartHeight"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartDepth", SqlDbType.Float, 0, "PartDepth"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PartWeight", SqlDbType.Float, 0, "PartWeight"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ExplodedViewDrawingName", SqlDbType.VarChar, 50, "ExplodedViewDrawingName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ExplodedViewDrawingDescription", SqlDbType.VarChar, 60, "ExplodedViewDrawingDescription"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DrawingViewGrouping", SqlDbType.VarChar, 50, "DrawingViewGrouping"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@Bubble", SqlDbType.VarChar, 3, "Bubble"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@BubbleItems", SqlDbType.VarChar, 50, "BubbleItems"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PPXFileName", SqlDbType.VarChar, 50, "PPXFileName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@DXFFileName", SqlDbType.VarChar, 50, "DXFFileName"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@CutLengthUnitOfMeasure", SqlDbType.VarChar, 50, "CutLengthUnitOfMeasure"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@PricingUnitOfMeasureSource", SqlDbType.TinyInt, 0, "PricingUnitOfMeasureSource"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@StockLength", SqlDbType.Float, 0, "StockLength"));
            oUpdateCmd.Parameters.Add(new SqlParameter("@ReplacementItemMasterCode", SqlDbType.VarChar, 100, "ReplacementItemMasterCode"));

            oAdapter.UpdateCommand = oUpdateCmd;

            // Inserted parts are left unaccepted in the changes copy, as with vendors.
            oAdapter.RowUpdated += new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);

            // No null check on the table, since the parts table exists whenever the parts
            // connection does.
            oAdapter.Update((System.Data.DataRow[])Changes.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Select("",
                    "", System.Data.DataViewRowState.ModifiedCurrent));

            oAdapter.Update((System.Data.DataRow[])Changes.Tables[SharedConstants.PARADIGMPLUSPARTS_PARTS_TABLE].Select("",
                    "", System.Data.DataViewRowState.Added));

            oAdapter.RowUpdated -= new SqlRowUpdatedEventHandler(oAdapter_RowUpdated_ParentTable);
        }

        /// <summary>
        /// Copies item master values onto one dealer part row. It finds the item master whose Code
        /// equals the part's PartNumber through the unconstrained relation, then fills in
        /// description, price, stock length, obsolete date, replacement code, discount name and
        /// units of measure, plus fixed defaults. A part with no matching item master gets none of
        /// these values. With AcceptChanges false, the copied values stay as pending edits and are
        /// sent by the next SaveTrackPoint.
        /// </summary>
        public void UpdateParadigmPlusPartFromItemMaster(ref DataRow Part, DataSet TrackPointData, bool AcceptChanges)
        {
            // GetParentRows returns every item master with the same code. Clone copies only the
            // array, not the rows, so the rows it holds are still the DataSet's rows.
            DataRow[] oItemMasters = (DataRow[])Part.GetParentRows(SharedConstants.ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION).Clone();
            if (oItemMasters != null && oItemMasters.Length > 0)
            {
                // When several item masters share the code, the first one returned is used.
                DataRow oItemMaster = oItemMasters[0];

                Part["PartExtendedDescription"] = oItemMaster["Description"];
                Part["PartListPrice"] = oItemMaster["ResellPrice"];
                // Length is copied only when it is present and non-zero. A Length of 0 or null
                // leaves the part's StockLength as it was, while 96 would replace it.
                if (oItemMaster["Length"] != null && oItemMaster["Length"] != DBNull.Value
                    && Convert.ToDouble(oItemMaster["Length"]) != 0)
                {
                    Part["StockLength"] = oItemMaster["Length"];
                }
                // Unlike Length, ObsoleteDate is copied even when null, which clears the part's
                // date.
                Part["ObsoleteDate"] = oItemMaster["ObsoleteDate"];

                // Default fields
                Part["AvailableForPartsOnlyDealer"] = true;
                Part["Configurable"] = false;
                Part["PartStatus"] = 0;

                if (oItemMaster["ReplacementItemMasterID"] != DBNull.Value)
                {
                    // The replacement is looked up by ID in the limited item table; for example,
                    // ReplacementItemMasterID 57 gives the filter "ID = 57". No match leaves
                    // ReplacementItemMasterCode as it was.
                    DataRow[] oReplacementItemMaster = (DataRow[])TrackPointData.Tables[SharedConstants.ITEMMASTERS_LIMITED_INFO_TABLE].Select("ID = "
                        + oItemMaster["ReplacementItemMasterID"].ToString()).Clone();
                    if (oReplacementItemMaster.Length > 0)
                    {
                        Part["ReplacementItemMasterCode"] = oReplacementItemMaster[0]["Code"].ToString();
                    }
                }

                if (oItemMaster["DiscountID"] != DBNull.Value)
                {
                    // The discount's ID is put in quotes so the filter compares it as a literal
                    // value against the DiscountID column of the discount list. No match leaves
                    // DiscountName as it was.
                    DataRow[] oDiscounts = (DataRow[])TrackPointData.Tables[SharedConstants.DISCOUNT_TABLE].Select("DiscountID = '"
                        + oItemMaster["DiscountID"].ToString() + "'").Clone();
                    if (oDiscounts.Length > 0)
                    {
                        Part["DiscountName"] = oDiscounts[0]["DiscountName"].ToString();
                    }
                }

                // The units come from the item master's child rows in the units-of-measure
                // relation.
                DataRow[] oUoMs = (DataRow[])oItemMaster.GetChildRows(SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION).Clone();
                if (oUoMs != null && oUoMs.Length > 0)
                {
                    // The rows are copied into a standalone table so that Select can filter them.
                    // CopyToDataTable throws on an empty sequence, which the length check above
                    // prevents.
                    DataTable oTable = oUoMs.AsEnumerable().CopyToDataTable<DataRow>();
                    // Takes the first row with both IsResellUoM and Status equal to 1. If there is
                    // none, or its UnitName is null, UnitOfMeasure is left as it was.
                    oUoMs = (DataRow[])oTable.Select("IsResellUoM = 1 AND Status = 1").Clone();
                    if (oUoMs.Length > 0 && oUoMs[0]["UnitName"] != DBNull.Value)
                    {
                        Part["UnitOfMeasure"] = oUoMs[0]["UnitName"];
                    }

                    // The cut-length unit is chosen the same way, from rows with IsCutLengthUoM
                    // and Status both 1.
                    oUoMs = (DataRow[])oTable.Select("IsCutLengthUoM = 1 AND Status = 1").Clone();
                    if (oUoMs.Length > 0 && oUoMs[0]["UnitName"] != DBNull.Value)
                    {
                        Part["CutLengthUnitOfMeasure"] = oUoMs[0]["UnitName"];
                    }
                }
            }

            // AcceptChanges makes the part's current values its Original ones and its state
            // Unchanged. For a part still in Added state, this means a later save no longer
            // inserts it.
            if (AcceptChanges == true)
            {
                Part.AcceptChanges();
            }
        }


        /// <summary>
        /// Shared by vendors, parent branches, item groups and dealer parts. For inserts it sets
        /// SkipCurrentRow, which keeps the adapter from accepting the row, so the row stays Added
        /// in the changes copy with the values the procedure returned. Updated rows are left for
        /// the adapter to accept. The delete adapters attach no handler, so deletes do not reach
        /// this one.
        /// </summary>
        private void oAdapter_RowUpdated_ParentTable(object sender, SqlRowUpdatedEventArgs e)
        { 
            if (e.StatementType==StatementType.Insert || e.StatementType==StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            } 
        }




        /// <summary>
        /// For an inserted branch, keeps the values the procedure returned in the current version
        /// while giving the Original version the pre-save keys: BranchID's own Original value and
        /// the parent branch's Original BranchID. It reads the new keys, writes the old ones,
        /// accepts the row so they become Original, then writes the new ones back, leaving the row
        /// Modified. For example, if the Original keys are -2 and -1 and the procedure returned 31
        /// and 9, the row ends with Original -2/-1 and current 31/9, which lets the later Merge
        /// find the caller's -2 row.
        /// </summary>
        private void oAdapter_RowUpdated_BranchesTable(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iBranchId = (int)e.Row["BranchID"];
                int iParentBranchId = 0;
                // ParentBranchID is null for a branch with no parent. In that case only BranchID
                // is reworked, and the null stays in both versions.
                if (e.Row["ParentBranchID"] != null && e.Row["ParentBranchID"] != DBNull.Value)
                {
                    iParentBranchId = (int)e.Row["ParentBranchID"];
                    e.Row["ParentBranchID"] = e.Row.GetParentRow(SharedConstants.PARENTBRANCHES_TO_BRANCHES_RELATION)
                        ["BranchID", DataRowVersion.Original]; 
                }
                e.Row["BranchID"] = (int)e.Row["BranchID", DataRowVersion.Original]; 
                e.Row.AcceptChanges();
                if (e.Row["ParentBranchID"] != null && e.Row["ParentBranchID"] != DBNull.Value)
                {
                    e.Row["ParentBranchID"] = iParentBranchId; 
                }
                e.Row["BranchID"] = iBranchId;
            }
            if (e.StatementType == StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }



        /// <summary>
        /// Does the same rework for inserted item masters on ID and GroupID, taking GroupID's
        /// Original value from the parent item group row. GroupID is cast to int and its parent row
        /// is indexed directly, so an inserted item master needs a GroupID with a matching group
        /// row.
        /// </summary>
        private void oAdapter_RowUpdated_ItemMastersTable(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iID = (int)e.Row["ID"];
                int iGroupID = (int)e.Row["GroupID"];
                e.Row["GroupID"] = e.Row.GetParentRow(SharedConstants.ITEMGROUPS_TO_ITEMMASTERS_RELATION)
                    ["GroupID", DataRowVersion.Original]; 
                e.Row["ID"] = (int)e.Row["ID", DataRowVersion.Original]; 
                e.Row.AcceptChanges();
                e.Row["GroupID"] = iGroupID;
                e.Row["ID"] = iID;
            }
            if (e.StatementType == StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }

        /// <summary>
        /// For inserts, reworks BranchID and ItemMasterID from the Original keys of the parent
        /// branch and item master rows. For updates, it does the same for BranchID alone, using the
        /// row's own Original value: a location moved from branch 3 to branch 5 ends with Original
        /// 3 and current 5, instead of being accepted by the adapter.
        /// </summary>
        private void oAdapter_RowUpdated_ItemLocationsTable(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iItemMasterID = (int)e.Row["ItemMasterID"];
                int iBranchID = (int)e.Row["BranchID"];
                e.Row["BranchID"] = e.Row.GetParentRow(SharedConstants.BRANCHES_TO_ITEMLOCATIONS_RELATION)
                    ["BranchID", DataRowVersion.Original];
                e.Row["ItemMasterID"] = e.Row.GetParentRow(SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION)
                    ["ID", DataRowVersion.Original]; 
                e.Row.AcceptChanges();
                e.Row["BranchID"] = iBranchID;
                e.Row["ItemMasterID"] = iItemMasterID;
            }
            else if (e.StatementType == StatementType.Update)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iBranchID = (int)e.Row["BranchID"];
                int iOrigBranchID = (int)e.Row["BranchID", DataRowVersion.Original];
                e.Row["BranchID"] = iOrigBranchID;
                e.Row.AcceptChanges();
                e.Row["BranchID"] = iBranchID;
            }
            if (e.StatementType == StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }


        /// <summary>
        /// Reworks all four keys of an inserted vendor part location: branch, item master and
        /// vendor from the Original keys of their parent rows, and WarehouseID from its own
        /// Original value. The result of each GetParentRow is indexed directly, so all three parent
        /// rows must exist.
        /// </summary>
        private void oAdapter_RowUpdated_VendorPartLocationsTable(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iItemMasterID = (int)e.Row["ItemMasterID"];
                int iBranchID = (int)e.Row["BranchID"];
                int iVendorID = (int)e.Row["VendorID"];
                int iWarehouseID = (int)e.Row["WarehouseID"];
                e.Row["BranchID"] = e.Row.GetParentRow(SharedConstants.BRANCHES_TO_VENDORPARTLOCATIONS_RELATION)
                    ["BranchID", DataRowVersion.Original];
                e.Row["ItemMasterID"] = e.Row.GetParentRow(SharedConstants.ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION)
                    ["ID", DataRowVersion.Original];
                e.Row["VendorID"] = e.Row.GetParentRow(SharedConstants.VENDORS_TO_VENDORPARTLOCATIONS_RELATION)
                    ["VendorID", DataRowVersion.Original];
                e.Row["WarehouseID"] = (int)e.Row["WarehouseID", DataRowVersion.Original];
                e.Row.AcceptChanges();
                e.Row["BranchID"] = iBranchID;
                e.Row["ItemMasterID"] = iItemMasterID;
                e.Row["VendorID"] = iVendorID;
                e.Row["WarehouseID"] = iWarehouseID;
            }
            if (e.StatementType == StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }


        /// <summary>
        /// Besides reworking ItemMasterID and UnitID, copies the new unit into its parent item
        /// master row in the changes copy. A stock unit sets UOM, a resell unit sets ResellUOM and
        /// RUOMConvFactor, and a default purchase unit sets PurchaseUOM and PUOMConvFactor; one
        /// unit can set all three. SaveItemMaster has already run by then, so these values reach
        /// the caller's DataSet only through the merge.
        /// </summary>
        private void oAdapter_RowUpdated_UnitsOfMeasureTable(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iItemMasterID = (int)e.Row["ItemMasterID"];
                int iUnitID = (int)e.Row["UnitID"];


                DataRow oParentRow = e.Row.GetParentRow(SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION);

                e.Row["ItemMasterID"] = oParentRow["ID", DataRowVersion.Original];
                // These casts require IsStockUoM, IsResellUoM and DefaultPurchaseUoM to be
                // non-null on a new unit.
                if ((bool)e.Row["IsStockUoM"] == true)
                {
                    oParentRow["UOM"] = e.Row["UnitName"];
                }
                if ((bool)e.Row["IsResellUoM"] == true)
                {
                    oParentRow["ResellUOM"] = e.Row["UnitName"];
                    oParentRow["RUOMConvFactor"] = e.Row["ConversionFactor"];
                }
                if ((bool)e.Row["DefaultPurchaseUoM"] == true)
                {
                    oParentRow["PurchaseUOM"] = e.Row["UnitName"];
                    oParentRow["PUOMConvFactor"] = e.Row["ConversionFactor"];
                }

                e.Row["UnitID"] = e.Row["UnitID", DataRowVersion.Original];
                e.Row.AcceptChanges();
                e.Row["ItemMasterID"] = iItemMasterID;
                e.Row["UnitID"] = iUnitID;
            }
            if (e.StatementType == StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }

        /// <summary>
        /// For inserted cost rows, reworks ItemMasterID from the parent item master's Original ID
        /// and reworks ID from its own Original value, the same way as the other child handlers.
        /// </summary>
        private void oAdapter_RowUpdated_StandardCostingTable(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
                int iItemMasterID = (int)e.Row["ItemMasterID"];
                int iID = (int)e.Row["ID"];
                e.Row["ItemMasterID"] = e.Row.GetParentRow(SharedConstants.ITEMMASTERS_TO_STANDARDCOSTING_RELATION)
                    ["ID", DataRowVersion.Original];
                e.Row["ID"] = (int)e.Row["ID", DataRowVersion.Original];
                e.Row.AcceptChanges();
                e.Row["ItemMasterID"] = iItemMasterID;
                e.Row["ID"] = iID;
            }
            if (e.StatementType == StatementType.Delete)
            {
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }

        /// <summary>
        /// Builds stored-procedure commands on the main connection.
        /// </summary>
        private SqlCommand CreateStoredProcedureCommand(string StoredProcedureName)
        {
            return CreateStoredProcedureCommand(StoredProcedureName, m_oFENMEROConnection);
        }

        /// <summary>
        /// Every command built here carries the configured CommandTimeOut. Commands created with
        /// new SqlCommand elsewhere keep SqlCommand's default of 30 seconds.
        /// </summary>
        private SqlCommand CreateStoredProcedureCommand(string sStoredProcedureName, SqlConnection Connection)
        {
            SqlCommand oCmd = new SqlCommand(sStoredProcedureName, Connection);
            oCmd.CommandType = CommandType.StoredProcedure;
            oCmd.CommandTimeout = m_oConfig.CommandTimeOut;
            return oCmd;
        }
    }
}
